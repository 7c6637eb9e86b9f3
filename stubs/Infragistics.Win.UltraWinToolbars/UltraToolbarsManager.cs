// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the members of UltraToolbarsManager that the program and the part's own files (UltraToolbarsManager.cs,
// .AppearanceResolution.cs, .Interfaces.cs, beside this partial class) use and don't define. The part's own files initialize the
// manager (BeginInit, EndInit: the dock areas, the tools' shared properties, the form's events); this
// part keeps the toolbars, tools, settings and state, shows the toolbars in the dock areas, and raises
// the tool events. There is no customizing, dragging, floating or MDI merging here: the toolbars stay
// where the designer put them.

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinToolbars
{
    public partial class UltraToolbarsManager
    {
        internal const string NoneLiteral = "(none)";
        private static readonly Color DefaultForeColor = SystemColors.ControlText;
        private static readonly Color DefaultBackColor = SystemColors.Control;
        private const int CachedBitmapCount = 43;

        #region Fields

        private readonly ToolbarsCollection toolbars;
        private readonly RootToolsCollection tools;
        private readonly ToolbarSettings toolbarSettings = new ToolbarSettings();
        private readonly MenuSettings menuSettings = new MenuSettings();
        private readonly OptionSetsCollection optionSets = new OptionSetsCollection();
        private readonly AppearancesCollection appearances = new AppearancesCollection();
        private MergedToolsCollection mergedTools;
        private readonly UltraToolbarsDockArea[] dockAreas = new UltraToolbarsDockArea[5];
        private ArrayList cachedDockAreas;
        private readonly ArrayList floatingWindows = new ArrayList();
        private readonly List<PopupControlBase> popupControls = new List<PopupControlBase>();
        private readonly Image[] cachedBitmaps = new Image[CachedBitmapCount];
        private readonly Stream[] cachedBitmapStreams = new Stream[CachedBitmapCount];
        private readonly Hashtable contextMenuUltras = new Hashtable();
        private AppearanceHolder appearanceHolder;
        private AppearanceHolder dockAreaAppearanceHolder = null;
        private AppearanceHolder dockAreaVerticalAppearanceHolder = null;
        private AppearanceHolder horizontalToolbarGrabHandleAppearanceHolder = null;
        private AppearanceHolder verticalToolbarGrabHandleAppearanceHolder = null;
        private SubObjectPropChangeEventHandler subObjectPropChangeHandler;
        private SubObjectPropChangeEventHandler childToolbarPropChangeHandler;
        private Control dockWithinContainer;
        private bool initializing;
        private bool dockAreaToolbarsInitialized;
        private bool designModeBeginInitCalled;
        private bool designerHostTransactionCloseHooked;
        private bool hookedIntoComponentChangeService;
        private bool formEventsAlreadyHooked;
        private bool altKeyPending;
        private bool contextMenuShiftF10KeyPending;
        private bool saveSettings;
        private SaveSettingsFormat saveSettingsFormat = SaveSettingsFormat.BinaryFile;
        private string settingsKey;
        private ToolbarsManagerSettings settings;
        private ContainerControl hookedContainerControl;
        private Form hookedEndInitForm;
        private Form hookedMdiParent;
        private Form hookedActiveMdiChild;
        private Form activeOwnedForm;
        private Form onParentChangedForm;
        private UserControl hookedUserControl;
        private FormWindowState cachedFormWindowState;
        private UltraToolbar toolbarBeingDragged = null;
        private MenuAgentBase toolbarListMenuAgent;
        private ImageList imageListSmall = null;
        private ImageList imageListLarge = null;
        private ToolbarsComponentRole componentRole;
        private EditorOwner editorOwner;
        private PopupManager popupManager;
        private readonly DropdownCloseupManager dropdownCloseupManager = new DropdownCloseupManager();
        private readonly ToolbarsManagerMetrics metrics = new ToolbarsManagerMetrics();
        private readonly QuickToolCustomizer quickToolCustomizer = new QuickToolCustomizer();
        private bool isFormActive;
        private bool lockToolbars;
        private bool enabled = true;

        #endregion

        public UltraToolbarsManager()
        {
            this.toolbars = new ToolbarsCollection(this);
            this.tools = new RootToolsCollection(this);
            this.Initialize();
        }

        public UltraToolbarsManager(IContainer container) : this()
        {
            container.Add(this);
        }

        #region Events

        /// <summary>Raised when the user clicks a tool.</summary>
        public event ToolClickEventHandler ToolClick;

        public event ToolEventHandler ToolDoubleClick;

        public event ToolEventHandler ToolValueChanged;

        public event BeforeShortcutKeyProcessedEventHandler BeforeShortcutKeyProcessed;

        // Raises the event of the id with the arguments.
        internal void FireEvent(ToolbarEventIds id, EventArgs e)
        {
            switch (id)
            {
                case ToolbarEventIds.ToolClick:
                    if (this.ToolClick != null)
                        this.ToolClick(this, (ToolClickEventArgs)e);
                    break;
                case ToolbarEventIds.ToolDoubleClick:
                    if (this.ToolDoubleClick != null)
                        this.ToolDoubleClick(this, (ToolEventArgs)e);
                    break;
                case ToolbarEventIds.ToolValueChanged:
                    if (this.ToolValueChanged != null)
                        this.ToolValueChanged(this, (ToolEventArgs)e);
                    break;
                case ToolbarEventIds.BeforeShortcutKeyProcessed:
                    if (this.BeforeShortcutKeyProcessed != null)
                        this.BeforeShortcutKeyProcessed(this, (BeforeShortcutKeyProcessedEventArgs)e);
                    break;
            }
        }

        #endregion

        #region Designer properties

        public int DesignerFlags { get; set; }

        /// <summary>The control whose edges the dock areas of this manager dock to.</summary>
        public Control DockWithinContainer
        {
            get { return this.dockWithinContainer; }
            set { this.InitializeDockWithinContainer(value); }
        }

        protected override Control ContainingControl
        {
            get { return this.dockWithinContainer; }
        }

        /// <summary>True when the user may not move the toolbars (the toolbars here are never moved).</summary>
        public bool LockToolbars
        {
            get { return this.lockToolbars; }
            set
            {
                this.lockToolbars = value;
                this.NotifyPropChange(PropertyIds.LockToolbars);
            }
        }

        public int ShowFullMenusDelay { get; set; }

        public ToolbarStyle Style { get; set; }

        public ToolbarsCollection Toolbars
        {
            get { return this.toolbars; }
        }

        public ToolbarSettings ToolbarSettings
        {
            get { return this.toolbarSettings; }
        }

        public MenuSettings MenuSettings
        {
            get { return this.menuSettings; }
        }

        /// <summary>The root tools: the shared properties of a toolbar tool come from the root tool of the same key.</summary>
        public RootToolsCollection Tools
        {
            get { return this.tools; }
        }

        public OptionSetsCollection OptionSets
        {
            get { return this.optionSets; }
        }

        public MergedToolsCollection MergedTools
        {
            get
            {
                if (this.mergedTools == null)
                    this.mergedTools = new MergedToolsCollection(this);
                return this.mergedTools;
            }
        }

        public AppearancesCollection Appearances
        {
            get { return this.appearances; }
        }

        public AppearanceBase Appearance
        {
            get
            {
                if (this.appearanceHolder == null)
                {
                    this.appearanceHolder = new AppearanceHolder();
                    this.appearanceHolder.Collection = this.appearances;
                    this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }
                return this.appearanceHolder.Appearance;
            }
        }

        public bool HasAppearance { get { return this.appearanceHolder != null && this.appearanceHolder.HasAppearance; } }
        public bool HasDockAreaAppearance { get { return this.dockAreaAppearanceHolder != null && this.dockAreaAppearanceHolder.HasAppearance; } }
        public bool HasDockAreaVerticalAppearance { get { return this.dockAreaVerticalAppearanceHolder != null && this.dockAreaVerticalAppearanceHolder.HasAppearance; } }
        public bool HasHorizontalToolbarGrabHandleAppearance { get { return this.horizontalToolbarGrabHandleAppearanceHolder != null && this.horizontalToolbarGrabHandleAppearanceHolder.HasAppearance; } }
        public bool HasVerticalToolbarGrabHandleAppearance { get { return this.verticalToolbarGrabHandleAppearanceHolder != null && this.verticalToolbarGrabHandleAppearanceHolder.HasAppearance; } }

        // No licence is granted here (see the stand-in licence provider), so the manager holds none.
        public UltraLicense License
        {
            get { return null; }
        }

        /// <summary>
        /// Enabled can only be read in this stub and stays true; in the library,
        /// UltraToolbarsManager.Enabled can also be set, which enables or disables the manager's
        /// toolbars.
        /// </summary>
        public bool Enabled
        {
            get { return this.enabled; }
        }

        public bool ShowToolTips { get; set; }

        public bool ShowQuickCustomizeButton { get; set; }

        public TextRenderingMode TextRenderingMode { get; set; }

        public Color ImageTransparentColor { get; set; }

        public RuntimeCustomizationOptions RuntimeCustomizationOptions { get; set; }

        #endregion

        #region Resolved settings

        // The style: the style library's, else the manager's own, else Office XP.
        internal ToolbarStyle StyleResolved
        {
            get
            {
                return (ToolbarStyle)StyleUtils.GetCachedPropertyVal(this, StyleUtils.CustomProperty.Style,
                    this.Style, ToolbarStyle.Default, ToolbarStyle.OfficeXP);
            }
        }

        internal bool IsXpOr2003OrVS2005Style
        {
            get
            {
                ToolbarStyle style = this.StyleResolved;
                return style == ToolbarStyle.OfficeXP || style == ToolbarStyle.Office2003 || style == ToolbarStyle.VisualStudio2005;
            }
        }

        // The colour table of the Office 2003 and Visual Studio 2005 looks; null for the others.
        internal MicrosoftColorTable MSColors
        {
            get
            {
                ToolbarStyle style = this.StyleResolved;
                return style == ToolbarStyle.Office2003 || style == ToolbarStyle.VisualStudio2005 ? MicrosoftColorTable.Instance : null;
            }
        }

        internal ImageList ImageListToolbarResolved
        {
            get { return this.UseLargeImagesOnToolbarResolved && this.imageListLarge != null ? this.imageListLarge : this.imageListSmall; }
        }

        internal Color ImageTransparentColorResolved
        {
            get
            {
                return (Color)StyleUtils.GetCachedPropertyVal(this, StyleUtils.CustomProperty.ImageTransparentColor,
                    this.ImageTransparentColor, Color.Empty, Color.Empty);
            }
        }

        internal bool UseLargeImagesOnToolbarResolved
        {
            get { return this.toolbarSettings.UseLargeImages == DefaultableBoolean.True; }
        }

        internal bool UseLargeImagesOnMenuResolved
        {
            get { return false; }
        }

        internal int DefaultToolBarPadding { get { return 2; } }
        internal int DefaultFloatingToolBarPadding { get { return 3; } }
        internal ToolbarsManagerMetrics Metrics { get { return this.metrics; } }
        internal AlphaBlendMode AlphaBlendMode { get { return AlphaBlendMode.Optimized; } }
        internal System.Drawing.Drawing2D.Blend GradientBlend { get { return null; } }
        internal System.Drawing.Drawing2D.Blend CheckColumnGradientBlend { get { return null; } }
        internal Cursor CustomizeToolResizeCursorEW { get { return Cursors.SizeWE; } }
        internal Cursor CustomizeToolResizeCursorNS { get { return Cursors.SizeNS; } }

        internal bool IsCustomizeOptionEnabled(RuntimeCustomizationOptions option)
        {
            return (this.RuntimeCustomizationOptions & option) == option;
        }

        public ComponentRole ComponentRole
        {
            get
            {
                if (this.componentRole == null)
                    this.componentRole = new ToolbarsComponentRole(this);
                return this.componentRole;
            }
        }

        #endregion

        #region State

        internal ToolBase ActiveTool { get; set; }
        internal ToolBase ToolBeingEdited { get; set; }
        internal ToolBase ToolBeingCustomized { get; set; }
        internal ToolBase ToolBeingResized { get; set; }
        internal ToolBase ToolWithToolTip { get; set; }
        internal UltraToolbar ToolbarWithCapture { get; set; }
        internal bool AllowToolbarCaptureRelease { get; set; }
        internal bool ImmediateToolTipDisplayMode { get; set; }
        internal bool DrawInsertionPointAtFarEnd { get { return false; } }

        // The toolbars here are never customized.
        internal bool Customizing
        {
            get { return false; }
        }

        internal bool CustomizingTool(ToolBase tool)
        {
            return this.Customizing && this.ToolBeingCustomized == tool;
        }

        internal bool ShouldDisplayInsertionPoint(ToolBase tool, UIElement element)
        {
            return false;
        }

        internal bool IsFormActive
        {
            get { return this.isFormActive; }
        }

        // The manager of the active MDI child whose toolbars would be merged into these; none here.
        internal UltraToolbarsManager ActiveMdiChildManager { get { return null; } }
        internal bool IsMdiMerged { get { return false; } }
        internal SystemMenuTool SystemMenu { get { return null; } }
        internal ArrayList FloatingWindows { get { return this.floatingWindows; } }
        internal List<PopupControlBase> PopupControls { get { return this.popupControls; } }
        internal Hashtable ContextMenuUltras { get { return this.contextMenuUltras; } }
        internal QuickToolCustomizer QuickToolCustomizer { get { return this.quickToolCustomizer; } }
        internal DropdownCloseupManager DropdownCloseupManager { get { return this.dropdownCloseupManager; } }

        internal PopupControlBase CurrentPopupControl
        {
            get { return this.popupControls.Count > 0 ? this.popupControls[this.popupControls.Count - 1] : null; }
        }

        internal PopupManager PopupManager
        {
            get
            {
                if (this.popupManager == null)
                    this.popupManager = new PopupManager(this);
                return this.popupManager;
            }
        }

        // The menu of the toolbars' names and Lock Toolbars, shown over the dock areas.
        internal MenuAgentBase ToolbarListMenuAgent
        {
            get
            {
                if (this.toolbarListMenuAgent == null)
                    this.toolbarListMenuAgent = new MenuAgentBase(this);
                return this.toolbarListMenuAgent;
            }
        }

        internal EmbeddableEditorOwnerBase EmbeddableEditorOwner
        {
            get
            {
                if (this.editorOwner == null)
                    this.editorOwner = new EditorOwner(this);
                return this.editorOwner;
            }
        }

        private bool DesignModeBeginInitCalled
        {
            set { this.designModeBeginInitCalled = value; }
        }

        internal void InternalSetActiveTool(ToolBase tool, bool activate, bool fromKeyboard)
        {
            if (activate)
            {
                if (tool == null || tool.CanActivate)
                    this.ActiveTool = tool;
            }
            else if (this.ActiveTool == tool)
            {
                this.ActiveTool = null;
                tool.OnDeactivate();
            }
        }

        // Ends the editing of the tool being edited, keeping its value.
        internal void ForceExitEditMode()
        {
            if (this.ToolBeingEdited != null)
                this.ToolBeingEdited.ExitEditMode(false, true);
        }

        internal void NotifyAccessibilityClients(AccessibleEvents eventId)
        {
        }

        #endregion

        #region Dock areas and toolbars

        internal void AddDockArea(UltraToolbarsDockArea dockArea)
        {
            if (this.initializing)
            {
                if (this.cachedDockAreas == null)
                    this.cachedDockAreas = new ArrayList();
                if (!this.cachedDockAreas.Contains(dockArea))
                    this.cachedDockAreas.Add(dockArea);
            }
            else if (dockArea.DockedPosition != DockedPosition.Floating)
                this.dockAreas[(int)dockArea.DockedPosition] = dockArea;
        }

        internal void RemoveDockArea(UltraToolbarsDockArea dockArea)
        {
            if (this.cachedDockAreas != null)
                this.cachedDockAreas.Remove(dockArea);
            for (int i = 0; i < this.dockAreas.Length; i++)
            {
                if (this.dockAreas[i] == dockArea)
                    this.dockAreas[i] = null;
            }
        }

        // Shows the toolbars docked at the position in its dock area.
        private void AddToolbarsToDockArea(DockedPosition position)
        {
            UltraToolbarsDockArea dockArea = this.dockAreas[(int)position];
            if (dockArea != null)
                dockArea.BuildToolbars();
        }

        // Links the toolbars' tools to the root tools and shows the toolbars again, once they are placed.
        internal void OnToolsChanged()
        {
            if (this.initializing || !this.dockAreaToolbarsInitialized)
                return;
            foreach (UltraToolbar toolbar in this.toolbars)
                toolbar.HookupTools();
            for (int position = 0; position < this.dockAreas.Length; position++)
                this.AddToolbarsToDockArea((DockedPosition)position);
        }

        /// <summary>Shows the changed caption or visibility of a tool.</summary>
        internal void OnToolPropsChanged()
        {
            if (this.initializing)
                return;
            foreach (UltraToolbarsDockArea dockArea in this.dockAreas)
            {
                if (dockArea != null)
                    dockArea.UpdateTools();
            }
        }

        private void DirtyChildElements()
        {
            this.OnToolPropsChanged();
        }

        // The dock areas show or hide and enable with the manager.
        private void SyncAssociatedObjectsVisibleState()
        {
            foreach (UltraToolbarsDockArea dockArea in this.dockAreas)
            {
                if (dockArea != null)
                    dockArea.UpdateTools();
            }
        }

        private void SyncAssociatedObjectsEnabledState()
        {
            foreach (UltraToolbarsDockArea dockArea in this.dockAreas)
            {
                if (dockArea != null)
                    dockArea.Enabled = this.enabled;
            }
        }

        private bool IsTaskPaneToolbarActive(UltraTaskPaneToolbar toolbar)
        {
            return false;
        }

        // The dock area's element under the screen point; the dock areas here draw no elements.
        private UIElement DockAreaElementFromScreenPoint(Point point)
        {
            return null;
        }

        // The tool under the screen point, from the dock areas' tool strips.
        private ToolBase ToolFromPoint(Point point)
        {
            foreach (UltraToolbarsDockArea dockArea in this.dockAreas)
            {
                ToolBase tool = dockArea != null ? dockArea.ToolFromScreenPoint(point) : null;
                if (tool != null)
                    return tool;
            }
            return null;
        }

        // The element of the type showing the context; the toolbars here are shown by tool strips.
        internal UIElement GetUIElement(Type elementType, object context)
        {
            return null;
        }

        internal static UltraToolbarsManager FromContainer(Control container)
        {
            foreach (Control control in container.Controls)
            {
                UltraToolbarsDockArea dockArea = control as UltraToolbarsDockArea;
                if (dockArea != null && dockArea.ToolbarsManager != null)
                    return dockArea.ToolbarsManager;
            }
            return null;
        }

        #endregion

        #region Images

        internal Image CheckMarkBitmap
        {
            get { return this.GetCachedBitmap(CachedBitmapIndex.CheckMark) ?? new Bitmap(16, 16); }
        }

        internal Size CheckMarkElementSize
        {
            get { return new Size(this.CheckMarkBitmap.Width + 4, this.CheckMarkBitmap.Height + 4); }
        }

        internal Image MenuExpandButton2003
        {
            get { return this.GetChevronBitmap(false, false, false); }
        }

        // The chevron, down for a horizontal toolbar and right for a vertical one; an empty image when the
        // image resource is missing.
        internal Image GetChevronBitmap(bool onToolbar, bool vertical, bool large)
        {
            CachedBitmapIndex index = large
                ? (vertical ? CachedBitmapIndex.ChevronRightLarge : CachedBitmapIndex.ChevronDownLarge)
                : (vertical ? CachedBitmapIndex.ChevronRightSmall : CachedBitmapIndex.ChevronDownSmall);
            return this.GetCachedBitmap(index) ?? new Bitmap(large ? 16 : 8, large ? 16 : 8);
        }

        #endregion

        #region Appearance

        internal static Color LightenColor(Color color)
        {
            return Color.FromArgb(color.A, color.R + (255 - color.R) / 2, color.G + (255 - color.G) / 2, color.B + (255 - color.B) / 2);
        }

        // True when the property is requested and not set yet.
        internal static bool ShouldSetAppearanceProperty(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, AppearancePropFlags property)
        {
            return (requestedProps & property) != 0 && !appearance.HasPropertyBeenSet(property);
        }

        // The popup tool's own appearance: its menu settings.
        private void ResolvePopupAppearance(ToolBase popupTool, UIRole role, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            PopupMenuTool menu = popupTool as PopupMenuTool;
            if (menu != null)
                menu.ResolveAppearance(ref appearance, ref requestedProps, false, false);
        }

        internal void ResolveMenuItemCheckMarkAppearance(PopupMenuTool menu, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool isActive)
        {
            if (ShouldSetAppearanceProperty(ref appearance, ref requestedProps, AppearancePropFlags.BackColor))
            {
                appearance.BackColor = isActive ? XPItemColor.HighlightMouseOver : SystemColors.Menu;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if (ShouldSetAppearanceProperty(ref appearance, ref requestedProps, AppearancePropFlags.BorderColor))
            {
                appearance.BorderColor = XPItemColor.HighlightBorder;
                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
        }

        internal void DrawToolSelectionRect(UIElement element, ref UIElementDrawParams drawParams, ToolBase tool)
        {
            ControlPaint.DrawFocusRectangle(drawParams.Graphics, element.Rect);
        }

        internal static void DrawToolDragInsertionPoint(bool vertical, bool atFarEnd, UIElement element, ref UIElementDrawParams drawParams)
        {
            Rectangle rect = element.Rect;
            int x = atFarEnd ? rect.Right - 1 : rect.Left;
            if (vertical)
                drawParams.Graphics.DrawLine(SystemPens.ControlText, x, rect.Top, x, rect.Bottom);
            else
                drawParams.Graphics.DrawLine(SystemPens.ControlText, rect.Left, atFarEnd ? rect.Bottom - 1 : rect.Top, rect.Right, atFarEnd ? rect.Bottom - 1 : rect.Top);
        }

        // True when the point is within 3 pixels of one of the edges of the rectangle.
        internal static bool PointInToolResizeArea(ToolResizeEdges edges, Rectangle rect, Point point)
        {
            const int width = 3;
            if (!rect.Contains(point))
                return false;
            return ((edges & ToolResizeEdges.Left) != 0 && point.X < rect.Left + width)
                || ((edges & ToolResizeEdges.Right) != 0 && point.X >= rect.Right - width)
                || ((edges & ToolResizeEdges.Top) != 0 && point.Y < rect.Top + width)
                || ((edges & ToolResizeEdges.Bottom) != 0 && point.Y >= rect.Bottom - width);
        }

        #endregion

        #region Keys and mnemonics

        // The manager takes no keys of its own here: the tools have no shortcuts and the menus are
        // context menu strips that take their keys themselves.
        internal bool ProcessEscapeKey(bool fromMessageFilter)
        {
            if (this.ToolBeingEdited != null)
            {
                this.ToolBeingEdited.ExitEditMode(true, true);
                return true;
            }
            return false;
        }

        internal bool ProcessNavigationKey(Keys keyCode, bool fromMessageFilter)
        {
            return false;
        }

        internal bool ProcessMnemonic(char mnemonic)
        {
            foreach (UltraToolbar toolbar in this.toolbars)
            {
                foreach (ToolBase tool in toolbar.Tools)
                {
                    if (tool.IsShown && tool.EnabledResolved && char.ToLowerInvariant(Utilities.GetFirstMnemonicChar(tool.CaptionResolved)) == char.ToLowerInvariant(mnemonic))
                    {
                        tool.OnToolClick();
                        return true;
                    }
                }
            }
            return false;
        }

        private void ProcessPreMouseDown(ref Message msg)
        {
        }

        private bool ShouldKeyMessageBeEaten()
        {
            return false;
        }

        private bool ToggleFirstMenuItemFocus()
        {
            return false;
        }

        private void OnDragToolbarMove()
        {
        }

        #endregion

        #region Form and designer events

        private void InitUserPreferenceChanged()
        {
            Microsoft.Win32.SystemEvents.UserPreferenceChanged += this.OnUserPreferenceChanged;
        }

        // Lets go of the system's and the form's events, so that a closed form is not kept alive by them.
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                Microsoft.Win32.SystemEvents.UserPreferenceChanged -= this.OnUserPreferenceChanged;
                this.UnhookFormEvents();
                this.UnhookEndInitForm();
                this.UnhookEndInitUserControl();
                this.UnhookMdiParentEvents();
                this.UnhookActiveMdiChildEvents();
            }
            base.Dispose(disposing);
        }

        private void OnUserPreferenceChanged(object sender, Microsoft.Win32.UserPreferenceChangedEventArgs e)
        {
            StyleUtils.DirtyCachedPropertyVals(this);
            this.OnToolPropsChanged();
        }

        private void OnFormLoad(object sender, EventArgs e)
        {
            if (!this.dockAreaToolbarsInitialized)
                this.InitializeDockAreaToolbars();
        }

        private void OnModalFormLoad(object sender, EventArgs e)
        {
            this.OnFormLoad(sender, e);
        }

        private void OnFormActivated(object sender, EventArgs e)
        {
            this.isFormActive = true;
        }

        private void OnFormDeactivate(object sender, EventArgs e)
        {
            this.isFormActive = false;
            this.HookOwnedFormDeactivateEvent();
        }

        private void OnOwnedFormDeactivate(object sender, EventArgs e)
        {
            this.isFormActive = false;
        }

        private void OnFormClosed(object sender, EventArgs e)
        {
            if (this.saveSettings)
                this.SaveComponentSettings();
        }

        private void OnFormDisposed(object sender, EventArgs e)
        {
            this.UnhookFormEvents();
            this.UnhookEndInitForm();
        }

        private void OnFormParentChanged(object sender, EventArgs e)
        {
            this.HookFormEvents();
        }

        private void OnFormSizeChanged(object sender, EventArgs e)
        {
            Form form = sender as Form;
            if (form != null)
                this.cachedFormWindowState = form.WindowState;
        }

        private void OnFormLayout(object sender, LayoutEventArgs e) { }
        private void OnFormMove(object sender, EventArgs e) { }
        private void OnFormResize(object sender, EventArgs e) { }
        private void OnFormPaint(object sender, PaintEventArgs e) { }
        private void OnFormLocationChanged(object sender, EventArgs e) { }
        private void OnFormMenuStart(object sender, EventArgs e) { }
        private void OnFormMdiChildActivated(object sender, EventArgs e) { }
        private void OnMdiParentFormActivationChanged(object sender, EventArgs e) { }
        private void OnActiveMdiChildResize(object sender, EventArgs e) { }

        private void OnActiveMdiChildDisposed(object sender, EventArgs e)
        {
            this.UnhookActiveMdiChildEvents();
        }

        private void UnhookFormEvents()
        {
            ContainerControl container = this.hookedContainerControl;
            this.hookedContainerControl = null;
            if (container == null)
                return;
            container.Layout -= this.OnFormLayout;
            container.Move -= this.OnFormMove;
            container.Resize -= this.OnFormResize;
            container.Paint -= this.OnFormPaint;
            container.ParentChanged -= this.OnFormParentChanged;
            Form form = container as Form;
            if (form == null)
                return;
            form.Activated -= this.OnFormActivated;
            form.Closed -= this.OnFormClosed;
            form.Deactivate -= this.OnFormDeactivate;
            form.MdiChildActivate -= this.OnFormMdiChildActivated;
            form.MenuStart -= this.OnFormMenuStart;
            form.SizeChanged -= this.OnFormSizeChanged;
            form.LocationChanged -= this.OnFormLocationChanged;
            form.Disposed -= this.OnFormDisposed;
            form.Load -= this.OnModalFormLoad;
        }

        private void UnhookEndInitForm()
        {
            if (this.hookedEndInitForm == null)
                return;
            this.hookedEndInitForm.Load -= this.OnFormLoad;
            this.hookedEndInitForm.MdiChildActivate -= this.OnFormMdiChildActivated;
            this.hookedEndInitForm = null;
        }

        private void UnhookEndInitUserControl()
        {
            if (this.hookedUserControl == null)
                return;
            this.hookedUserControl.Load -= this.OnFormLoad;
            this.hookedUserControl = null;
        }

        private void UnhookMdiParentEvents()
        {
            if (this.hookedMdiParent == null)
                return;
            this.hookedMdiParent.MdiChildActivate -= this.OnMdiParentFormActivationChanged;
            this.hookedMdiParent.Activated -= this.OnMdiParentFormActivationChanged;
            this.hookedMdiParent.Deactivate -= this.OnMdiParentFormActivationChanged;
            this.hookedMdiParent = null;
        }

        private void UnhookActiveMdiChildEvents()
        {
            if (this.hookedActiveMdiChild == null)
                return;
            this.hookedActiveMdiChild.Resize -= this.OnActiveMdiChildResize;
            this.hookedActiveMdiChild.Disposed -= this.OnActiveMdiChildDisposed;
            this.hookedActiveMdiChild = null;
        }

        private void MergeMdiChild(UltraToolbarsManager childManager)
        {
        }

        private void RegisterDockWithinContainer()
        {
            Infragistics.Win.UltraWinDock.DockingAreaManager.RegisterDockingAreaParent(this.dockWithinContainer);
        }

        private void VerifyDesignerDesignModeState()
        {
        }

        private void OnComponentRemoving(object sender, ComponentEventArgs e)
        {
            UltraToolbarsDockArea dockArea = e.Component as UltraToolbarsDockArea;
            if (dockArea != null)
                this.RemoveDockArea(dockArea);
        }

        private void OnComponentRename(object sender, ComponentRenameEventArgs e) { }
        private void OnDesignerHostTransactionClose(object sender, DesignerTransactionCloseEventArgs e) { }
        private void OnDesignerHost_Activated(object sender, EventArgs e) { }
        private void OnDesignerHost_Deactivated(object sender, EventArgs e) { }

        // A context menu given by SetContextMenuUltra drops down the popup menu of its key instead.
        private void OnContextMenuPopup(object sender, EventArgs e)
        {
            ContextMenu menu = (ContextMenu)sender;
            foreach (DictionaryEntry entry in this.contextMenuUltras)
            {
                ContextMenuUltraData data = (ContextMenuUltraData)entry.Value;
                PopupToolBase popup = data.Menu == menu && this.tools.Exists(data.Key) ? this.tools[data.Key] as PopupToolBase : null;
                if (popup != null)
                {
                    Control control = menu.SourceControl;
                    popup.MenuAgent.DropDown(control, control.PointToClient(Cursor.Position), Rectangle.Empty,
                        DropDownPosition.BelowExclusionRect, false, true, false, true);
                }
            }
        }

        #endregion

        #region Editor events

        private void OnEditor_AfterEnterEditMode(object sender, EventArgs e) { }
        private void OnEditor_AfterExitEditMode(object sender, EventArgs e) { }
        private void OnEditor_BeforeEnterEditMode(object sender, CancelEventArgs e) { }
        private void OnEditor_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e) { }
        private void OnEditor_BeforeDropDown(object sender, CancelEventArgs e) { }
        private void OnEditor_AfterDropdown(object sender, EventArgs e) { }
        private void OnEditor_AfterCloseup(object sender, EventArgs e) { }
        private void OnEditor_SelectionChanged(object sender, EventArgs e) { }
        private void OnEditor_KeyPress(object sender, KeyPressEventArgs e) { }
        private void OnEditor_KeyUp(object sender, KeyEventArgs e) { }

        // Enter ends the editing keeping the value, Escape cancels it.
        private void OnEditor_KeyDown(object sender, KeyEventArgs e)
        {
            if (this.ToolBeingEdited == null)
                return;
            if (e.KeyCode == Keys.Enter)
                this.ToolBeingEdited.ExitEditMode(false, true);
            else if (e.KeyCode == Keys.Escape)
                this.ToolBeingEdited.ExitEditMode(true, true);
        }

        private void OnEditor_ValueChanged(object sender, EventArgs e)
        {
            if (this.ToolBeingEdited != null)
                this.FireEvent(ToolbarEventIds.ToolValueChanged, new ToolEventArgs(this.ToolBeingEdited));
        }

        #endregion

        #region Settings

        private ToolbarsManagerSettings Settings
        {
            get
            {
                if (this.settings == null)
                    this.settings = new ToolbarsManagerSettings(this.settingsKey ?? this.Site?.Name ?? "UltraToolbarsManager");
                return this.settings;
            }
        }

        // The layout kept in the settings: the toolbars' docked positions, rows, columns and visibility,
        // and the visibility of the tools' instances.
        private void SaveAsBinary(Stream stream, bool saveUserInfo)
        {
            new BinaryFormatter().Serialize(stream, this.GetLayout());
        }

        private void SaveAsXml(Stream stream, bool saveUserInfo)
        {
            StreamWriter writer = new StreamWriter(stream);
            foreach (string line in this.GetLayout())
                writer.WriteLine(line);
            writer.Flush();
        }

        private void LoadFromBinary(Stream stream)
        {
            this.ApplyLayout((string[])new BinaryFormatter().Deserialize(stream));
        }

        private void LoadFromXml(Stream stream)
        {
            List<string> lines = new List<string>();
            StreamReader reader = new StreamReader(stream);
            for (string line = reader.ReadLine(); line != null; line = reader.ReadLine())
                lines.Add(line);
            this.ApplyLayout(lines.ToArray());
        }

        private string[] GetLayout()
        {
            List<string> lines = new List<string>();
            foreach (UltraToolbar toolbar in this.toolbars)
            {
                List<string> hidden = new List<string>();
                foreach (ToolBase tool in toolbar.Tools)
                {
                    if (tool.HasInstanceProps && tool.InstanceProps.Visible == DefaultableBoolean.False)
                        hidden.Add(tool.Key);
                }
                lines.Add(string.Join("\t", new[] { toolbar.Key, toolbar.DockedPosition.ToString(), toolbar.DockedRow.ToString(),
                    toolbar.DockedColumn.ToString(), toolbar.Visible.ToString(), string.Join("|", hidden.ToArray()) }));
            }
            return lines.ToArray();
        }

        private void ApplyLayout(string[] lines)
        {
            foreach (string line in lines)
            {
                string[] parts = line.Split('\t');
                if (parts.Length < 6 || !this.toolbars.Exists(parts[0]))
                    continue;
                UltraToolbar toolbar = this.toolbars[parts[0]];
                toolbar.DockedPosition = (DockedPosition)Enum.Parse(typeof(DockedPosition), parts[1]);
                toolbar.DockedRow = int.Parse(parts[2]);
                toolbar.DockedColumn = int.Parse(parts[3]);
                toolbar.Visible = bool.Parse(parts[4]);
                List<string> hidden = new List<string>(parts[5].Split('|'));
                foreach (ToolBase tool in toolbar.Tools)
                {
                    if (hidden.Contains(tool.Key))
                        tool.InstanceProps.Visible = DefaultableBoolean.False;
                }
            }
        }

        #endregion
    }

    // The component role of a toolbars manager: its roles by the numbers of StyleUtils.Role.
    internal class ToolbarsComponentRole : ComponentRole
    {
        private static string[] roleNames;

        internal ToolbarsComponentRole(UltraToolbarsManager manager) : base("UltraToolbarsManager")
        {
        }

        protected override string[] GetCachedRoleNames()
        {
            if (roleNames == null)
                roleNames = StyleUtils.GetSortedRoleNamesForCaching();
            return roleNames;
        }
    }

    // The application settings a manager keeps its layout in, under its settings key.
    internal class ToolbarsManagerSettings : ApplicationSettingsBase
    {
        internal ToolbarsManagerSettings(string settingsKey) : base(settingsKey)
        {
        }

        [UserScopedSetting]
        public byte[] BinaryData
        {
            get { return (byte[])this["BinaryData"]; }
            set { this["BinaryData"] = value; }
        }

        [UserScopedSetting]
        public string XmlData
        {
            get { return (string)this["XmlData"]; }
            set { this["XmlData"] = value; }
        }
    }

    // The menu key a control's context menu shows, and the context menu made for it.
    internal class ContextMenuUltraData
    {
        internal ContextMenuUltraData(string key, ContextMenu menu)
        {
            this.Key = key;
            this.Menu = menu;
        }

        internal string Key { get; set; }

        internal ContextMenu Menu { get; private set; }
    }

    internal class ToolbarsManagerMetrics
    {
        // The room between an editor tool's caption and its editor.
        internal int EditorLabelPadding { get { return 3; } }
    }

    // The quick customizing of tools by Alt+drag; not offered here.
    internal class QuickToolCustomizer
    {
        internal bool EnterQuickCustomizeMode(ToolBase tool)
        {
            return false;
        }
    }

    /// <summary>The window a floating toolbar is shown in.</summary>
    public class FloatingToolbarWindowBase : Form
    {
        public UltraToolbar Toolbar { get; internal set; }

        public UltraToolbarsDockArea DockArea { get; internal set; }
    }

    /// <summary>The colours of the Office 2003 look.</summary>
    public class MicrosoftColorTable
    {
        internal static readonly MicrosoftColorTable Instance = new MicrosoftColorTable();

        public Color HighlightPopupMenuItem { get { return Color.FromArgb(255, 238, 194); } }
        public Color MenuDroppedBackColor { get { return Color.FromArgb(246, 246, 246); } }
        public Color PopupMenuBorder { get { return Color.FromArgb(0, 45, 150); } }
        public Color TaskPaneActiveCaptionLight { get { return Color.FromArgb(227, 239, 255); } }
        public Color TaskPaneActiveCaptionDark { get { return Color.FromArgb(123, 164, 224); } }
        public Color MainMenuBarGradientLight { get { return Color.FromArgb(246, 246, 246); } }
        public Color MainMenuBarGradientDark { get { return Color.FromArgb(158, 190, 245); } }
        public Color FloatingControlContainerToolbar { get { return Color.FromArgb(246, 246, 246); } }
        public Color ToolbarGradientLight { get { return Color.FromArgb(221, 236, 254); } }
        public Color ToolbarGradientDark { get { return Color.FromArgb(129, 169, 226); } }
        public Color HighlightQuickCustomizeGradientLight { get { return Color.FromArgb(255, 244, 204); } }
        public Color HighlightQuickCustomizeGradientDark { get { return Color.FromArgb(255, 208, 145); } }
        public Color HighlightQuickCustomizeFloating { get { return Color.FromArgb(255, 238, 194); } }
        public Color QuickCustomizeOpenFloating { get { return Color.FromArgb(254, 128, 62); } }
        public Color QuickCustomizeOpenGradientLight { get { return Color.FromArgb(254, 128, 62); } }
        public Color QuickCustomizeOpenGradientDark { get { return Color.FromArgb(255, 223, 154); } }
        public Color QuickCustomizeGradientLight { get { return Color.FromArgb(117, 166, 241); } }
        public Color QuickCustomizeGradientDark { get { return Color.FromArgb(0, 53, 145); } }
    }
}
