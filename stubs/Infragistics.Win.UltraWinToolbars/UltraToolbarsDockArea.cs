// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the dock area of an UltraToolbarsManager. It docks itself to the edge named by DockedPosition and
// shows the manager's toolbars docked at that edge as tool strips (text buttons when the toolbar shows
// text, vertical strips at the left and right), in the order of their rows and columns; clicking a
// button is a click of its tool (the manager's ToolClick).

using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    public class UltraToolbarsDockArea : Control
    {
        private DockedPosition dockedPosition;
        private UltraToolbarsManager toolbarsManager;
        private ControlUIElementBase controlElement;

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
            }
        }

        // The element of the area; the toolbars are shown by tool strips, so it has no children.
        public ControlUIElementBase ControlElement
        {
            get
            {
                if (this.controlElement == null)
                    this.controlElement = new ControlUIElementBase(this, null);
                return this.controlElement;
            }
        }

        // Puts the controls a floating task pane holds back into the area; the toolbars here hold none.
        internal void ReparentContainedControls(bool force)
        {
        }

        /// <summary>
        /// Puts one tool strip per toolbar of the manager docked at this area's edge into the area and
        /// sizes the area to them.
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

                bool vertical = this.dockedPosition == DockedPosition.Left || this.dockedPosition == DockedPosition.Right;
                foreach (UltraToolbar toolbar in this.toolbarsManager.Toolbars.Cast<UltraToolbar>()
                    .Where(t => t.DockedPosition == this.dockedPosition)
                    .OrderBy(t => t.DockedRow).ThenBy(t => t.DockedColumn))
                {
                    ToolStrip strip = new ToolStrip();
                    strip.Text = toolbar.Text;
                    strip.Tag = toolbar;
                    strip.GripStyle = ToolStripGripStyle.Hidden;
                    strip.LayoutStyle = vertical ? ToolStripLayoutStyle.VerticalStackWithOverflow : ToolStripLayoutStyle.HorizontalStackWithOverflow;
                    strip.Dock = vertical ? (this.dockedPosition == DockedPosition.Left ? DockStyle.Left : DockStyle.Right)
                        : (this.dockedPosition == DockedPosition.Top ? DockStyle.Top : DockStyle.Bottom);
                    foreach (ToolBase tool in toolbar.Tools)
                    {
                        ToolBase clickedTool = tool;
                        ToolStripButton button = new ToolStripButton();
                        button.DisplayStyle = tool.InstanceDisplaysText ? ToolStripItemDisplayStyle.Text : ToolStripItemDisplayStyle.Image;
                        button.Tag = tool;
                        button.Click += (sender, e) =>
                        {
                            if (clickedTool.EnabledResolved)
                                clickedTool.OnToolClick();
                        };
                        strip.Items.Add(button);
                    }
                    this.Controls.Add(strip);
                    // Docking places the control added last at the edge; this keeps the first row at it.
                    strip.BringToFront();
                    extent += vertical ? strip.Width : strip.Height;
                }
            }

            if (this.Dock == DockStyle.Top || this.Dock == DockStyle.Bottom)
                this.Height = extent;
            else
                this.Width = extent;
            this.UpdateTools();
        }

        /// <summary>Shows each toolbar and button with the visibility, caption and state of its toolbar and tool.</summary>
        internal void UpdateTools()
        {
            foreach (ToolStrip strip in this.Controls.OfType<ToolStrip>())
            {
                strip.Visible = ((UltraToolbar)strip.Tag).Visible;
                foreach (ToolStripItem button in strip.Items)
                {
                    ToolBase tool = (ToolBase)button.Tag;
                    button.Text = tool.CaptionResolved;
                    button.Enabled = tool.EnabledResolved;
                    button.Available = tool.IsShown;
                }
                // Lays the buttons out again, so that a button shown again takes its place in the row.
                strip.PerformLayout();
            }
        }

        // The tool whose button is under the screen point.
        internal ToolBase ToolFromScreenPoint(Point point)
        {
            foreach (ToolStrip strip in this.Controls.OfType<ToolStrip>())
            {
                ToolStripItem button = strip.GetItemAt(strip.PointToClient(point));
                if (button != null)
                    return (ToolBase)button.Tag;
            }
            return null;
        }
    }
}
