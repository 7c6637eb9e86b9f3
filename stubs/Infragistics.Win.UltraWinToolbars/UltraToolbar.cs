// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// a toolbar with its tools, the manager's toolbars collection and the toolbar settings.
using System.Collections.Generic;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>A toolbar, known by its key, showing its tools in a row.</summary>
    public class UltraToolbar
    {
        private readonly ToolsCollection tools;

        public UltraToolbar(string key)
        {
            this.Key = key;
            this.tools = new ToolsCollection(this.OnToolsChanged);
        }

        public string Key { get; private set; }

        public string Text { get; set; }

        /// <summary>The row the toolbar is docked in; the toolbars are shown in order of rows.</summary>
        public int DockedRow { get; set; }

        public int DockedColumn { get; set; }

        public ToolsCollection Tools
        {
            get { return this.tools; }
        }

        internal UltraToolbarsManager Manager { get; set; }

        private void OnToolsChanged()
        {
            if (this.Manager != null)
                this.Manager.OnToolsChanged();
        }
    }

    /// <summary>The toolbars of a manager, in order.</summary>
    public class ToolbarsCollection
    {
        private readonly List<UltraToolbar> list = new List<UltraToolbar>();
        private readonly UltraToolbarsManager manager;

        internal ToolbarsCollection(UltraToolbarsManager manager)
        {
            this.manager = manager;
        }

        public UltraToolbar this[int index]
        {
            get { return this.list[index]; }
        }

        internal IEnumerable<UltraToolbar> All
        {
            get { return this.list; }
        }

        public void AddRange(UltraToolbar[] toolbars)
        {
            foreach (UltraToolbar toolbar in toolbars)
                toolbar.Manager = this.manager;
            this.list.AddRange(toolbars);
            this.manager.OnToolsChanged();
        }
    }

    /// <summary>Settings of all the toolbars of a manager.</summary>
    public class ToolbarSettings
    {
        /// <summary>Whether the user may customize the toolbars (the toolbars here offer no customizing).</summary>
        public DefaultableBoolean AllowCustomize { get; set; }

        public UIElementBorderStyle BorderStyleDocked { get; set; }

        /// <summary>Whether a docked toolbar spans its whole row (the toolbars here always do).</summary>
        public DefaultableBoolean FillEntireRow { get; set; }

        public ToolDisplayStyle ToolDisplayStyle { get; set; }
    }
}
