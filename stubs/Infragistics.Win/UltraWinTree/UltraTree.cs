// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraTree, a tree of keyed nodes built on the Windows Forms TreeView, with an active node,
// multi-selection (Ctrl and Shift click), label editing, check boxes and dragging of the selection.
// Written from the callers' use.

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Builds a multi-selecting, keyed tree on the Windows Forms TreeView. The TreeView's single
    /// SelectedNode serves as the active node, while a separate selection list holds the selected
    /// nodes: OnMouseDown sets that list from the click and the Ctrl and Shift keys. OnAfterSelect
    /// resets the list to the active node alone when the keys or code move it. A plain press on a
    /// node of a larger selection waits for the release, so that the drag in OnItemDrag can carry
    /// the whole selection. Changed events from the tree's and the nodes' Override and Appearance
    /// objects reset the TreeView's settings, fonts and images, and OnDrawNode paints the
    /// selection.
    /// </summary>
    public delegate void NodeEventHandler(object sender, NodeEventArgs e);

    public delegate void SelectEventHandler(object sender, SelectEventArgs e);

    public class NodeEventArgs : EventArgs
    {
        private readonly UltraTreeNode treeNode;

        public NodeEventArgs(UltraTreeNode treeNode)
        {
            this.treeNode = treeNode;
        }

        public UltraTreeNode TreeNode
        {
            get { return treeNode; }
        }
    }

    public class SelectEventArgs : EventArgs
    {
    }

    public enum NodeStyle
    {
        Default,
        Standard,
        CheckBox
    }

    /// <summary>
    /// This stub derives from the Windows Forms TreeView, unlike the real UltraTree, which does
    /// not. TreeView members such as SelectedNode, CheckBoxes, LabelEdit and ImageList can
    /// therefore also be reached on it, and Nodes hides the TreeView's own collection.
    /// </summary>
    public class UltraTree : TreeView, ISupportInitialize
    {
        private const int ImageSize = 16;

        private readonly TreeNodesCollection nodes;
        private readonly List<UltraTreeNode> selection = new List<UltraTreeNode>();
        private Appearance appearance;
        private Override treeOverride;
        private ImageList nodeImages;
        private readonly Dictionary<Image, int> imageIndexes = new Dictionary<Image, int>();
        private NodeEventHandler afterCheck;
        private UltraTreeNode pendingSingleSelection;
        private UltraTreeNode pressedNode;        // the node last pressed on: the one a drag starts from

        // Raised after a node's check box changed, by the user or by setting CheckedState.
        // While a handler is attached the nodes show check boxes.
        public new event NodeEventHandler AfterCheck
        {
            // In this stub, attaching an AfterCheck handler is enough to make check boxes appear.
            // In the real UltraTree, check boxes come from Override.NodeStyle, and handling the
            // event does not change how nodes are drawn.
            add { afterCheck += value; UpdateCheckBoxes(); }
            remove { afterCheck -= value; UpdateCheckBoxes(); }
        }

        // Raised after the user edited a node's text; the node already holds the new text.
        public new event NodeEventHandler AfterLabelEdit;

        // Raised when the selected nodes change.
        public new event SelectEventHandler AfterSelect;

        // Raised when the user starts to drag the selected nodes.
        public event EventHandler SelectionDragStart;

        public UltraTree()
        {
            nodes = new TreeNodesCollection(base.Nodes);
            DrawMode = TreeViewDrawMode.OwnerDrawText;
            HideSelection = false;
            Appearance = new Appearance();
            Override = new Override();
        }

        public new TreeNodesCollection Nodes
        {
            get { return nodes; }
        }

        // The node with the keyboard focus; the arrow keys move it.
        public UltraTreeNode ActiveNode
        {
            get { return SelectedNode as UltraTreeNode; }
            set { SelectedNode = value; }
        }

        public SelectedNodesCollection SelectedNodes
        {
            get { return new SelectedNodesCollection(selection.FindAll(IsInTree)); }
        }

        // The look of the tree's background.
        public Appearance Appearance
        {
            get { return appearance; }
            set
            {
                if (appearance != null)
                    appearance.Changed -= OnAppearanceChanged;
                appearance = value ?? new Appearance();
                appearance.Changed += OnAppearanceChanged;
                OnAppearanceChanged(appearance, EventArgs.Empty);
            }
        }

        // The settings of all nodes; a node's own Override takes precedence.
        public Override Override
        {
            get { return treeOverride; }
            set
            {
                if (treeOverride != null)
                    treeOverride.Changed -= OnOverrideChanged;
                treeOverride = value ?? new Override();
                treeOverride.Changed += OnOverrideChanged;
                OnOverrideChanged(treeOverride, EventArgs.Empty);
            }
        }

        public Color NodeConnectorColor
        {
            get { return LineColor; }
            set { LineColor = value; }
        }

        // Searches the whole tree; Nothing when no node has the key.
        public UltraTreeNode GetNodeByKey(string key)
        {
            // Searches depth-first and returns the first node found with the key, because this
            // stub lets several nodes share a key. The real UltraTree keeps keys unique across the
            // whole tree and throws when a node with a key already in use is added.
            return FindByKey(base.Nodes, key);
        }

        // The node at a point in client coordinates, or Nothing over empty space.
        public UltraTreeNode GetNodeFromPoint(Point point)
        {
            return GetNodeAt(point) as UltraTreeNode;
        }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }

        private static UltraTreeNode FindByKey(TreeNodeCollection collection, string key)
        {
            foreach (TreeNode node in collection)
            {
                UltraTreeNode treeNode = node as UltraTreeNode;
                if (treeNode != null && treeNode.Key == key)
                    return treeNode;
                UltraTreeNode found = FindByKey(node.Nodes, key);
                if (found != null)
                    return found;
            }
            return null;
        }

        // True while the node (or its top-level ancestor) still belongs to this tree.
        private bool IsInTree(UltraTreeNode node)
        {
            TreeNode top = node;
            while (top.Parent != null)
                top = top.Parent;
            return base.Nodes.Contains(top);
        }

        internal bool IsNodeSelected(UltraTreeNode node)
        {
            return selection.Contains(node) && IsInTree(node);
        }

        internal void SetNodeSelected(UltraTreeNode node, bool value)
        {
            if (value)
                SelectOnly(node);
            else if (selection.Remove(node))
                OnSelectionChanged();
        }

        private void SelectOnly(UltraTreeNode node)
        {
            if (selection.Count == 1 && selection[0] == node)
                return;
            selection.Clear();
            selection.Add(node);
            OnSelectionChanged();
        }

        private void OnSelectionChanged()
        {
            Invalidate();
            SelectEventHandler handler = AfterSelect;
            if (handler != null)
                handler(this, new SelectEventArgs());
        }

        // The visible nodes from one node to another, in display order.
        private List<UltraTreeNode> VisibleRange(TreeNode from, TreeNode to)
        {
            List<UltraTreeNode> range = new List<UltraTreeNode>();
            bool inRange = false;
            TreeNode node = base.Nodes.Count > 0 ? base.Nodes[0] : null;
            while (node != null)
            {
                bool isEnd = node == from || node == to;
                if (isEnd || inRange)
                {
                    UltraTreeNode treeNode = node as UltraTreeNode;
                    if (treeNode != null)
                        range.Add(treeNode);
                }
                if (isEnd)
                {
                    if (inRange || from == to)
                        break;
                    inRange = true;
                }
                node = node.NextVisibleNode;
            }
            return range;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            pendingSingleSelection = null;
            pressedNode = GetNodeFromPoint(e.Location);
            if (e.Button == MouseButtons.Left)
            {
                UltraTreeNode node = pressedNode;
                if (node != null)
                {
                    if ((ModifierKeys & Keys.Control) != 0)
                    {
                        if (!selection.Remove(node))
                            selection.Add(node);
                        OnSelectionChanged();
                    }
                    else if ((ModifierKeys & Keys.Shift) != 0 && ActiveNode != null)
                    {
                        selection.Clear();
                        selection.AddRange(VisibleRange(ActiveNode, node));
                        OnSelectionChanged();
                    }
                    else if (IsNodeSelected(node) && SelectedNodes.Count > 1)
                    {
                        // Keep the selection, which the user may be about to drag; a plain release selects the node alone.
                        pendingSingleSelection = node;
                    }
                    else
                    {
                        SelectOnly(node);
                    }
                }
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (pendingSingleSelection != null)
            {
                SelectOnly(pendingSingleSelection);
                pendingSingleSelection = null;
            }
            base.OnMouseUp(e);
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            UltraTreeNode node = e.Node as UltraTreeNode;
            // A click selects in OnMouseDown (with Ctrl or Shift, more than one node); any other move of the
            // active node, by the keys or by code, selects that node alone.
            if (node != null && e.Action != TreeViewAction.ByMouse)
                SelectOnly(node);
            Invalidate();
            base.OnAfterSelect(e);
        }

        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            pendingSingleSelection = null;
            // Under Mono e.Item is the node under the pointer by now, not the one pressed.
            UltraTreeNode node = pressedNode ?? e.Item as UltraTreeNode;
            if (node != null && !IsNodeSelected(node))
                SelectOnly(node);
            base.OnItemDrag(e);
            EventHandler handler = SelectionDragStart;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.F2 && LabelEdit && SelectedNode != null && !SelectedNode.IsEditing)
                SelectedNode.BeginEdit();
        }

        protected override void OnBeforeLabelEdit(NodeLabelEditEventArgs e)
        {
            UltraTreeNode node = e.Node as UltraTreeNode;
            if (node != null && !node.Enabled)
                e.CancelEdit = true;
            base.OnBeforeLabelEdit(e);
        }

        protected override void OnAfterLabelEdit(NodeLabelEditEventArgs e)
        {
            base.OnAfterLabelEdit(e);
            UltraTreeNode node = e.Node as UltraTreeNode;
            if (node == null || e.CancelEdit || e.Label == null)
                return;
            node.Text = e.Label;
            SelectOnly(node);
            NodeEventHandler handler = AfterLabelEdit;
            if (handler != null)
                handler(this, new NodeEventArgs(node));
            // The label is applied above, so a text the handler sets stays.
            e.CancelEdit = true;
        }

        protected override void OnBeforeCheck(TreeViewCancelEventArgs e)
        {
            UltraTreeNode node = e.Node as UltraTreeNode;
            if (node != null && !node.Enabled && e.Action != TreeViewAction.Unknown)
                e.Cancel = true;
            base.OnBeforeCheck(e);
        }

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            base.OnAfterCheck(e);
            UltraTreeNode node = e.Node as UltraTreeNode;
            NodeEventHandler handler = afterCheck;
            if (node != null && handler != null)
                handler(this, new NodeEventArgs(node));
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            if (treeOverride != null)
                OnOverrideChanged(treeOverride, EventArgs.Empty);
        }

        private void UpdateCheckBoxes()
        {
            bool show = afterCheck != null || (treeOverride != null && treeOverride.NodeStyle == NodeStyle.CheckBox);
            if (CheckBoxes != show)
                CheckBoxes = show;
        }

        private void OnAppearanceChanged(object sender, EventArgs e)
        {
            BackColor = appearance.BackColor.IsEmpty ? SystemColors.Window : appearance.BackColor;
            Invalidate();
        }

        private void OnOverrideChanged(object sender, EventArgs e)
        {
            LabelEdit = treeOverride.LabelEdit == DefaultableBoolean.True;
            HotTracking = treeOverride.HotTracking == DefaultableBoolean.True;
            UpdateCheckBoxes();
            ItemHeight = Math.Max(treeOverride.NodeAppearance.FontData.GetFont(Font).Height, ImageSize) + 4;
            ApplyNodeLooks(base.Nodes);
            Invalidate();
        }

        private void ApplyNodeLooks(TreeNodeCollection collection)
        {
            foreach (TreeNode node in collection)
            {
                UltraTreeNode treeNode = node as UltraTreeNode;
                if (treeNode != null)
                    ApplyNodeLook(treeNode);
                ApplyNodeLooks(node.Nodes);
            }
        }

        // Gives the node its font and image from its own Override or the tree's.
        internal void ApplyNodeLook(UltraTreeNode node)
        {
            Font font = NodeFont(node);
            node.NodeFont = font == Font ? null : font;
            Image image = NodeImage(node);
            if (image == null && nodeImages == null)
                return;
            int index = image == null ? 0 : ImageIndexOf(image);
            if (node.ImageIndex != index)
            {
                node.ImageIndex = index;
                node.SelectedImageIndex = index;
            }
            Invalidate();
        }

        // Images shown beside nodes; entry 0 is blank, for nodes without an image.
        private int ImageIndexOf(Image image)
        {
            if (nodeImages == null)
            {
                nodeImages = new ImageList();
                nodeImages.ColorDepth = ColorDepth.Depth32Bit;
                nodeImages.ImageSize = new Size(ImageSize, ImageSize);
                nodeImages.Images.Add(new Bitmap(ImageSize, ImageSize));
                ImageList = nodeImages;
            }
            int index;
            if (!imageIndexes.TryGetValue(image, out index))
            {
                nodeImages.Images.Add(image);
                index = nodeImages.Images.Count - 1;
                imageIndexes.Add(image, index);
            }
            return index;
        }

        private Font NodeFont(UltraTreeNode node)
        {
            Font font = Font;
            if (node.HasOverride)
                font = node.Override.NodeAppearance.FontData.GetFont(Font);
            if (font == Font)
                font = treeOverride.NodeAppearance.FontData.GetFont(Font);
            return font;
        }

        private Image NodeImage(UltraTreeNode node)
        {
            Image image = null;
            if (node.HasOverride)
                image = node.Override.NodeAppearance.GetImage(null);
            return image ?? treeOverride.NodeAppearance.GetImage(null);
        }

        private Color NodeForeColor(UltraTreeNode node)
        {
            if (node.HasOverride && !node.Override.NodeAppearance.ForeColor.IsEmpty)
                return node.Override.NodeAppearance.ForeColor;
            if (!treeOverride.NodeAppearance.ForeColor.IsEmpty)
                return treeOverride.NodeAppearance.ForeColor;
            return ForeColor;
        }

        private Appearance ActiveAppearance(UltraTreeNode node)
        {
            if (node.HasOverride && !node.Override.ActiveNodeAppearance.BackColor.IsEmpty)
                return node.Override.ActiveNodeAppearance;
            return treeOverride.ActiveNodeAppearance;
        }

        // Draws a node's text: the active node with ActiveNodeAppearance, other selected nodes highlighted.
        protected override void OnDrawNode(DrawTreeNodeEventArgs e)
        {
            UltraTreeNode node = e.Node as UltraTreeNode;
            if (node == null || e.Bounds.Width <= 0 || e.Bounds.Height <= 0)
            {
                e.DrawDefault = node == null;
                base.OnDrawNode(e);
                return;
            }
            Font font = NodeFont(node);
            Size textSize = TextRenderer.MeasureText(e.Graphics, node.Text, font);
            Rectangle bounds = new Rectangle(e.Bounds.X, e.Bounds.Y, Math.Max(e.Bounds.Width, textSize.Width + 2), e.Bounds.Height);
            Color foreColor = NodeForeColor(node);
            // Clear a little more than the bounds, over whatever the TreeView drew there.
            using (SolidBrush brush = new SolidBrush(BackColor))
                e.Graphics.FillRectangle(brush, new Rectangle(bounds.X - 4, bounds.Y - 1, bounds.Width + 6, bounds.Height + 2));
            if (node == SelectedNode)
            {
                Appearance active = ActiveAppearance(node);
                active.DrawBackground(e.Graphics, bounds, SystemColors.Highlight);
                if (!active.ForeColor.IsEmpty)
                    foreColor = active.ForeColor;
                else if (active.BackColor.IsEmpty)
                    foreColor = SystemColors.HighlightText;
            }
            else if (IsNodeSelected(node))
            {
                e.Graphics.FillRectangle(SystemBrushes.Highlight, bounds);
                foreColor = SystemColors.HighlightText;
            }
            if (!node.Enabled)
                foreColor = SystemColors.GrayText;
            TextRenderer.DrawText(e.Graphics, node.Text, font, bounds, foreColor,
                TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.NoPrefix);
            base.OnDrawNode(e);
        }
    }
}
