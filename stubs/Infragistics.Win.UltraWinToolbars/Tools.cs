// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the tools (ToolBase, ButtonTool), their shared and instance properties, the tools collection
// and the ToolClick event arguments.
using System;
using System.Collections.Generic;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>A tool, known by its key; a toolbar shows it as a button.</summary>
    public abstract class ToolBase
    {
        private SharedProps sharedProps = new SharedProps();
        private readonly InstanceProps instanceProps = new InstanceProps();

        protected ToolBase(string key)
        {
            this.Key = key;
        }

        public string Key { get; private set; }

        /// <summary>The properties shared by all tools of this key (those of the root tool once linked).</summary>
        public SharedProps SharedProps
        {
            get { return this.sharedProps; }
            internal set { this.sharedProps = value; }
        }

        /// <summary>The properties of this one instance of the tool.</summary>
        public InstanceProps InstanceProps
        {
            get { return this.instanceProps; }
        }

        /// <summary>True when the tool is to be shown on its toolbar.</summary>
        internal bool IsShown
        {
            get { return this.sharedProps.Visible && this.instanceProps.Visible != DefaultableBoolean.False; }
        }
    }

    /// <summary>A tool that is clicked.</summary>
    public class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key)
        {
        }
    }

    /// <summary>Properties that all instances of a tool share.</summary>
    public class SharedProps
    {
        private string caption = "";
        private bool visible = true;

        internal UltraToolbarsManager Manager { get; set; }

        public string Caption
        {
            get { return this.caption; }
            set
            {
                this.caption = value;
                this.OnChanged();
            }
        }

        public bool Visible
        {
            get { return this.visible; }
            set
            {
                this.visible = value;
                this.OnChanged();
            }
        }

        private void OnChanged()
        {
            if (this.Manager != null)
                this.Manager.OnToolPropsChanged();
        }
    }

    /// <summary>Properties of one instance of a tool on a toolbar.</summary>
    public class InstanceProps
    {
        private DefaultableBoolean visible = DefaultableBoolean.Default;

        internal UltraToolbarsManager Manager { get; set; }

        /// <summary>False hides this instance; Default leaves it to SharedProps.Visible.</summary>
        public DefaultableBoolean Visible
        {
            get { return this.visible; }
            set
            {
                this.visible = value;
                if (this.Manager != null)
                    this.Manager.OnToolPropsChanged();
            }
        }
    }

    /// <summary>The tools of a toolbar, or the root tools of a manager, in order.</summary>
    public class ToolsCollection
    {
        private readonly List<ToolBase> list = new List<ToolBase>();
        private readonly Action changed;

        internal ToolsCollection(Action changed)
        {
            this.changed = changed;
        }

        public ToolBase this[int index]
        {
            get { return this.list[index]; }
        }

        internal IEnumerable<ToolBase> All
        {
            get { return this.list; }
        }

        public void AddRange(ToolBase[] tools)
        {
            this.list.AddRange(tools);
            this.changed();
        }

        internal ToolBase FindByKey(string key)
        {
            return this.list.Find(tool => tool.Key == key);
        }
    }

    public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);

    public class ToolClickEventArgs : EventArgs
    {
        public ToolClickEventArgs(ToolBase tool)
        {
            this.Tool = tool;
        }

        /// <summary>The tool that was clicked.</summary>
        public ToolBase Tool { get; private set; }
    }
}
