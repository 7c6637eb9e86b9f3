// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the members of UltraToolbarsManager that the program uses and the part's own files lack.
// It keeps the toolbars and the shared (root) tools, gives each toolbar tool the shared properties
// of the root tool with the same key, and has its dock areas show the toolbars.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    public partial class UltraToolbarsManager : Component, ISupportInitialize
    {
        private readonly ToolbarsCollection toolbars;
        private readonly ToolsCollection tools;
        private readonly ToolbarSettings toolbarSettings = new ToolbarSettings();
        private readonly List<UltraToolbarsDockArea> dockAreas = new List<UltraToolbarsDockArea>();
        private Control dockWithinContainer;
        private bool initializing;

        public UltraToolbarsManager()
        {
            this.toolbars = new ToolbarsCollection(this);
            this.tools = new ToolsCollection(this.OnToolsChanged);
        }

        public UltraToolbarsManager(IContainer container) : this()
        {
            container.Add(this);
        }

        /// <summary>Raised when the user clicks a tool on a toolbar.</summary>
        public event ToolClickEventHandler ToolClick;

        public int DesignerFlags { get; set; }

        /// <summary>The control whose edges the dock areas of this manager dock to.</summary>
        public Control DockWithinContainer
        {
            get { return this.dockWithinContainer; }
            set
            {
                this.dockWithinContainer = value;
                this.OnToolsChanged();
            }
        }

        /// <summary>True when the user may not move the toolbars (the toolbars here are never moved).</summary>
        public bool LockToolbars { get; set; }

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

        /// <summary>The root tools: the shared properties of a toolbar tool come from the root tool of the same key.</summary>
        public ToolsCollection Tools
        {
            get { return this.tools; }
        }

        void ISupportInitialize.BeginInit()
        {
            this.initializing = true;
        }

        void ISupportInitialize.EndInit()
        {
            this.initializing = false;
            this.OnToolsChanged();
        }

        internal void AddDockArea(UltraToolbarsDockArea dockArea)
        {
            if (!this.dockAreas.Contains(dockArea))
                this.dockAreas.Add(dockArea);
        }

        internal void RemoveDockArea(UltraToolbarsDockArea dockArea)
        {
            this.dockAreas.Remove(dockArea);
        }

        /// <summary>
        /// Links each toolbar tool to the root tool of the same key and rebuilds the dock areas.
        /// While the designer code runs (between BeginInit and EndInit) this waits for EndInit.
        /// </summary>
        internal void OnToolsChanged()
        {
            if (this.initializing)
                return;

            foreach (ToolBase rootTool in this.tools.All)
                rootTool.SharedProps.Manager = this;

            foreach (UltraToolbar toolbar in this.toolbars.All)
            {
                foreach (ToolBase tool in toolbar.Tools.All)
                {
                    ToolBase rootTool = this.tools.FindByKey(tool.Key);
                    if (rootTool != null && rootTool != tool)
                        tool.SharedProps = rootTool.SharedProps;
                    tool.SharedProps.Manager = this;
                    tool.InstanceProps.Manager = this;
                }
            }

            foreach (UltraToolbarsDockArea dockArea in this.dockAreas)
                dockArea.BuildToolbars();
        }

        /// <summary>Shows the changed caption or visibility of a tool.</summary>
        internal void OnToolPropsChanged()
        {
            if (this.initializing)
                return;

            foreach (UltraToolbarsDockArea dockArea in this.dockAreas)
                dockArea.UpdateTools();
        }

        internal void OnToolClick(ToolBase tool)
        {
            ToolClickEventHandler handler = this.ToolClick;
            if (handler != null)
                handler(this, new ToolClickEventArgs(tool));
        }
    }
}
