// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// a toolbar with its tools, the manager's toolbars collection, the toolbar and menu settings, and the
// task pane toolbar. A toolbar is docked at an edge (Top unless set) in a row and column; its tools are
// instances of the manager's root tools of the same keys. Written from the callers' use.

using System;
using System.Collections;
using System.Drawing;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>A toolbar, known by its key, showing its tools in a row.</summary>
    public class UltraToolbar : KeyedSubObjectBase, IToolsCollectionOwner
    {
        internal const int DEFAULT_TOOL_SPACING = 0;

        private readonly ToolsCollection tools;
        private readonly ToolbarSettings settings = new ToolbarSettings();
        private ToolbarSettingsResolved settingsResolved;
        private DockedPosition dockedPosition = DockedPosition.Top;
        private bool visible = true;
        private string text;

        public UltraToolbar(string key) : base(key)
        {
            this.tools = new ToolsCollection(this);
        }

        public string Text
        {
            get { return this.text; }
            set { this.text = value; this.OnChanged(); }
        }

        /// <summary>The row the toolbar is docked in; the toolbars are shown in order of rows.</summary>
        public int DockedRow { get; set; }

        public int DockedColumn { get; set; }

        public DockedPosition DockedPosition
        {
            get { return this.dockedPosition; }
            set
            {
                this.dockedPosition = value;
                if (this.ToolbarsManager != null)
                    this.ToolbarsManager.OnToolsChanged();
            }
        }

        public Point FloatingLocation { get; set; }

        public bool Visible
        {
            get { return this.visible; }
            set { this.visible = value; this.OnChanged(); }
        }

        public ToolsCollection Tools
        {
            get { return this.tools; }
        }

        public ToolbarSettings Settings
        {
            get { return this.settings; }
        }

        public ToolbarSettingsResolved SettingsResolved
        {
            get
            {
                if (this.settingsResolved == null)
                    this.settingsResolved = new ToolbarSettingsResolved(this);
                return this.settingsResolved;
            }
        }

        public UltraToolbarsManager ToolbarsManager { get; internal set; }

        public bool IsVertical
        {
            get { return this.dockedPosition == DockedPosition.Left || this.dockedPosition == DockedPosition.Right; }
        }

        public bool IsMainMenuBar { get; set; }

        public ToolbarType ToolbarType
        {
            get { return ToolbarType.Standard; }
        }

        // Whether the toolbar came from a base form (it can't be changed at design time then).
        internal bool Inherited
        {
            get { return false; }
        }

        // The width of the grab handle the toolbar is dragged by; the toolbars here are never dragged.
        internal int GrabHandleWidth
        {
            get { return 0; }
        }

        // The task pane toolbar this toolbar is part of, the tool this (popup) toolbar was torn from,
        // and the toolbars a popup toolbar lists: none here.
        public UltraTaskPaneToolbar OwningTaskPaneToolbar { get { return null; } }
        internal ToolBase TearawayToolOwner { get { return null; } }
        internal UltraToolbar[] RootToolbars { get { return null; } }

        internal QuickCustomizeTool QuickCustomizeTool { get; set; }

        // The toolbars the quick-customize menu lists: this one.
        internal UltraToolbar[] GetToolbarPickerRootToolbars()
        {
            return new UltraToolbar[] { this };
        }

        public UIRole UIRole
        {
            get
            {
                if (this.ToolbarsManager == null)
                    return null;
                return StyleUtils.GetRole(this.ToolbarsManager, this.IsVertical ? StyleUtils.Role.ToolbarVertical : StyleUtils.Role.ToolbarHorizontal);
            }
        }

        internal void Initialize(UltraToolbarsManager manager)
        {
            this.ToolbarsManager = manager;
            this.tools.Initialize(manager);
        }

        // Gives each tool the shared properties of the manager's root tool of the same key.
        internal void HookupTools()
        {
            if (this.ToolbarsManager == null)
                return;
            foreach (ToolBase tool in this.tools)
            {
                if (this.ToolbarsManager.Tools.Exists(tool.Key))
                    tool.LinkToRootTool(this.ToolbarsManager.Tools[tool.Key]);
            }
        }

        // Closes the submenus dropped down from the toolbar's tools, but the one of exceptTool.
        internal void CloseOpenSubmenuTools(ToolBase exceptTool, bool closeAll)
        {
            foreach (ToolBase tool in this.tools)
            {
                PopupToolBase popup = tool.UnderlyingTool as PopupToolBase;
                if (popup != null && tool != exceptTool)
                    popup.ClosePopup();
            }
        }

        private void OnChanged()
        {
            if (this.ToolbarsManager != null)
                this.ToolbarsManager.OnToolPropsChanged();
        }

        bool IToolsCollectionOwner.AllowDuplicateKeysInCollection(ToolsCollectionBase toolsCollection) { return true; }
        bool IToolsCollectionOwner.AllowEmptyKeysInCollection(ToolsCollectionBase toolsCollection) { return false; }
        bool IToolsCollectionOwner.CloneToolsWhenAddedToCollection(ToolsCollectionBase toolsCollection) { return true; }
        bool IToolsCollectionOwner.CollectionIsReadOnly(ToolsCollectionBase toolsCollection) { return false; }
        UltraToolbarsManager IToolsCollectionOwner.ToolbarsManager { get { return this.ToolbarsManager; } }
        object IToolsCollectionOwner.Object { get { return this; } }
        void IToolsCollectionOwner.OnToolAddedToCollection(ToolBase tool, ToolsCollectionBase toolsCollection) { }
        void IToolsCollectionOwner.OnBeforeToolRemovedFromCollection(ToolBase tool, ToolsCollectionBase toolsCollection) { }
        void IToolsCollectionOwner.OnToolRemovedFromCollection(ToolBase tool, ToolsCollectionBase toolsCollection) { }
        bool IToolsCollectionOwner.CanAddType(Type type, ToolsCollectionBase toolsCollection) { return type.IsSubclassOf(typeof(ToolBase)); }
    }

    /// <summary>A toolbar that shows one of several panes, with a header toolbar above it.</summary>
    public class UltraTaskPaneToolbar : UltraToolbar
    {
        private AppearanceHolder activeCaptionAppearance;

        public UltraTaskPaneToolbar(string key) : base(key)
        {
        }

        public UltraTaskPaneToolbar UnderlyingTaskPaneToolbar
        {
            get { return this; }
        }

        public AppearanceBase ActiveCaptionAppearance
        {
            get { return PopupMenuSettings.Holder(ref this.activeCaptionAppearance).Appearance; }
        }

        public bool HasActiveCaptionAppearance
        {
            get { return this.activeCaptionAppearance != null && this.activeCaptionAppearance.HasAppearance; }
        }
    }

    /// <summary>The toolbars of a manager, in order.</summary>
    public class ToolbarsCollection : KeyedSubObjectsCollectionBase
    {
        private readonly UltraToolbarsManager manager;

        internal ToolbarsCollection(UltraToolbarsManager manager)
        {
            this.manager = manager;
        }

        protected override int InitialCapacity { get { return 4; } }
        public override bool IsReadOnly { get { return false; } }

        public UltraToolbar this[int index]
        {
            get { return (UltraToolbar)this.List[index]; }
        }

        public UltraToolbar this[string key]
        {
            get { return (UltraToolbar)this.GetItem(key); }
        }

        public void AddRange(UltraToolbar[] toolbars)
        {
            foreach (UltraToolbar toolbar in toolbars)
            {
                this.InternalAdd(toolbar);
                toolbar.ToolbarsManager = this.manager;
            }
            this.manager.OnToolsChanged();
        }

        internal void Initialize(UltraToolbarsManager manager)
        {
            foreach (UltraToolbar toolbar in this)
                toolbar.Initialize(manager);
        }

        // Shows the toolbars in the dock areas of their positions.
        internal void AddToolbarsToDockAreas()
        {
            this.manager.OnToolsChanged();
        }
    }

    /// <summary>Settings of the toolbars: of one toolbar, or of all the toolbars of a manager.</summary>
    public class ToolbarSettings : SubObjectBase
    {
        private AppearanceHolder appearance;
        private AppearanceHolder dockedAppearance;
        private AppearanceHolder floatingAppearance;

        public ToolbarSettings()
        {
            this.PaddingBottom = this.PaddingTop = this.PaddingLeft = this.PaddingRight = -1;
            this.ToolSpacing = -1;
        }

        /// <summary>Whether the user may customize the toolbars.</summary>
        public DefaultableBoolean AllowCustomize { get; set; }
        public DefaultableBoolean AllowDockTop { get; set; }
        public DefaultableBoolean AllowDockBottom { get; set; }
        public DefaultableBoolean AllowDockLeft { get; set; }
        public DefaultableBoolean AllowDockRight { get; set; }
        public DefaultableBoolean AllowFloating { get; set; }
        public DefaultableBoolean AllowHiding { get; set; }
        public UIElementBorderStyle BorderStyleDocked { get; set; }

        /// <summary>Whether a docked toolbar spans its whole row.</summary>
        public DefaultableBoolean FillEntireRow { get; set; }
        public GrabHandleStyle GrabHandleStyle { get; set; }
        public int PaddingBottom { get; set; }
        public int PaddingTop { get; set; }
        public int PaddingLeft { get; set; }
        public int PaddingRight { get; set; }
        public TextPlacement CaptionPlacement { get; set; }
        public DefaultableBoolean ShowToolTips { get; set; }
        public ToolDisplayStyle ToolDisplayStyle { get; set; }
        public int ToolSpacing { get; set; }
        public ToolOrientation ToolOrientation { get; set; }
        public DefaultableBoolean UseLargeImages { get; set; }

        public AppearanceBase Appearance { get { return PopupMenuSettings.Holder(ref this.appearance).Appearance; } }
        public bool HasAppearance { get { return this.appearance != null && this.appearance.HasAppearance; } }
        public AppearanceBase DockedAppearance { get { return PopupMenuSettings.Holder(ref this.dockedAppearance).Appearance; } }
        public bool HasDockedAppearance { get { return this.dockedAppearance != null && this.dockedAppearance.HasAppearance; } }
        public AppearanceBase FloatingAppearance { get { return PopupMenuSettings.Holder(ref this.floatingAppearance).Appearance; } }
        public bool HasFloatingAppearance { get { return this.floatingAppearance != null && this.floatingAppearance.HasAppearance; } }

        // Takes the manager's appearances for the holders that name one by key.
        internal void Initialize(UltraToolbarsManager manager)
        {
            foreach (AppearanceHolder holder in new[] { this.appearance, this.dockedAppearance, this.floatingAppearance })
            {
                if (holder != null)
                    holder.Collection = manager.Appearances;
            }
        }
    }

    /// <summary>Settings of the manager's menus.</summary>
    public class MenuSettings : SubObjectBase
    {
        private AppearanceHolder hotTrackAppearance;
        private AppearanceHolder toolAppearance;
        private AppearanceHolder sideStripAppearance;

        public AppearanceBase HotTrackAppearance { get { return PopupMenuSettings.Holder(ref this.hotTrackAppearance).Appearance; } }
        public bool HasHotTrackAppearance { get { return this.hotTrackAppearance != null && this.hotTrackAppearance.HasAppearance; } }
        public AppearanceBase ToolAppearance { get { return PopupMenuSettings.Holder(ref this.toolAppearance).Appearance; } }
        public bool HasToolAppearance { get { return this.toolAppearance != null && this.toolAppearance.HasAppearance; } }
        public AppearanceBase SideStripAppearance { get { return PopupMenuSettings.Holder(ref this.sideStripAppearance).Appearance; } }
        public bool HasSideStripAppearance { get { return this.sideStripAppearance != null && this.sideStripAppearance.HasAppearance; } }

        internal void Initialize(UltraToolbarsManager manager)
        {
            foreach (AppearanceHolder holder in new[] { this.hotTrackAppearance, this.toolAppearance, this.sideStripAppearance })
            {
                if (holder != null)
                    holder.Collection = manager.Appearances;
            }
        }
    }
}
