// Plain stand-in for part of the Infragistics.Win.UltraWinListView library, which can't be had: the
// items of a list view and their collection. Each item is one row of the Windows Forms list that shows
// the control; a change of its value, appearance or enabled state shows the row anew. Items are not put
// in groups, have no sub-items and are not drawn by UI elements here.
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
    /// <summary>What an item and its sub-items have in common.</summary>
    public abstract class UltraListViewItemBase
    {
    }

    /// <summary>An entry of an UltraListView.</summary>
    public class UltraListViewItem : UltraListViewItemBase
    {
        private readonly Appearance appearance = new Appearance();
        private object value;
        private bool enabled = true;

        public UltraListViewItem()
        {
            this.ListViewItem = new ListViewItem();
            this.ListViewItem.Tag = this;
            this.appearance.Changed += delegate { this.Show(); };
        }

        /// <summary>The value the row shows.</summary>
        public object Value
        {
            get { return this.value; }
            set
            {
                this.value = value;
                this.Show();
            }
        }

        /// <summary>The colours and image of the row.</summary>
        public Appearance Appearance
        {
            get { return this.appearance; }
        }

        /// <summary>Data of the caller's own.</summary>
        public object Tag { get; set; }

        /// <summary>The list the item is in; null until it is added.</summary>
        public UltraListView Control { get; internal set; }

        public bool Enabled
        {
            get { return this.enabled; }
            set
            {
                this.enabled = value;
                this.Show();
            }
        }

        /// <summary>Whether the item follows the pointer; Default leaves it to the item settings.</summary>
        public DefaultableBoolean HotTracking { get; set; }

        /// <summary>Items are not put in groups here.</summary>
        public UltraListViewGroup Group
        {
            get { return null; }
        }

        /// <summary>Every item of the list shows: the Windows Forms list has no hidden rows.</summary>
        public bool Visible
        {
            get { return true; }
        }

        /// <summary>The rows are drawn by the Windows Forms list, not by elements, so there is none.</summary>
        public UIElement UIElement
        {
            get { return null; }
        }

        /// <summary>True when the item is the list's focused row.</summary>
        public bool IsActive
        {
            get { return this.Control != null && this.ListViewItem.Focused; }
        }

        /// <summary>Makes the item the focused, selected row; false when it is in no list.</summary>
        public bool Activate()
        {
            if (this.Control == null)
                return false;
            this.ListViewItem.Focused = true;
            this.ListViewItem.Selected = true;
            return true;
        }

        /// <summary>The item's state: disabled, and selected (when asked) while the selection shows.</summary>
        internal ItemStates GetItemState(bool includeSelection)
        {
            ItemStates state = ItemStates.Normal;
            if (this.Control == null)
                return state;
            ItemSettingsResolved resolved = this.Control.ItemSettingsResolved;
            if (!resolved.IsEnabled(this))
                state |= ItemStates.Disabled;
            if (includeSelection && this.ListViewItem.Selected && !resolved.HideSelection)
                state |= ItemStates.Selected;
            return state;
        }

        /// <summary>The row of the Windows Forms list that shows this item.</summary>
        internal ListViewItem ListViewItem { get; private set; }

        private void Show()
        {
            if (this.Control != null)
                this.Control.ShowItem(this);
        }
    }

    /// <summary>A value of an item in a further column; none are made here.</summary>
    public class UltraListViewSubItem : UltraListViewItemBase
    {
        internal UltraListViewSubItem(UltraListViewItem item)
        {
            this.Item = item;
        }

        public UltraListViewItem Item { get; private set; }
    }

    /// <summary>A group of items; none are made here.</summary>
    public class UltraListViewGroup
    {
        public UltraListViewGroup()
        {
            this.Enabled = true;
            this.Visible = true;
        }

        public bool Enabled { get; set; }

        public bool Visible { get; set; }
    }

    /// <summary>The items of an UltraListView, in order.</summary>
    public class UltraListViewItemsCollection
    {
        private readonly UltraListView control;

        internal UltraListViewItemsCollection(UltraListView control)
        {
            this.control = control;
        }

        public int Count
        {
            get { return this.control.ListView.Items.Count; }
        }

        public UltraListViewItem this[int index]
        {
            get { return (UltraListViewItem)this.control.ListView.Items[index].Tag; }
        }

        public UltraListViewItem Add(UltraListViewItem item)
        {
            item.Control = this.control;
            this.control.ListView.Items.Add(item.ListViewItem);
            this.control.ShowItem(item);
            return item;
        }

        /// <summary>Adds an item showing the given text; texts need not be unique.</summary>
        public UltraListViewItem Add(string text)
        {
            UltraListViewItem item = new UltraListViewItem();
            item.Value = text;
            return this.Add(item);
        }

        public void Clear()
        {
            for (int i = 0; i < this.Count; i++)
                this[i].Control = null;
            this.control.ListView.Items.Clear();
        }
    }

    /// <summary>The element that draws an item; the rows are drawn by the Windows Forms list here, so none is made.</summary>
    public class UltraListViewItemUIElement : UIElement
    {
        private readonly UltraListViewItem item;

        public UltraListViewItemUIElement(UIElement parent, UltraListViewItem item) : base(parent)
        {
            this.item = item;
        }

        public UltraListViewItem Item
        {
            get { return this.item; }
        }

        /// <summary>The element in which the item's editor shows its value.</summary>
        public EmbeddableUIElementBase ItemEmbeddableElement
        {
            get { return (EmbeddableUIElementBase)this.GetDescendant(typeof(EmbeddableUIElementBase)); }
        }
    }
}
