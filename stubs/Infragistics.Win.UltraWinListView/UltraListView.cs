// Plain stand-in for part of the Infragistics.Win.UltraWinListView library, which can't be had:
// a list of items shown through a Windows Forms ListView. Each row shows the item's Value in the
// colour and with the image (an index into ViewSettingsList.ImageList) of its Appearance.
// Selecting a row raises ItemActivated; double-clicking it raises ItemDoubleClick.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
    public class UltraListView : Control, ISupportInitialize
    {
        private readonly ListView listView = new ListView();
        private readonly ColumnHeader column = new ColumnHeader();
        private readonly UltraListViewItemsCollection items;
        private readonly ViewSettingsList viewSettingsList;

        public UltraListView()
        {
            this.listView.Dock = DockStyle.Fill;
            this.listView.MultiSelect = false;
            this.listView.HideSelection = false;
            this.listView.HeaderStyle = ColumnHeaderStyle.None;
            this.listView.Columns.Add(this.column);
            this.listView.ItemSelectionChanged += this.OnItemSelectionChanged;
            this.listView.MouseDoubleClick += this.OnMouseDoubleClick;
            this.listView.Resize += delegate { this.column.Width = this.listView.ClientSize.Width; };
            this.Controls.Add(this.listView);
            this.items = new UltraListViewItemsCollection(this.listView);
            this.viewSettingsList = new ViewSettingsList(this.ApplyViewSettings);
            this.ApplyViewSettings();
        }

        /// <summary>Raised when the user selects an item.</summary>
        public event ItemActivatedEventHandler ItemActivated;

        /// <summary>Raised when the user double-clicks an item.</summary>
        public event ItemDoubleClickEventHandler ItemDoubleClick;

        public UltraListViewItemsCollection Items
        {
            get { return this.items; }
        }

        public ViewSettingsList ViewSettingsList
        {
            get { return this.viewSettingsList; }
        }

        /// <summary>How the items are arranged; List is the one style there is.</summary>
        public UltraListViewStyle View { get; set; }

        /// <summary>Whether the headers of item groups show (no groups are made here).</summary>
        public DefaultableBoolean GroupHeadersVisible { get; set; }

        void ISupportInitialize.BeginInit()
        {
            this.listView.BeginUpdate();
        }

        void ISupportInitialize.EndInit()
        {
            this.listView.EndUpdate();
        }

        /// <summary>
        /// Shows the items in columns that wrap (MultiColumn) or in one column, with the images of
        /// the image list unless the image size is empty.
        /// </summary>
        private void ApplyViewSettings()
        {
            this.listView.View = this.viewSettingsList.MultiColumn ? System.Windows.Forms.View.List : System.Windows.Forms.View.Details;
            this.listView.SmallImageList = this.viewSettingsList.ImageSize.IsEmpty ? null : this.viewSettingsList.ImageList;
        }

        private void OnItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            ItemActivatedEventHandler handler = this.ItemActivated;
            if (e.IsSelected && handler != null)
                handler(this, new ItemActivatedEventArgs((UltraListViewItem)e.Item.Tag));
        }

        private void OnMouseDoubleClick(object sender, MouseEventArgs e)
        {
            ItemDoubleClickEventHandler handler = this.ItemDoubleClick;
            if (this.listView.GetItemAt(e.X, e.Y) != null && handler != null)
                handler(this, new ItemDoubleClickEventArgs());
        }
    }

    /// <summary>An entry of an UltraListView.</summary>
    public class UltraListViewItem
    {
        private readonly Appearance appearance = new Appearance();
        private object value;

        public UltraListViewItem()
        {
            this.ListViewItem = new ListViewItem();
            this.ListViewItem.Tag = this;
            this.appearance.Changed += delegate { this.ShowAppearance(); };
        }

        /// <summary>The value the row shows.</summary>
        public object Value
        {
            get { return this.value; }
            set
            {
                this.value = value;
                this.ListViewItem.Text = value == null ? "" : value.ToString();
            }
        }

        /// <summary>The colours and image of the row.</summary>
        public Appearance Appearance
        {
            get { return this.appearance; }
        }

        /// <summary>Data of the caller's own.</summary>
        public object Tag { get; set; }

        /// <summary>The row of the Windows Forms list that shows this item.</summary>
        internal ListViewItem ListViewItem { get; private set; }

        private void ShowAppearance()
        {
            this.ListViewItem.ForeColor = this.appearance.ForeColor.IsEmpty ? SystemColors.WindowText : this.appearance.ForeColor;
            this.ListViewItem.ImageIndex = this.appearance.Image is int ? (int)this.appearance.Image : -1;
        }
    }

    /// <summary>The items of an UltraListView, in order.</summary>
    public class UltraListViewItemsCollection
    {
        private readonly ListView listView;

        internal UltraListViewItemsCollection(ListView listView)
        {
            this.listView = listView;
        }

        public int Count
        {
            get { return this.listView.Items.Count; }
        }

        public UltraListViewItem this[int index]
        {
            get { return (UltraListViewItem)this.listView.Items[index].Tag; }
        }

        public UltraListViewItem Add(UltraListViewItem item)
        {
            this.listView.Items.Add(item.ListViewItem);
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
            this.listView.Items.Clear();
        }
    }

    /// <summary>Settings of the List view of an UltraListView.</summary>
    public class ViewSettingsList
    {
        private readonly Action changed;
        private ImageList imageList;
        private Size imageSize = new Size(16, 16);
        private bool multiColumn = true;

        internal ViewSettingsList(Action changed)
        {
            this.changed = changed;
        }

        public ImageList ImageList
        {
            get { return this.imageList; }
            set
            {
                this.imageList = value;
                this.changed();
            }
        }

        /// <summary>The size of the items' images; an empty size shows no images.</summary>
        public Size ImageSize
        {
            get { return this.imageSize; }
            set
            {
                this.imageSize = value;
                this.changed();
            }
        }

        /// <summary>True arranges the items in columns that wrap; False in one column.</summary>
        public bool MultiColumn
        {
            get { return this.multiColumn; }
            set
            {
                this.multiColumn = value;
                this.changed();
            }
        }
    }

    public enum UltraListViewStyle
    {
        List
    }

    public delegate void ItemActivatedEventHandler(object sender, ItemActivatedEventArgs e);

    public class ItemActivatedEventArgs : EventArgs
    {
        public ItemActivatedEventArgs(UltraListViewItem item)
        {
            this.Item = item;
        }

        /// <summary>The item that became active.</summary>
        public UltraListViewItem Item { get; private set; }
    }

    public delegate void ItemDoubleClickEventHandler(object sender, ItemDoubleClickEventArgs e);

    public class ItemDoubleClickEventArgs : EventArgs
    {
    }
}
