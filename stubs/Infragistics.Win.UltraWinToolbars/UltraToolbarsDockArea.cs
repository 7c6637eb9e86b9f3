// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the dock area of an UltraToolbarsManager. It docks itself to the edge named by DockedPosition and
// shows the manager's toolbars there as tool strips of text buttons; a click raises ToolClick.
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    public class UltraToolbarsDockArea : Control
    {
        private DockedPosition dockedPosition;
        private UltraToolbarsManager toolbarsManager;

        public UltraToolbarsDockArea()
        {
            this.DockedPosition = DockedPosition.Top;
        }

        public DockedPosition DockedPosition
        {
            get { return this.dockedPosition; }
            set
            {
                this.dockedPosition = value;
                switch (value)
                {
                    case DockedPosition.Left: this.Dock = DockStyle.Left; break;
                    case DockedPosition.Right: this.Dock = DockStyle.Right; break;
                    case DockedPosition.Top: this.Dock = DockStyle.Top; break;
                    case DockedPosition.Bottom: this.Dock = DockStyle.Bottom; break;
                }
                this.BuildToolbars();
            }
        }

        public UltraToolbarsManager ToolbarsManager
        {
            get { return this.toolbarsManager; }
            set
            {
                if (this.toolbarsManager != null)
                    this.toolbarsManager.RemoveDockArea(this);
                this.toolbarsManager = value;
                if (value != null)
                    value.AddDockArea(this);
                this.BuildToolbars();
            }
        }

        /// <summary>
        /// Puts one tool strip per toolbar of the manager into the area and sizes the area to them.
        /// The toolbars dock at the top, so the other areas stay empty.
        /// </summary>
        internal void BuildToolbars()
        {
            foreach (Control strip in this.Controls.Cast<Control>().ToList())
                strip.Dispose();

            int extent = 0;
            if (this.toolbarsManager != null)
            {
                if (this.Parent == null && this.toolbarsManager.DockWithinContainer != null)
                    this.toolbarsManager.DockWithinContainer.Controls.Add(this);

                if (this.dockedPosition == DockedPosition.Top)
                {
                    foreach (UltraToolbar toolbar in this.toolbarsManager.Toolbars.All.OrderBy(t => t.DockedRow).ThenBy(t => t.DockedColumn))
                    {
                        ToolStrip strip = new ToolStrip();
                        strip.Text = toolbar.Text;
                        strip.GripStyle = ToolStripGripStyle.Hidden;
                        strip.Dock = DockStyle.Top;
                        foreach (ToolBase tool in toolbar.Tools.All)
                        {
                            ToolBase clickedTool = tool;
                            ToolStripButton button = new ToolStripButton();
                            button.DisplayStyle = ToolStripItemDisplayStyle.Text;
                            button.Tag = tool;
                            button.Click += (sender, e) => this.toolbarsManager.OnToolClick(clickedTool);
                            strip.Items.Add(button);
                        }
                        this.Controls.Add(strip);
                        // Docking places the control added last at the edge; this keeps the first row on top.
                        strip.BringToFront();
                        extent += strip.Height;
                    }
                }
            }

            if (this.Dock == DockStyle.Top || this.Dock == DockStyle.Bottom)
                this.Height = extent;
            else
                this.Width = extent;
            this.UpdateTools();
        }

        /// <summary>Shows each button with the caption and visibility of its tool.</summary>
        internal void UpdateTools()
        {
            foreach (ToolStrip strip in this.Controls.OfType<ToolStrip>())
            {
                foreach (ToolStripItem button in strip.Items)
                {
                    ToolBase tool = (ToolBase)button.Tag;
                    button.Text = tool.SharedProps.Caption;
                    button.Available = tool.IsShown;
                }
            }
        }
    }
}
