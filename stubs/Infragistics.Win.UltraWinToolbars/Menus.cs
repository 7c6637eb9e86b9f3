// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the menus. A menu agent holds the items of a dropped-down menu (tools, or special commands such as
// Lock Toolbars) and shows them in a Windows Forms context menu strip; clicking an entry calls the
// item's OnClick. Also the quick-customize menus, the popup control and the drop-down manager.
// Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>Sizes of the parts of a menu.</summary>
    public class MenuMetrics
    {
        public int PaddingAroundMenuitem { get { return 2; } }
        public int MenuitemImagePaddingLeftRight { get { return 3; } }
    }

    /// <summary>The items of a menu, and the menu they are dropped down in.</summary>
    public class MenuAgentBase
    {
        private readonly PopupToolBase popupTool;
        private readonly UltraToolbarsManager manager;
        private readonly List<MenuItemBase> menuItems = new List<MenuItemBase>();
        private readonly MenuMetrics metrics = new MenuMetrics();
        private ContextMenuStrip strip;
        private PopupControlBase popupControl;

        internal MenuAgentBase(PopupToolBase popupTool)
        {
            this.popupTool = popupTool;
        }

        internal MenuAgentBase(UltraToolbarsManager manager)
        {
            this.manager = manager;
        }

        public List<MenuItemBase> MenuItems
        {
            get { return this.menuItems; }
        }

        public PopupToolBase PopupTool
        {
            get { return this.popupTool; }
        }

        // The tool whose menu this is, when it was torn away: none here.
        internal PopupToolBase TearawayTool
        {
            get { return null; }
        }

        public UltraToolbarsManager ToolbarsManager
        {
            get { return this.manager ?? (this.popupTool != null ? this.popupTool.ToolbarsManager : null); }
        }

        public bool IsOpen
        {
            get { return this.strip != null && this.strip.Visible; }
        }

        public MenuItemBase ActiveMenuItem { get; internal set; }

        public bool MenuItemsActivated { get; set; }

        internal PopupControlBase PopupControl
        {
            get
            {
                if (this.popupControl == null)
                    this.popupControl = PopupMenuControl.Create(this);
                return this.popupControl;
            }
        }

        internal MenuMetrics Metrics { get { return this.metrics; } }
        internal bool ShowAddRemoveCheckColumn { get { return false; } }
        internal bool ShowImages { get { return true; } }
        internal Size ImageSize { get { return new Size(16, 16); } }
        internal int ShowFullMenuDelayShort { get { return 200; } }
        internal bool IsShowFullMenuTimerExpired { get { return true; } }

        // The menus here always show all their items.
        internal void ShowFullMenu(int delay)
        {
        }

        internal void CancelPendingFullMenuDisplay()
        {
        }

        internal void CancelPendingSubmenuDropDowns()
        {
        }

        // Closes the submenus dropped down from this menu's items, but the one of exceptTool.
        internal void CloseOpenSubmenuTools(ToolBase exceptTool, bool closeAll)
        {
            foreach (MenuItemBase item in this.menuItems)
            {
                PopupToolBase popup = item.Tool != null ? item.Tool.UnderlyingTool as PopupToolBase : null;
                if (popup != null && item.Tool != exceptTool)
                    popup.ClosePopup();
            }
        }

        // The icon column's appearance: the menu's back colour.
        internal void ResolveIconAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool recentlyUsed)
        {
            if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = SystemColors.Menu;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
        }

        // Empties the menu, to be filled again.
        internal void ReInitialize()
        {
            this.menuItems.Clear();
        }

        // Drops the menu down at the point of the owning control; a click on an entry calls its item's OnClick.
        public void DropDown(Control owningControl, Point point, Rectangle exclusionRect, DropDownPosition dropDownPosition,
            bool delay, bool closeIfAlreadyOpen, bool alignRight, bool autocloseDropdown)
        {
            if (this.IsOpen)
            {
                if (closeIfAlreadyOpen)
                    this.CloseDropDown(false);
                return;
            }
            this.strip = new ContextMenuStrip();
            foreach (MenuItemBase item in this.menuItems)
            {
                if (item.IsFirstInGroup && this.strip.Items.Count > 0)
                    this.strip.Items.Add(new ToolStripSeparator());
                MenuItemBase clicked = item;
                ToolStripMenuItem entry = new ToolStripMenuItem(item.Text);
                entry.Enabled = item.Enabled;
                entry.Checked = item.IsCheckedAsVisible;
                entry.Click += delegate { clicked.OnClick(); };
                this.strip.Items.Add(entry);
            }
            this.strip.Show(owningControl, point);
        }

        public void CloseDropDown(bool closeParent)
        {
            if (this.strip != null)
            {
                this.strip.Close();
                this.strip.Dispose();
                this.strip = null;
            }
        }
    }

    /// <summary>An item of a menu.</summary>
    public abstract class MenuItemBase
    {
        private readonly MenuAgentBase menuAgent;

        protected MenuItemBase(MenuAgentBase menuAgent)
        {
            this.menuAgent = menuAgent;
        }

        public MenuAgentBase MenuAgent
        {
            get { return this.menuAgent; }
        }

        public virtual UltraToolbarsManager ToolbarsManager
        {
            get { return this.menuAgent != null ? this.menuAgent.ToolbarsManager : null; }
        }

        protected internal abstract string Text { get; }
        protected internal virtual bool Enabled { get { return true; } }
        protected internal virtual bool IsFirstInGroup { get { return false; } }
        protected internal virtual bool IsCheckedAsVisible { get { return false; } }
        protected internal virtual ToolBase Tool { get { return null; } }
        public virtual UIRole UIRole { get { return null; } }

        protected internal virtual void OnClick()
        {
        }

        internal virtual bool IsSameMenuItem(MenuItemBase menuItem)
        {
            return menuItem != null && menuItem.GetType() == this.GetType();
        }

        protected virtual UIElement GetMenuUIElement(UIElement parentElement, UIElement previousElement)
        {
            PopupMenuItemUIElement element = previousElement as PopupMenuItemUIElement;
            if (element == null || element.Parent != parentElement)
                element = new PopupMenuItemUIElement(parentElement, this);
            element.InitializeElement(this);
            return element;
        }

        protected internal virtual Type GetMenuUIElementType()
        {
            return typeof(PopupMenuItemUIElement);
        }

        // The size of the text in the resolved font.
        protected internal Size MeasureString(ref AppearanceData appearance, Graphics graphics, string text)
        {
            Font font = appearance.CreateFont(Control.DefaultFont) ?? Control.DefaultFont;
            return TextRenderer.MeasureText(text ?? string.Empty, font);
        }
    }

    /// <summary>A menu entry for a tool.</summary>
    public class ToolMenuItem : MenuItemBase
    {
        private readonly ToolBase tool;
        private int clickCount;

        public ToolMenuItem(ToolBase tool) : base(null)
        {
            this.tool = tool;
        }

        public override UltraToolbarsManager ToolbarsManager
        {
            get { return base.ToolbarsManager ?? (this.tool != null ? this.tool.ToolbarsManager : null); }
        }

        protected internal override ToolBase Tool { get { return this.tool; } }
        protected internal override string Text { get { return this.tool.CaptionResolved; } }
        protected internal override bool Enabled { get { return this.tool.EnabledResolved; } }

        protected virtual bool ActivatesTool { get { return false; } }
        protected internal virtual bool CanActivate { get { return this.Enabled; } }
        protected internal virtual void Activate() { }
        protected internal virtual void Deactivate() { }
        internal virtual string DefaultAction { get { return null; } }
        protected internal virtual void DisplayCustomizeContextMenu(Point location) { }
        protected internal virtual bool DisplayImage { get { return true; } }
        protected internal virtual bool DisplayText { get { return true; } }
        internal virtual void DoDefaultAction() { this.OnClick(); }
        protected internal virtual bool DrawAsActive { get { return false; } }
        protected internal virtual bool DrawAsPressed { get { return false; } }
        protected internal virtual bool DrawStateUsingCheckmark { get { return false; } }
        protected internal virtual EmbeddableEditorBase Editor { get { return this.tool.Editor; } }
        protected internal virtual ImageList ImageList { get { return this.tool.ImageList; } }
        protected internal virtual bool IsBeingCustomized { get; set; }
        protected internal virtual bool IsOpen { get { return this.tool.UnderlyingTool is PopupToolBase && ((PopupToolBase)this.tool.UnderlyingTool).IsOpen; } }
        protected internal virtual bool IsPopup { get { return this.tool.UnderlyingTool is PopupToolBase; } }
        protected internal virtual bool RecentlyUsed { get { return true; } }
        protected internal virtual string ShortcutText { get { return string.Empty; } }

        protected internal virtual void DropDown(Control owningControl, Point point, Rectangle exclusionRect, DropDownPosition dropDownPosition,
            bool delay, bool closeIfAlreadyOpen, bool alignRight, bool autocloseDropdown)
        {
            PopupToolBase popup = this.tool.UnderlyingTool as PopupToolBase;
            if (popup != null)
                popup.MenuAgent.DropDown(owningControl, point, exclusionRect, dropDownPosition, delay, closeIfAlreadyOpen, alignRight, autocloseDropdown);
        }

        protected internal virtual int IncrementClickCount()
        {
            return ++this.clickCount;
        }

        protected internal override void OnClick()
        {
            this.tool.OnToolClick();
        }

        internal override bool IsSameMenuItem(MenuItemBase menuItem)
        {
            ToolMenuItem other = menuItem as ToolMenuItem;
            return other != null && other.tool == this.tool;
        }

        protected internal virtual void ResolveAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool drawAsActive)
        {
            this.tool.ResolveAppearance(false, ref appearance, ref requestedProps, drawAsActive, false);
        }

        protected internal virtual Size GetTextSize()
        {
            AppearanceData appearance = new AppearanceData();
            AppearancePropFlags requestedProps = AppearancePropFlags.FontData;
            this.ResolveAppearance(ref appearance, ref requestedProps, this.DrawAsActive);
            return this.GetTextSize(appearance);
        }

        protected internal virtual Size GetTextSize(AppearanceData appearance)
        {
            return this.MeasureString(ref appearance, null, this.Text);
        }

        // The room of the entry's text: its text's size.
        protected internal virtual Size TextAreaSize
        {
            get { return this.GetTextSize(); }
        }
    }

    /// <summary>A menu entry for a command of the menus themselves (lock the toolbars, customize, reset).</summary>
    public abstract class SpecialCommandMenuItemBase : MenuItemBase
    {
        protected SpecialCommandMenuItemBase(MenuAgentBase menuAgent) : base(menuAgent)
        {
        }
    }

    /// <summary>The menu of the quick-customize button: the tools pushed off the toolbar, and "Add or Remove Buttons".</summary>
    internal class QuickCustomizeAgent : MenuAgentBase
    {
        private readonly QuickCustomizeTool tool;

        internal QuickCustomizeAgent(QuickCustomizeTool tool) : base(tool)
        {
            this.tool = tool;
        }

        internal UltraToolbar[] RootToolbars
        {
            get { return this.tool.Toolbar.GetToolbarPickerRootToolbars(); }
        }

        // The toolbar of the tools that did not fit; all fit here.
        internal UltraToolbar BumpedToolsToolbar
        {
            get { return null; }
        }
    }

    /// <summary>The menu listing a toolbar's tools, each to be shown or hidden.</summary>
    internal class AddRemoveButtonsAgent : MenuAgentBase
    {
        internal AddRemoveButtonsAgent(QuickCustomizeTool tool) : base(tool)
        {
        }
    }

    /// <summary>The menu listing the toolbars that can be customized.</summary>
    internal class ToolbarPickerMenuAgent : MenuAgentBase
    {
        internal ToolbarPickerMenuAgent(QuickCustomizeTool tool) : base(tool)
        {
        }
    }

    internal class AddRemoveButtonsMenuItem : MenuItemBase
    {
        private readonly QuickCustomizeTool tool;

        internal AddRemoveButtonsMenuItem(QuickCustomizeTool tool) : base(null)
        {
            this.tool = tool;
        }

        public override UltraToolbarsManager ToolbarsManager
        {
            get { return this.tool.ToolbarsManager; }
        }

        protected internal override string Text
        {
            get { return this.tool.ToolbarsManager.AddRemoveButtonsLiteral; }
        }

        protected internal override void OnClick()
        {
            this.tool.DropDownAddRemoveButtonsMenu(this.tool.Toolbar, this.tool.ToolbarsManager.DockWithinContainer, Cursor.Position,
                Rectangle.Empty, DropDownPosition.BelowExclusionRect, false, false, false, true);
        }
    }

    // Shows or hides the tool on its toolbar.
    internal class AddRemoveToolMenuItem : MenuItemBase
    {
        private readonly ToolBase tool;

        internal AddRemoveToolMenuItem(ToolBase tool) : base(null)
        {
            this.tool = tool;
        }

        protected internal override string Text { get { return this.tool.CaptionResolved; } }
        protected internal override bool IsCheckedAsVisible { get { return this.tool.InstanceProps.Visible != DefaultableBoolean.False; } }

        protected internal override void OnClick()
        {
            this.tool.InstanceProps.Visible = this.IsCheckedAsVisible ? DefaultableBoolean.False : DefaultableBoolean.True;
        }
    }

    // Shows every tool of the toolbar again.
    internal class ResetToolbarMenuItem : SpecialCommandMenuItemBase
    {
        private readonly UltraToolbar toolbar;

        internal ResetToolbarMenuItem(UltraToolbar toolbar, MenuAgentBase menuAgent) : base(menuAgent)
        {
            this.toolbar = toolbar;
        }

        protected internal override string Text { get { return this.toolbar.ToolbarsManager.ResetToolbarLiteral; } }
        protected internal override bool IsFirstInGroup { get { return true; } }

        protected internal override void OnClick()
        {
            foreach (ToolBase tool in this.toolbar.Tools)
            {
                if (tool.HasInstanceProps)
                    tool.InstanceProps.Visible = DefaultableBoolean.Default;
            }
        }
    }

    // The customize dialog; there is none here, so the entry only closes the menu.
    internal class CustomizeMenuItem : SpecialCommandMenuItemBase
    {
        internal CustomizeMenuItem(MenuAgentBase menuAgent) : base(menuAgent)
        {
        }

        protected internal override string Text { get { return this.ToolbarsManager.CustomizeLiteral; } }

        protected internal override void OnClick()
        {
            this.MenuAgent.CloseDropDown(true);
        }
    }

    // Drops down the add-or-remove menu of one toolbar.
    internal class ToolbarPickerMenuItem : MenuItemBase
    {
        private readonly QuickCustomizeTool tool;
        private readonly UltraToolbar toolbar;

        internal ToolbarPickerMenuItem(QuickCustomizeTool tool, UltraToolbar toolbar) : base(null)
        {
            this.tool = tool;
            this.toolbar = toolbar;
        }

        protected internal override string Text { get { return this.toolbar.Text ?? this.toolbar.Key; } }

        protected internal override void OnClick()
        {
            this.tool.DropDownAddRemoveButtonsMenu(this.toolbar, this.tool.ToolbarsManager.DockWithinContainer, Cursor.Position,
                Rectangle.Empty, DropDownPosition.BelowExclusionRect, false, false, false, true);
        }
    }

    /// <summary>The control a menu is drawn in.</summary>
    [System.ComponentModel.ToolboxItem(false)]
    public class PopupControlBase : Control
    {
        private readonly MenuAgentBase menuAgent;

        internal PopupControlBase(MenuAgentBase menuAgent)
        {
            this.menuAgent = menuAgent;
        }

        internal MenuAgentBase MenuAgent
        {
            get { return this.menuAgent; }
        }

        internal UltraToolbarsManager ToolbarsManager
        {
            get { return this.menuAgent.ToolbarsManager; }
        }

        protected internal virtual bool SupportsAnimation
        {
            get { return false; }
        }

        protected internal virtual ControlUIElementBase GetControlUIElement()
        {
            return null;
        }
    }

    /// <summary>The main element of a popup menu control.</summary>
    public class PopupMenuControlUIElement : ControlUIElementBase
    {
        public PopupMenuControlUIElement(PopupMenuControl control) : base(control, null)
        {
        }
    }

    /// <summary>Closes the open menus.</summary>
    public class PopupManager
    {
        private readonly UltraToolbarsManager manager;

        internal PopupManager(UltraToolbarsManager manager)
        {
            this.manager = manager;
        }

        public void CloseAllPopups()
        {
            foreach (PopupControlBase popup in this.manager.PopupControls.ToArray())
                popup.MenuAgent.CloseDropDown(true);
            this.manager.PopupControls.Clear();
        }
    }

    /// <summary>The menus waiting to drop down or close after a delay; the menus here open and close at once.</summary>
    public class DropdownCloseupManager
    {
        internal void CancelPendingDropdownRequest(MenuAgentBase menuAgent)
        {
        }
    }
}
