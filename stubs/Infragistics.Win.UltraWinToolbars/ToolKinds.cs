// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the kinds of tool the part's own files name besides buttons: the popup tools (a popup menu with its
// tools and settings, the system menu, control containers), the combo box, the text box (an editor tool
// that edits a text), and the list tools (a list of items shown as menu entries, the MDI window list).
// Written from the callers' use.

using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>A tool that drops down something (a menu) when pressed.</summary>
    [Serializable]
    public abstract class PopupToolBase : ToolBase
    {
        private MenuAgentBase menuAgent;

        protected PopupToolBase(string key) : base(key)
        {
        }

        internal MenuAgentBase MenuAgent
        {
            get
            {
                if (this.menuAgent == null)
                    this.menuAgent = this.CreateMenuAgent();
                return this.menuAgent;
            }
        }

        internal virtual MenuAgentBase CreateMenuAgent()
        {
            return new MenuAgentBase(this);
        }

        public bool IsOpen
        {
            get { return this.menuAgent != null && this.menuAgent.IsOpen; }
        }

        public void ClosePopup()
        {
            if (this.IsOpen)
                this.menuAgent.CloseDropDown(false);
        }

        protected internal virtual ArrowUIElement.ArrowSize ArrowSize
        {
            get { return ArrowUIElement.ArrowSize.Small; }
        }

        protected virtual DropDownArrowStyle DefaultDropDownArrowStyle
        {
            get { return DropDownArrowStyle.Standard; }
        }

        // Makes the menu's items again from the tool's current contents.
        protected internal virtual void RefreshDropDownContents()
        {
            if (this.menuAgent != null)
                this.menuAgent.ReInitialize();
        }
    }

    /// <summary>A tool that drops down a menu of tools.</summary>
    [Serializable]
    public class PopupMenuTool : PopupToolBase, IToolsCollectionOwner, IPopupItem
    {
        private readonly ToolsCollection tools;
        private readonly PopupMenuSettings settings = new PopupMenuSettings();

        public PopupMenuTool(string key) : base(key)
        {
            this.tools = new ToolsCollection(this);
        }

        public ToolsCollection Tools
        {
            get { return this.tools; }
        }

        public PopupMenuSettings Settings
        {
            get { return this.settings; }
        }

        // Gives each tool of the menu the shared properties of the manager's tool of the same key.
        internal void HookupToolsSharedProps()
        {
            UltraToolbarsManager manager = this.ToolbarsManager;
            if (manager == null)
                return;
            foreach (ToolBase tool in this.tools)
            {
                if (manager.Tools.Exists(tool.Key))
                    tool.LinkToRootTool(manager.Tools[tool.Key]);
            }
        }

        // What the menu's own settings give; the rest is left to the owner.
        internal void ResolveAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool drawAsActive, bool drawAsPressed)
        {
            if (drawAsActive && this.settings.HasHotTrackAppearance)
                this.settings.HotTrackAppearance.MergeData(ref appearance, ref requestedProps);
            if (this.settings.HasToolAppearance)
                this.settings.ToolAppearance.MergeData(ref appearance, ref requestedProps);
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

    /// <summary>The appearances of a popup menu's parts.</summary>
    public class PopupMenuSettings
    {
        private AppearanceHolder hotTrackAppearance;
        private AppearanceHolder toolAppearance;
        private AppearanceHolder sideStripAppearance;

        public AppearanceBase HotTrackAppearance { get { return Holder(ref this.hotTrackAppearance).Appearance; } }
        public bool HasHotTrackAppearance { get { return this.hotTrackAppearance != null && this.hotTrackAppearance.HasAppearance; } }
        public AppearanceBase ToolAppearance { get { return Holder(ref this.toolAppearance).Appearance; } }
        public bool HasToolAppearance { get { return this.toolAppearance != null && this.toolAppearance.HasAppearance; } }
        public AppearanceBase SideStripAppearance { get { return Holder(ref this.sideStripAppearance).Appearance; } }
        public bool HasSideStripAppearance { get { return this.sideStripAppearance != null && this.sideStripAppearance.HasAppearance; } }

        internal static AppearanceHolder Holder(ref AppearanceHolder holder)
        {
            if (holder == null)
                holder = new AppearanceHolder();
            return holder;
        }
    }

    /// <summary>The menu of a form's window commands.</summary>
    [Serializable]
    public class SystemMenuTool : PopupMenuTool
    {
        public SystemMenuTool(string key) : base(key)
        {
        }
    }

    /// <summary>A tool that drops down a control.</summary>
    [Serializable]
    public abstract class PopupControlContainerToolBase : PopupToolBase
    {
        protected PopupControlContainerToolBase(string key) : base(key)
        {
        }
    }

    /// <summary>A tool that picks a value from a list, or takes one typed.</summary>
    [Serializable]
    public class ComboBoxTool : ToolBase
    {
        public ComboBoxTool(string key) : base(key)
        {
            this.Text = string.Empty;
        }

        public bool AutoComplete { get; set; }

        public string Text { get; set; }

        public IValueList ValueList { get; set; }

        public DropDownStyle DropDownStyle { get; set; }
    }

    /// <summary>A tool that edits a text. Its instances show and edit the root tool's text and settings.</summary>
    [Serializable]
    public class TextBoxTool : TextEditorToolBase
    {
        private TextEditor editor;
        private string text = string.Empty;
        private CharacterCasing characterCasing = CharacterCasing.Normal;
        private int maxLength;
        private string passwordChar;

        public TextBoxTool(string key) : base(key)
        {
        }

        private TextBoxTool Root
        {
            get { return this.UnderlyingTool as TextBoxTool ?? this; }
        }

        public CharacterCasing CharacterCasing
        {
            get { return this.Root.characterCasing; }
            set { this.Root.characterCasing = value; }
        }

        public int MaxLength
        {
            get { return this.Root.maxLength; }
            set { this.Root.maxLength = value; }
        }

        public string PasswordChar
        {
            get { return this.Root.passwordChar; }
            set { this.Root.passwordChar = value; }
        }

        // The tool's text, cased as CharacterCasing says and cut at MaxLength.
        public string Text
        {
            get { return this.Root.text; }
            set
            {
                string newText = value ?? string.Empty;
                if (this.CharacterCasing == CharacterCasing.Upper)
                    newText = newText.ToUpperInvariant();
                else if (this.CharacterCasing == CharacterCasing.Lower)
                    newText = newText.ToLowerInvariant();
                if (this.MaxLength > 0 && newText.Length > this.MaxLength)
                    newText = newText.Substring(0, this.MaxLength);
                if (newText == this.Root.text)
                    return;
                this.Root.text = newText;
                if (this.ToolbarsManager != null)
                    this.ToolbarsManager.FireEvent(ToolbarEventIds.ToolValueChanged, new ToolEventArgs(this));
            }
        }

        protected internal override EmbeddableEditorBase Editor
        {
            get
            {
                if (this.Root.editor == null)
                    this.Root.editor = new TextEditor();
                return this.Root.editor;
            }
        }

        protected internal override object EditValue
        {
            get { return this.Text; }
            set { this.Text = value as string; }
        }

        private class TextEditor : EmbeddableEditorBase
        {
            public override Type GetEmbeddableElementType()
            {
                return typeof(EmbeddableUIElementBase);
            }
        }
    }

    /// <summary>An item of a list tool.</summary>
    public class ListToolItem : KeyedSubObjectBase
    {
        private AppearanceHolder appearance;

        public ListToolItem(string key, string text) : base(key)
        {
            this.Text = text;
            this.Enabled = true;
        }

        public string Text { get; set; }

        public bool Enabled { get; set; }

        public AppearanceBase Appearance
        {
            get { return PopupMenuSettings.Holder(ref this.appearance).Appearance; }
        }
    }

    public class ListToolItemsCollection : KeyedSubObjectsCollectionBase
    {
        protected override int InitialCapacity { get { return 4; } }
        public override bool IsReadOnly { get { return false; } }

        public ListToolItem this[int index] { get { return (ListToolItem)this.List[index]; } }

        public ListToolItem Add(string key, string text)
        {
            ListToolItem item = new ListToolItem(key, text);
            this.InternalAdd(item);
            return item;
        }
    }

    /// <summary>A tool shown on a menu as a list of items, one menu entry each; clicking one selects it.</summary>
    [Serializable]
    public class ListTool : ToolBase
    {
        private readonly ListToolItemsCollection listToolItems = new ListToolItemsCollection();

        public ListTool(string key) : base(key)
        {
        }

        public ListToolItemsCollection ListToolItems
        {
            get { return this.listToolItems; }
        }

        public ListToolItem SelectedItem { get; set; }

        public bool DisplayCheckmark { get; set; }

        // Whether a separator comes before the list's first item.
        internal bool IsFirstInGroupResolved { get; set; }

        internal int MinWidthResolved
        {
            get { return 0; }
        }

        internal int MaxWidthResolved
        {
            get { return 0; }
        }

        internal string GetItemText(int index)
        {
            return index >= 0 && index < this.listToolItems.Count ? this.listToolItems[index].Text : string.Empty;
        }

        // Selects the item and raises the tool's click.
        internal void DoDefaultActionForItem(int index)
        {
            if (index < 0 || index >= this.listToolItems.Count || !this.listToolItems[index].Enabled)
                return;
            this.SelectedItem = this.listToolItems[index];
            this.OnToolClick();
        }

        // The item's own appearance, then the tool's.
        internal void ResolveAppearance(int index, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool drawAsActive, bool drawAsPressed)
        {
            if (index >= 0 && index < this.listToolItems.Count)
                this.listToolItems[index].Appearance.MergeData(ref appearance, ref requestedProps);
            this.ResolveAppearance(false, ref appearance, ref requestedProps, drawAsActive, drawAsPressed);
        }
    }

    /// <summary>A list tool of the open MDI child windows, with the window commands before them.</summary>
    [Serializable]
    public class MdiWindowListTool : ListTool
    {
        public MdiWindowListTool(string key) : base(key)
        {
        }

        public bool HasVisibleMenuCommands { get; set; }
    }
}
