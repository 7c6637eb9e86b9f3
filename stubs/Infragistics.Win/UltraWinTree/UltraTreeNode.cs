// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// the keyed tree node, its collections and the per-node Override of UltraTree. Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    // A tree node with a key; it is a TreeNode of the underlying TreeView, whose Name holds the key.
    public class UltraTreeNode : TreeNode
    {
        private TreeNodesCollection nodes;
        private Override nodeOverride;
        private bool enabled = true;

        public UltraTreeNode(string key, string text) : base(text)
        {
            Name = key;
        }

        public string Key
        {
            get { return Name; }
            set { Name = value; }
        }

        public new TreeNodesCollection Nodes
        {
            get
            {
                if (nodes == null)
                    nodes = new TreeNodesCollection(base.Nodes);
                return nodes;
            }
        }

        public new UltraTreeNode Parent
        {
            get { return base.Parent as UltraTreeNode; }
        }

        // The collection that holds this node: its parent's nodes, or the tree's top-level nodes.
        public TreeNodesCollection ParentNodesCollection
        {
            get
            {
                if (Parent != null)
                    return Parent.Nodes;
                UltraTree tree = Tree;
                return tree == null ? null : tree.Nodes;
            }
        }

        public bool HasNodes
        {
            get { return base.Nodes.Count > 0; }
        }

        public bool Expanded
        {
            get { return IsExpanded; }
            set
            {
                if (value)
                    Expand();
                else
                    Collapse();
            }
        }

        // Setting it ticks or clears the check box, which raises the tree's AfterCheck.
        public CheckState CheckedState
        {
            get { return Checked ? CheckState.Checked : CheckState.Unchecked; }
            set { Checked = value != CheckState.Unchecked; }
        }

        // A disabled node is drawn greyed and the user cannot tick it.
        public bool Enabled
        {
            get { return enabled; }
            set
            {
                enabled = value;
                UltraTree tree = Tree;
                if (tree != null)
                    tree.Invalidate();
            }
        }

        // Selecting a node from code makes it the only selected node.
        public bool Selected
        {
            get
            {
                UltraTree tree = Tree;
                return tree != null && tree.IsNodeSelected(this);
            }
            set
            {
                UltraTree tree = Tree;
                if (tree != null)
                    tree.SetNodeSelected(this, value);
            }
        }

        // This node's own settings; what it leaves unset comes from the tree's Override.
        public Override Override
        {
            get
            {
                if (nodeOverride == null)
                {
                    nodeOverride = new Override();
                    nodeOverride.Changed += OnOverrideChanged;
                }
                return nodeOverride;
            }
        }

        internal bool HasOverride
        {
            get { return nodeOverride != null; }
        }

        internal UltraTree Tree
        {
            get { return TreeView as UltraTree; }
        }

        private void OnOverrideChanged(object sender, EventArgs e)
        {
            UltraTree tree = Tree;
            if (tree != null)
                tree.ApplyNodeLook(this);
        }
    }

    // The nodes under the tree or under a node, reached by index or enumerated.
    public class TreeNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly TreeNodeCollection inner;

        internal TreeNodesCollection(TreeNodeCollection inner)
        {
            this.inner = inner;
        }

        public int Count
        {
            get { return inner.Count; }
        }

        public UltraTreeNode this[int index]
        {
            get { return (UltraTreeNode)inner[index]; }
        }

        // Adds a node with the given key and text and returns it.
        public UltraTreeNode Add(string key, string text)
        {
            UltraTreeNode node = new UltraTreeNode(key, text);
            inner.Add(node);
            UltraTree tree = node.Tree;
            if (tree != null)
                tree.ApplyNodeLook(node);
            return node;
        }

        // Removes every node, and with them their keys.
        public void Clear()
        {
            inner.Clear();
        }

        // Enumerates a copy, so that the caller may add or remove nodes while looping.
        public IEnumerator<UltraTreeNode> GetEnumerator()
        {
            List<UltraTreeNode> copy = new List<UltraTreeNode>();
            foreach (TreeNode node in inner)
            {
                UltraTreeNode treeNode = node as UltraTreeNode;
                if (treeNode != null)
                    copy.Add(treeNode);
            }
            return copy.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    // The nodes selected at one moment, in the order they were selected.
    public class SelectedNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly List<UltraTreeNode> nodes;

        internal SelectedNodesCollection(List<UltraTreeNode> nodes)
        {
            this.nodes = nodes;
        }

        public int Count
        {
            get { return nodes.Count; }
        }

        public UltraTreeNode this[int index]
        {
            get { return nodes[index]; }
        }

        public IEnumerator<UltraTreeNode> GetEnumerator()
        {
            return nodes.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return nodes.GetEnumerator();
        }
    }

    // Settings for the nodes of a tree (tree.Override) or of one node (node.Override).
    public class Override
    {
        private Appearance nodeAppearance;
        private Appearance activeNodeAppearance;
        private DefaultableBoolean hotTracking = DefaultableBoolean.Default;
        private DefaultableBoolean labelEdit = DefaultableBoolean.Default;
        private NodeStyle nodeStyle = NodeStyle.Default;

        public event EventHandler Changed;

        public Appearance NodeAppearance
        {
            get
            {
                if (nodeAppearance == null)
                    nodeAppearance = Attach(null, new Appearance());
                return nodeAppearance;
            }
            set
            {
                nodeAppearance = Attach(nodeAppearance, value);
                OnChanged();
            }
        }

        // How the active node is drawn.
        public Appearance ActiveNodeAppearance
        {
            get
            {
                if (activeNodeAppearance == null)
                    activeNodeAppearance = Attach(null, new Appearance());
                return activeNodeAppearance;
            }
            set
            {
                activeNodeAppearance = Attach(activeNodeAppearance, value);
                OnChanged();
            }
        }

        public DefaultableBoolean HotTracking
        {
            get { return hotTracking; }
            set { hotTracking = value; OnChanged(); }
        }

        // True lets the user edit node text in place.
        public DefaultableBoolean LabelEdit
        {
            get { return labelEdit; }
            set { labelEdit = value; OnChanged(); }
        }

        public NodeStyle NodeStyle
        {
            get { return nodeStyle; }
            set { nodeStyle = value; OnChanged(); }
        }

        private Appearance Attach(Appearance old, Appearance value)
        {
            if (old != null)
                old.Changed -= OnAppearanceChanged;
            if (value != null)
                value.Changed += OnAppearanceChanged;
            return value;
        }

        private void OnAppearanceChanged(object sender, EventArgs e)
        {
            OnChanged();
        }

        private void OnChanged()
        {
            EventHandler handler = Changed;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
