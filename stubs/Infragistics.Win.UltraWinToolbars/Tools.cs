// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the tools (ToolBase, ButtonTool, StateButtonTool), their shared and instance properties, and the
// tools collections. A tool is known by its key; the tools on toolbars and menus are instances of the
// manager's root tool of the same key and share its properties (SharedProps, and the extra shared
// properties that the editor tools keep). A tool's appearance is resolved in phases, which the tools
// of the part's own files refine. Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>
    /// Imitates the library's tool classes: a tool starts with its own SharedProps, and
    /// LinkToRootTool moves it into the SharedProps of the manager's tool of the same key, so a
    /// change there reaches every instance through OnChanged. ResolveAppearance walks the phases of
    /// AppearanceResolutionPhase in declared order, skips HotTrack unless the tool is drawn active,
    /// and stops once no requested property is left; subclasses refine one phase at a time. Edit
    /// mode is tracked only by the manager's ToolBeingEdited, which EnterEditMode sets and
    /// ExitEditMode clears. ToolsCollectionBase.Add asks the owning object which types and
    /// duplicate keys it allows before it stores the tool and tells the tool its parent.
    /// </summary>
    [Serializable]
    public abstract class ToolBase : KeyedSubObjectBase, ISerializable
    {
        internal const int DEFAULT_TOOL_HEIGHT = 22;
        internal const int DEFAULT_BORDER_WIDTH = 1;

        // The phases a tool's appearance is resolved in, in order.
        protected internal enum AppearanceResolutionPhase
        {
            Initial,
            HotTrack,
            Base,
            ToolOwner,
            Final
        }

        // The phase in which the tool's own settings are merged.
        protected internal static class ResolutionPhase
        {
            public const AppearanceResolutionPhase Base = AppearanceResolutionPhase.Base;
        }

        // What a phase of the resolution works on.
        protected internal struct ResolveAppearancePhaseInfo
        {
            public AppearanceResolutionPhase Phase;
            public ResolutionOrderInfo ResolutionOrder;
            public bool EditArea;
            public bool DrawAsActive;
            public bool DrawAsPressed;
            public UltraToolbarsManager Manager;
        }

        private SharedProps sharedProps;
        private InstanceProps instanceProps;
        private ToolsCollectionBase parentCollection;
        private AccessibleObject accessibilityObject;
        private int clickCount;

        protected ToolBase(string key) : base(key)
        {
            this.sharedProps = new SharedProps(this);
        }

        protected ToolBase(SerializationInfo info, StreamingContext context)
        {
            this.sharedProps = new SharedProps(this);
            foreach (SerializationEntry entry in info)
            {
                switch (entry.Name)
                {
                    case "Key":
                        this.Key = (string)Utils.DeserializeProperty(entry, typeof(string), null);
                        break;
                    case "Caption":
                        this.sharedProps.Caption = (string)Utils.DeserializeProperty(entry, typeof(string), "");
                        break;
                }
            }
        }

        #region Shared and instance properties

        /// <summary>The properties shared by all tools of this key (those of the root tool once linked).</summary>
        public SharedProps SharedProps
        {
            get { return this.sharedProps; }
        }

        /// <summary>The properties of this one instance of the tool.</summary>
        public InstanceProps InstanceProps
        {
            get
            {
                if (this.instanceProps == null)
                    this.instanceProps = new InstanceProps(this);
                return this.instanceProps;
            }
        }

        public bool HasInstanceProps
        {
            get { return this.instanceProps != null; }
        }

        // Makes this tool an instance of the root tool: it takes the root's shared properties.
        internal void LinkToRootTool(ToolBase rootTool)
        {
            if (rootTool == null || rootTool == this || rootTool.sharedProps == this.sharedProps)
                return;
            this.sharedProps.ToolInstancesInternal.Remove(this);
            this.sharedProps = rootTool.sharedProps;
            if (!this.sharedProps.ToolInstancesInternal.Contains(this))
                this.sharedProps.ToolInstancesInternal.Add(this);
        }

        protected virtual int ExtraSharedPropsCount
        {
            get { return 0; }
        }

        protected object GetExtraSharedProps(int index)
        {
            return this.sharedProps.GetExtra(index, this.ExtraSharedPropsCount);
        }

        protected void SetExtraSharedProps(object props, int index)
        {
            this.sharedProps.SetExtra(props, index, this.ExtraSharedPropsCount);
        }

        // The root tool, whose settings this instance shows.
        public ToolBase UnderlyingTool
        {
            get { return this.sharedProps.RootTool ?? this; }
        }

        public bool IsRootTool
        {
            get { return this.parentCollection is RootToolsCollection || this.sharedProps.RootTool == this; }
        }

        // The first instance of the tool that is shown on a toolbar or menu.
        protected ToolBase GetFirstVisibleToolInstance()
        {
            foreach (ToolBase tool in this.sharedProps.ToolInstances)
            {
                if (tool.IsShown && (tool.OwnerIsToolbarInternal || tool.OwnerIsMenuInternal))
                    return tool;
            }
            return null;
        }

        // True when the tool is to be shown where it is.
        internal bool IsShown
        {
            get { return this.sharedProps.Visible && (this.instanceProps == null || this.instanceProps.Visible != DefaultableBoolean.False); }
        }

        internal void CallNotifyPropChange(PropertyIds propId)
        {
            this.NotifyPropChange(propId);
        }

        // A tool can be changed as long as it has not been disposed.
        protected internal void VerifyCanBeModified()
        {
            this.VerifyNotDisposed();
        }

        #endregion

        #region Owner

        protected internal virtual void OnAddedToCollection(ToolsCollectionBase collection)
        {
            this.parentCollection = collection;
        }

        protected internal virtual void Initialize(ToolsCollectionBase parentCollection)
        {
            this.parentCollection = parentCollection;
        }

        private object Owner
        {
            get { return this.parentCollection != null && this.parentCollection.Owner != null ? this.parentCollection.Owner.Object : null; }
        }

        public UltraToolbarsManager ToolbarsManager
        {
            get { return this.parentCollection != null && this.parentCollection.Owner != null ? this.parentCollection.Owner.ToolbarsManager : null; }
        }

        // The manager of the form the tool is shown on.
        internal UltraToolbarsManager ToolbarsManagerInControl
        {
            get { return this.ToolbarsManager; }
        }

        public bool OwnerIsToolbar { get { return this.Owner is UltraToolbar; } }
        public UltraToolbar OwningToolbar { get { return this.Owner as UltraToolbar; } }
        internal bool OwnerIsToolbarInternal { get { return this.OwnerIsToolbar; } }
        internal UltraToolbar OwningToolbarInternal { get { return this.OwningToolbar; } }
        public bool OwnerIsMenu { get { return this.Owner is PopupMenuTool; } }
        public PopupMenuTool OwningMenu { get { return this.Owner as PopupMenuTool; } }
        internal bool OwnerIsMenuInternal { get { return this.OwnerIsMenu; } }
        internal PopupMenuTool OwningMenuInternal { get { return this.OwningMenu; } }
        public bool OwnerIsToolbarsManager { get { return this.Owner is UltraToolbarsManager; } }

        // The tool whose drop-down hosts this one; none here.
        internal ToolBase AttachedParentTool
        {
            get { return null; }
        }

        #endregion

        #region State

        public bool EnabledResolved
        {
            get
            {
                UltraToolbarsManager manager = this.ToolbarsManager;
                return this.sharedProps.Enabled && (manager == null || manager.Enabled);
            }
        }

        public string CaptionResolved
        {
            get { return this.sharedProps.Caption; }
        }

        public bool IsVertical
        {
            get { return this.OwningToolbar != null && this.OwningToolbar.IsVertical; }
        }

        internal bool IsArrangedVertically
        {
            get { return this.IsVertical; }
        }

        public bool IsActiveTool
        {
            get { return this.ToolbarsManager != null && this.ToolbarsManager.ActiveTool == this; }
        }

        internal bool DrawAsActive
        {
            get { return this.IsActiveTool; }
        }

        internal bool IsPressed
        {
            get { return false; }
        }

        internal bool HasFocus
        {
            get { return this.IsToolInEditMode; }
        }

        internal bool IsDesignMode
        {
            get { return this.ToolbarsManager != null && this.ToolbarsManager.IsDesignMode; }
        }

        internal bool IsHiddenByMdiMerge
        {
            get { return false; }
        }

        public virtual bool CanActivate
        {
            get { return this.EnabledResolved; }
        }

        internal System.Drawing.Text.HotkeyPrefix HotkeyPrefix
        {
            get { return System.Drawing.Text.HotkeyPrefix.Show; }
        }

        // The popup tool the tool drops down, if it is one.
        internal PopupToolBase PopupTool
        {
            get { return this.UnderlyingTool as PopupToolBase; }
        }

        // The element that shows the tool; the toolbars here are shown by the dock areas' tool strips.
        public UIElement UIElement
        {
            // Infragistics gives the element that draws this tool instance, but this stub always
            // gives null. As a result, DirtyOwnerElements never dirties anything.
            get { return null; }
        }

        internal void DirtyOwnerElements()
        {
            UIElement element = this.UIElement;
            if (element != null)
                element.DirtyChildElements();
        }

        #endregion

        #region Display

        protected internal virtual bool DefaultInstanceDisplaysTextOnToolbars { get { return true; } }
        protected internal virtual bool DefaultInstanceDisplaysImageOnToolbars { get { return true; } }
        protected internal virtual bool CanSetDisplayStyle { get { return true; } }
        protected internal virtual bool CanSetToolWidth { get { return true; } }
        protected internal virtual bool ShouldSerializeWidthProperties { get { return false; } }
        protected internal virtual bool IsVisibleOnToolbars { get { return true; } }
        protected internal virtual bool IsVisibleOnVerticalToolbars { get { return true; } }
        protected internal virtual HAlign DefaultTextHAlign { get { return HAlign.Center; } }

        // Whether this instance shows its caption: always for TextOnlyAlways, else as its type does on toolbars.
        internal bool InstanceDisplaysText
        {
            get
            {
                if (!this.OwnerIsToolbar)
                    return true;
                if (this.OwningToolbar.SettingsResolved.ToolDisplayStyleResolved == ToolDisplayStyle.TextOnlyAlways)
                    return true;
                return this.DefaultInstanceDisplaysTextOnToolbars;
            }
        }

        protected internal virtual Image DefaultImage
        {
            get { return this.ToolbarsManager != null ? this.ToolbarsManager.GetDefaultButtonBitmap() : null; }
        }

        internal bool UseLargeImagesOnToolbarResolved
        {
            get { return this.ToolbarsManager != null && this.ToolbarsManager.UseLargeImagesOnToolbarResolved; }
        }

        internal bool UseLargeImagesOnMenuResolved
        {
            get { return this.ToolbarsManager != null && this.ToolbarsManager.UseLargeImagesOnMenuResolved; }
        }

        internal Size ImageSizeToolbarResolved
        {
            get { return this.UseLargeImagesOnToolbarResolved ? new Size(32, 32) : new Size(16, 16); }
        }

        internal Size ImageSizeMenuResolved
        {
            get { return this.UseLargeImagesOnMenuResolved ? new Size(32, 32) : new Size(16, 16); }
        }

        protected internal virtual ImageList ImageList
        {
            get { return this.ToolbarsManager != null ? this.ToolbarsManager.ImageListToolbarResolved : null; }
        }

        public virtual Size DefaultSize
        {
            get { return new Size(23, DEFAULT_TOOL_HEIGHT); }
        }

        public virtual Size MinimumSize
        {
            get { return this.DefaultSize; }
        }

        // The size the tool takes where it is shown.
        protected internal virtual Size CalculateLogicalSizeOfToolInstance()
        {
            return this.CalculateLogicalSizeOfToolInstanceAsButton();
        }

        // The size of the tool shown as a button: its caption and a border around it.
        protected Size CalculateLogicalSizeOfToolInstanceAsButton()
        {
            AppearanceData appearance = new AppearanceData();
            AppearancePropFlags flags = AppearancePropFlags.FontData;
            this.ResolveAppearance(false, ref appearance, ref flags, this.DrawAsActive, this.IsPressed);
            Size size = this.MeasureString(ref appearance, null, string.IsNullOrEmpty(this.CaptionResolved) ? "Wy" : this.CaptionResolved);
            size.Width += 6 + 2 * DEFAULT_BORDER_WIDTH;
            size.Height = Math.Max(DEFAULT_TOOL_HEIGHT, size.Height + 4 + 2 * DEFAULT_BORDER_WIDTH);
            return size;
        }

        // The size of the text in the resolved font.
        protected internal Size MeasureString(ref AppearanceData appearance, Graphics graphics, string text)
        {
            Font font = appearance.CreateFont(Control.DefaultFont) ?? Control.DefaultFont;
            try
            {
                return graphics != null
                    ? Size.Ceiling(graphics.MeasureString(text, font))
                    : TextRenderer.MeasureText(text ?? string.Empty, font);
            }
            finally
            {
                if (font != Control.DefaultFont)
                    font.Dispose();
            }
        }

        protected virtual UIElement GetToolbarUIElement(ToolBase tool, UIElement parentElement, UIElement previousElement, bool drawAsActive, bool drawAsPressed)
        {
            return this.GetToolbarButtonUIElement(tool, parentElement, previousElement, drawAsActive, drawAsPressed);
        }

        protected UIElement GetToolbarButtonUIElement(ToolBase tool, UIElement parentElement, UIElement previousElement, bool drawAsActive, bool drawAsPressed)
        {
            ButtonToolUIElement element = previousElement as ButtonToolUIElement;
            if (element == null || element.Parent != parentElement)
                element = new ButtonToolUIElement(parentElement, tool);
            else
                element.PrimaryContext = tool;
            return element;
        }

        protected internal virtual Type GetToolbarUIElementType()
        {
            return typeof(ButtonToolUIElement);
        }

        #endregion

        #region Appearance

        public virtual UIRole UIRoleOnToolbars
        {
            get { return this.ToolbarsManager != null ? StyleUtils.GetRole(this.ToolbarsManager, StyleUtils.Role.ToolbarItemButton) : null; }
        }

        public virtual UIRole UIRoleOnMenus
        {
            get { return this.ToolbarsManager != null ? StyleUtils.GetRole(this.ToolbarsManager, StyleUtils.Role.MenuItemButton) : null; }
        }

        public virtual UIRole UIRoleForEditArea
        {
            get { return this.ToolbarsManager != null ? StyleUtils.GetRole(this.ToolbarsManager, StyleUtils.Role.ToolbarEditArea) : null; }
        }

        // Resolves the tool's appearance (of its edit area when editArea is set) phase by phase.
        internal void ResolveAppearance(bool editArea, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool drawAsActive, bool drawAsPressed)
        {
            ResolveAppearancePhaseInfo phaseInfo = new ResolveAppearancePhaseInfo();
            phaseInfo.Manager = this.ToolbarsManager;
            phaseInfo.ResolutionOrder = phaseInfo.Manager != null ? StyleUtils.GetResolutionOrder(phaseInfo.Manager) : new ResolutionOrderInfo(ResolutionOrder.ControlOnly);
            phaseInfo.EditArea = editArea;
            phaseInfo.DrawAsActive = drawAsActive;
            phaseInfo.DrawAsPressed = drawAsPressed;
            foreach (AppearanceResolutionPhase phase in Enum.GetValues(typeof(AppearanceResolutionPhase)))
            {
                if (requestedProps == 0)
                    return;
                if (phase == AppearanceResolutionPhase.HotTrack && !drawAsActive)
                    continue;
                phaseInfo.Phase = phase;
                this.ResolveAppearancePhase(ref phaseInfo, ref appearance, ref requestedProps);
            }
        }

        // One phase: the edit area's appearance in the base phase, then the phase's defaults.
        protected virtual void ResolveAppearancePhase(ref ResolveAppearancePhaseInfo phaseInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            if (phaseInfo.Phase == AppearanceResolutionPhase.Base && phaseInfo.EditArea)
                this.InitializeEditAreaAppearance(ref phaseInfo, ref appearance, ref requestedProps);
            this.ResolveAppearancePhaseDefaults(ref phaseInfo, ref appearance, ref requestedProps);
        }

        internal virtual void InitializeEditAreaAppearance(ref ResolveAppearancePhaseInfo phaseInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            if (phaseInfo.ResolutionOrder.UseStyleBefore || phaseInfo.ResolutionOrder.UseStyleAfter)
                StyleUtils.ResolveAppearance(this.UIRoleForEditArea, RoleState.Normal, ref appearance, ref requestedProps);
        }

        // The tool's own defaults in the owner phase (the toolbar's appearance) and the final phase (system colours).
        internal virtual void ResolveAppearancePhaseDefaults(ref ResolveAppearancePhaseInfo phaseInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            if (phaseInfo.Phase == AppearanceResolutionPhase.ToolOwner && phaseInfo.Manager != null && this.OwnerIsToolbar && !phaseInfo.EditArea)
            {
                AppearancePropFlags ownerProps = requestedProps & (AppearancePropFlags.ForeColor | AppearancePropFlags.FontData);
                phaseInfo.Manager.ResolveToolbarAppearance(this.OwningToolbar, ref appearance, ref ownerProps);
                requestedProps &= ~(AppearancePropFlags.ForeColor | AppearancePropFlags.FontData) | ownerProps;
            }
            else if (phaseInfo.Phase == AppearanceResolutionPhase.Final)
            {
                if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
                {
                    appearance.ForeColor = phaseInfo.EditArea ? SystemColors.WindowText : SystemColors.ControlText;
                    requestedProps &= ~AppearancePropFlags.ForeColor;
                }
                if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                {
                    appearance.BackColor = phaseInfo.EditArea ? SystemColors.Window : SystemColors.Control;
                    requestedProps &= ~AppearancePropFlags.BackColor;
                }
                if ((requestedProps & AppearancePropFlags.TextHAlign) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
                {
                    appearance.TextHAlign = this.DefaultTextHAlign;
                    requestedProps &= ~AppearancePropFlags.TextHAlign;
                }
            }
        }

        // The appearance of an area of the tool's editor; false when the tool leaves it to the owner.
        protected internal virtual bool ResolveEditorAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea)
        {
            return false;
        }

        #endregion

        #region Editing

        protected internal virtual EmbeddableEditorBase Editor
        {
            get { return null; }
        }

        protected internal virtual object EditValue
        {
            get { return null; }
            set { }
        }

        protected internal virtual Type EditType
        {
            get { return typeof(string); }
        }

        internal bool IsEditValueNullable
        {
            get { return !this.EditType.IsValueType; }
        }

        public bool CanEnterEditMode
        {
            get { return this.Editor != null && this.EnabledResolved && this.Editor.CanEditType(this.EditType); }
        }

        public bool IsToolInEditMode
        {
            get { return this.ToolbarsManager != null && this.ToolbarsManager.ToolBeingEdited == this; }
        }

        // Makes this tool the one being edited, its editor starting from the tool's value.
        internal void EnterEditMode(EnterEditModeSource source, bool selectAll, bool raiseEvents)
        {
            UltraToolbarsManager manager = this.ToolbarsManager;
            if (manager == null || !this.CanEnterEditMode || this.IsToolInEditMode)
                return;
            manager.ForceExitEditMode();
            this.Editor.Value = this.EditValue;
            manager.ToolBeingEdited = this;
        }

        // Ends editing; the editor's value becomes the tool's unless the edit is cancelled.
        internal void ExitEditMode(bool cancel, bool raiseEvents)
        {
            UltraToolbarsManager manager = this.ToolbarsManager;
            if (manager == null || !this.IsToolInEditMode)
                return;
            manager.ToolBeingEdited = null;
            if (!cancel && this.Editor.IsValid)
                this.EditValue = this.Editor.Value;
        }

        #endregion

        #region Actions

        internal int IncrementClickCount()
        {
            return ++this.clickCount;
        }

        // Raises the manager's ToolClick event for this tool.
        internal void OnToolClick()
        {
            if (this.ToolbarsManager != null)
                this.ToolbarsManager.FireEvent(ToolbarEventIds.ToolClick, new ToolClickEventArgs(this));
        }

        protected internal virtual void OnShortcutKeyPressed()
        {
            if (this.EnabledResolved)
                this.OnToolClick();
        }

        protected internal virtual void OnDeactivate()
        {
        }

        internal void DisplayToolTip()
        {
            if (this.ToolbarsManager != null)
                this.ToolbarsManager.ToolWithToolTip = this;
        }

        internal void HideToolTip()
        {
            if (this.ToolbarsManager != null && this.ToolbarsManager.ToolWithToolTip == this)
                this.ToolbarsManager.ToolWithToolTip = null;
        }

        protected internal virtual ToolBase Clone(bool cloneNewInstance)
        {
            ToolBase tool = (ToolBase)Activator.CreateInstance(this.GetType(), new object[] { this.Key });
            tool.InitializeFrom(this, cloneNewInstance);
            return tool;
        }

        // Copies the shared settings (unless the clone is a new instance of the same key, which shares them).
        protected internal virtual void InitializeFrom(ToolBase sourceTool, bool cloneNewInstance)
        {
            if (cloneNewInstance)
            {
                this.LinkToRootTool(sourceTool.UnderlyingTool);
                return;
            }
            this.sharedProps.Caption = sourceTool.sharedProps.Caption;
            this.sharedProps.Visible = sourceTool.sharedProps.Visible;
            this.sharedProps.Enabled = sourceTool.sharedProps.Enabled;
        }

        public virtual void Reset()
        {
            if (this.IsRootTool)
                this.sharedProps.Reset();
        }

        #endregion

        #region Accessibility and serialization

        public AccessibleObject AccessibilityObject
        {
            get
            {
                if (this.accessibilityObject == null)
                    this.accessibilityObject = new ToolAccessibleObject(this);
                return this.accessibilityObject;
            }
        }

        protected virtual int AccessibleChildCount { get { return 0; } }
        protected virtual AccessibleObject GetAccessibleChild(int index) { return null; }
        protected virtual AccessibleRole DefaultAccessibleRole { get { return AccessibleRole.PushButton; } }
        protected virtual string DefaultAction { get { return "Press"; } }

        protected internal virtual string AccessibleValue
        {
            get { return null; }
            set { }
        }

        private class ToolAccessibleObject : AccessibleObject
        {
            private readonly ToolBase tool;

            internal ToolAccessibleObject(ToolBase tool)
            {
                this.tool = tool;
            }

            public override string Name { get { return Utilities.StripMnemonics(this.tool.CaptionResolved); } set { } }
            public override AccessibleRole Role { get { return this.tool.DefaultAccessibleRole; } }
            public override string DefaultAction { get { return this.tool.DefaultAction; } }
            public override string Value { get { return this.tool.AccessibleValue; } set { this.tool.AccessibleValue = value; } }
            public override int GetChildCount() { return this.tool.AccessibleChildCount; }
            public override AccessibleObject GetChild(int index) { return this.tool.GetAccessibleChild(index); }
        }

        protected virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            Utils.SerializeProperty(info, "Key", this.Key);
            if (this.IsRootTool && !string.IsNullOrEmpty(this.sharedProps.Caption))
                Utils.SerializeProperty(info, "Caption", this.sharedProps.Caption);
        }

        void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
        {
            this.GetObjectData(info, context);
        }

        #endregion
    }

    /// <summary>A tool that is clicked.</summary>
    [Serializable]
    public class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key)
        {
        }
    }

    /// <summary>A tool that is pressed in or out, one of an option set when it names one.</summary>
    [Serializable]
    public class StateButtonTool : ButtonTool
    {
        public StateButtonTool(string key) : base(key)
        {
            this.OptionSetKey = string.Empty;
        }

        public string OptionSetKey { get; set; }

        public bool Checked { get; set; }
    }

    /// <summary>Properties that all instances of a tool share.</summary>
    public class SharedProps
    {
        private readonly List<ToolBase> toolInstances = new List<ToolBase>();
        private ToolBase rootTool;
        private object[] extraSharedProps;
        private string caption = "";
        private bool visible = true;
        private bool enabled = true;
        private int width;

        internal SharedProps(ToolBase tool)
        {
            this.toolInstances.Add(tool);
        }

        public string Caption
        {
            get { return this.caption; }
            set { this.caption = value ?? ""; this.OnChanged(PropertyIds.Caption); }
        }

        public bool Visible
        {
            get { return this.visible; }
            set { this.visible = value; this.OnChanged(PropertyIds.Visible); }
        }

        public bool Enabled
        {
            get { return this.enabled; }
            set { this.enabled = value; this.OnChanged(PropertyIds.Enabled); }
        }

        public int Width
        {
            get { return this.width; }
            set { this.width = value; this.OnChanged(PropertyIds.Width); }
        }

        public bool ShouldSerializeWidth()
        {
            return this.width > 0;
        }

        // The manager's tool of this key, whose settings the instances share.
        public ToolBase RootTool
        {
            get { return this.rootTool; }
        }

        // Every tool of this key: the root tool and its instances on toolbars and menus.
        public ToolBase[] ToolInstances
        {
            get { return this.toolInstances.ToArray(); }
        }

        internal List<ToolBase> ToolInstancesInternal
        {
            get { return this.toolInstances; }
        }

        internal void InternalSetRootTool(ToolBase tool)
        {
            this.rootTool = tool;
            if (!this.toolInstances.Contains(tool))
                this.toolInstances.Add(tool);
        }

        internal object GetExtra(int index, int count)
        {
            return this.extraSharedProps != null && index < this.extraSharedProps.Length ? this.extraSharedProps[index] : null;
        }

        internal void SetExtra(object props, int index, int count)
        {
            if (this.extraSharedProps == null || this.extraSharedProps.Length < count)
                Array.Resize(ref this.extraSharedProps, Math.Max(count, index + 1));
            this.extraSharedProps[index] = props;
        }

        internal void Reset()
        {
            this.caption = "";
            this.visible = true;
            this.enabled = true;
            this.width = 0;
            this.OnChanged(PropertyIds.Caption);
        }

        // Tells the manager of each instance, whose toolbars show the change.
        private void OnChanged(PropertyIds propId)
        {
            foreach (ToolBase tool in this.toolInstances.ToArray())
            {
                tool.CallNotifyPropChange(propId);
                if (tool.ToolbarsManager != null)
                    tool.ToolbarsManager.OnToolPropsChanged();
            }
        }
    }

    /// <summary>Properties of one instance of a tool on a toolbar.</summary>
    public class InstanceProps
    {
        private readonly ToolBase tool;
        private DefaultableBoolean visible = DefaultableBoolean.Default;
        private int width;

        internal InstanceProps(ToolBase tool)
        {
            this.tool = tool;
        }

        /// <summary>False hides this instance; Default leaves it to SharedProps.Visible.</summary>
        public DefaultableBoolean Visible
        {
            get { return this.visible; }
            set
            {
                this.visible = value;
                if (this.tool.ToolbarsManager != null)
                    this.tool.ToolbarsManager.OnToolPropsChanged();
            }
        }

        public int Width
        {
            get { return this.width; }
            set { this.width = value; }
        }

        public bool ShouldSerializeWidth()
        {
            return this.width > 0;
        }
    }

    /// <summary>What a collection of tools asks of the object that holds it (the manager, a toolbar, a menu).</summary>
    public interface IToolsCollectionOwner
    {
        bool AllowDuplicateKeysInCollection(ToolsCollectionBase toolsCollection);
        bool AllowEmptyKeysInCollection(ToolsCollectionBase toolsCollection);
        bool CloneToolsWhenAddedToCollection(ToolsCollectionBase toolsCollection);
        bool CollectionIsReadOnly(ToolsCollectionBase toolsCollection);
        UltraToolbarsManager ToolbarsManager { get; }
        object Object { get; }
        void OnToolAddedToCollection(ToolBase tool, ToolsCollectionBase toolsCollection);
        void OnBeforeToolRemovedFromCollection(ToolBase tool, ToolsCollectionBase toolsCollection);
        void OnToolRemovedFromCollection(ToolBase tool, ToolsCollectionBase toolsCollection);
        bool CanAddType(Type type, ToolsCollectionBase toolsCollection);
    }

    /// <summary>The tools of a manager, a toolbar or a menu, in order, found by index or key.</summary>
    public abstract class ToolsCollectionBase : KeyedSubObjectsCollectionBase
    {
        private readonly IToolsCollectionOwner owner;

        protected ToolsCollectionBase(IToolsCollectionOwner owner)
        {
            this.owner = owner;
        }

        internal IToolsCollectionOwner Owner
        {
            get { return this.owner; }
        }

        protected override int InitialCapacity
        {
            get { return 8; }
        }

        public override bool IsReadOnly
        {
            get { return this.owner != null && this.owner.CollectionIsReadOnly(this); }
        }

        public override bool AllowEmptyKeys
        {
            get { return this.owner == null || this.owner.AllowEmptyKeysInCollection(this); }
        }

        public ToolBase this[int index]
        {
            get { return (ToolBase)this.List[index]; }
        }

        public ToolBase this[string key]
        {
            get { return (ToolBase)this.GetItem(key); }
        }

        public int Add(ToolBase tool)
        {
            if (this.owner != null && !this.owner.CanAddType(tool.GetType(), this))
                throw new ArgumentException("A tool of this type can't be added here.", "tool");
            if (this.owner == null || !this.owner.AllowDuplicateKeysInCollection(this))
                this.ValidateKeyDoesNotExist(tool.Key);
            int index = this.List.Add(tool);
            tool.OnAddedToCollection(this);
            if (this.owner != null)
                this.owner.OnToolAddedToCollection(tool, this);
            this.OnChanged();
            return index;
        }

        public void AddRange(ToolBase[] tools)
        {
            foreach (ToolBase tool in tools)
                this.Add(tool);
        }

        // Lets each tool take this collection as its parent (after deserializing).
        internal void Initialize(UltraToolbarsManager manager)
        {
            foreach (ToolBase tool in this)
                tool.Initialize(this);
        }

        // The tool whose shortcut is the key with the modifiers; none here, the tools have no shortcuts.
        internal ToolBase GetToolWithShortcut(int keyCode, Keys modifierKeys)
        {
            return null;
        }

        protected virtual void OnChanged()
        {
            if (this.owner != null && this.owner.ToolbarsManager != null)
                this.owner.ToolbarsManager.OnToolsChanged();
        }
    }

    /// <summary>The tools of a toolbar or a menu.</summary>
    public class ToolsCollection : ToolsCollectionBase
    {
        internal ToolsCollection(IToolsCollectionOwner owner) : base(owner)
        {
        }
    }

    /// <summary>The manager's own tools, whose shared properties the instances on toolbars take.</summary>
    public class RootToolsCollection : ToolsCollectionBase
    {
        internal RootToolsCollection(UltraToolbarsManager manager) : base(manager)
        {
        }
    }

    /// <summary>The tools a manager has taken from an MDI child's manager.</summary>
    public class MergedToolsCollection : ToolsCollectionBase
    {
        internal MergedToolsCollection(UltraToolbarsManager manager) : base(manager)
        {
        }
    }

    /// <summary>The state buttons of which only one is pressed at a time.</summary>
    public class OptionSet : KeyedSubObjectBase
    {
        private readonly OptionSetToolsCollection tools = new OptionSetToolsCollection();

        public OptionSet(string key) : base(key)
        {
        }

        public OptionSetToolsCollection Tools
        {
            get { return this.tools; }
        }
    }

    public class OptionSetToolsCollection : KeyedSubObjectsCollectionBase
    {
        protected override int InitialCapacity { get { return 4; } }
        public override bool IsReadOnly { get { return false; } }

        public void Add(StateButtonTool tool)
        {
            this.List.Add(tool);
        }

        public void Remove(StateButtonTool tool)
        {
            this.List.Remove(tool);
        }
    }

    public class OptionSetsCollection : KeyedSubObjectsCollectionBase
    {
        protected override int InitialCapacity { get { return 4; } }
        public override bool IsReadOnly { get { return false; } }

        public OptionSet this[int index] { get { return (OptionSet)this.List[index]; } }
        public OptionSet this[string key] { get { return (OptionSet)this.GetItem(key); } }

        internal void Initialize(UltraToolbarsManager manager)
        {
        }
    }
}
