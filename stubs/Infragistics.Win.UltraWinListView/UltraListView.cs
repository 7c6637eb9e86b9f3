// Plain stand-in for part of the Infragistics.Win.UltraWinListView library, which can't be had:
// a list of items shown through a Windows Forms ListView. The list's settings (view, image list and
// size, full-row and extended selection, column width) and each row (its text, colours and image, an
// index into the view's image list) are resolved by the part's own ItemSettingsResolved and
// ItemEditorOwner from the view settings, the item settings and the item's Appearance.
// Selecting a row raises ItemActivated; double-clicking it raises ItemDoubleClick.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinListView
{
    public class UltraListView : Control, ISupportInitialize, ISupportAppStyling
    {
        internal static readonly UltraListViewStyle defaultView = UltraListViewStyle.List;

        private readonly ListView listView = new ListView();
        private readonly ColumnHeader column = new ColumnHeader();
        private readonly UltraListViewItemsCollection items;
        private readonly ViewSettingsList viewSettingsList;
        private readonly ViewSettingsDetails viewSettingsDetails;
        private readonly UltraListViewIconicViewSettingsBase viewSettingsIcons;
        private readonly UltraListViewIconicViewSettingsBase viewSettingsTiles;
        private readonly UltraListViewIconicViewSettingsBase viewSettingsThumbnails;
        private readonly UltraListViewItemSettings itemSettings;
        private readonly ItemSettingsResolved itemSettingsResolved;
        private readonly UltraListViewMainColumn mainColumn = new UltraListViewMainColumn();
        private readonly ItemMetrics itemMetrics;
        private readonly UltraListViewMetrics metrics;
        private readonly UltraListViewRole componentRole;
        private readonly UltraListViewEditorManager embeddableEditorManager;
        private readonly KeyActionMappingCollection keyActionMappings = new KeyActionMappingCollection();
        private readonly ScrollBarLook scrollBarLook = new ScrollBarLook();
        private UltraListViewStyle view = defaultView;

        public UltraListView()
        {
            this.items = new UltraListViewItemsCollection(this);
            this.viewSettingsList = new ViewSettingsList(this.ApplyViewSettings);
            this.viewSettingsDetails = new ViewSettingsDetails(this.ApplyViewSettings);
            this.viewSettingsIcons = new IconicViewSettings(this.ApplyViewSettings);
            this.viewSettingsTiles = new IconicViewSettings(this.ApplyViewSettings);
            this.viewSettingsThumbnails = new IconicViewSettings(this.ApplyViewSettings);
            this.itemSettings = new UltraListViewItemSettings(this, this.ApplyViewSettings);
            this.itemSettingsResolved = new ItemSettingsResolved(this);
            this.itemMetrics = new ItemMetrics(this);
            this.metrics = new UltraListViewMetrics(this.listView);
            this.componentRole = new UltraListViewRole();
            this.embeddableEditorManager = new UltraListViewEditorManager(this);
            this.listView.Dock = DockStyle.Fill;
            this.listView.HeaderStyle = ColumnHeaderStyle.None;
            this.listView.Columns.Add(this.column);
            this.listView.ItemSelectionChanged += this.OnItemSelectionChanged;
            this.listView.MouseDoubleClick += this.OnMouseDoubleClick;
            this.listView.Resize += delegate { this.column.Width = this.itemSettingsResolved.ItemSize.Width; };
            this.Controls.Add(this.listView);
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

        public ViewSettingsDetails ViewSettingsDetails
        {
            get { return this.viewSettingsDetails; }
        }

        /// <summary>The settings of the current view.</summary>
        public UltraListViewViewSettingsBase ViewSettings
        {
            get
            {
                switch (this.view)
                {
                    case UltraListViewStyle.Details:
                        return this.viewSettingsDetails;
                    case UltraListViewStyle.Icons:
                        return this.viewSettingsIcons;
                    case UltraListViewStyle.Tiles:
                        return this.viewSettingsTiles;
                    case UltraListViewStyle.Thumbnails:
                        return this.viewSettingsThumbnails;
                    default:
                        return this.viewSettingsList;
                }
            }
        }

        /// <summary>How the items are arranged.</summary>
        public UltraListViewStyle View
        {
            get { return this.view; }
            set
            {
                this.view = value;
                this.ApplyViewSettings();
            }
        }

        public bool IsViewIconic
        {
            get
            {
                return this.view == UltraListViewStyle.Icons || this.view == UltraListViewStyle.Tiles ||
                       this.view == UltraListViewStyle.Thumbnails;
            }
        }

        /// <summary>Whether the headers of item groups show (no groups are made here).</summary>
        public DefaultableBoolean GroupHeadersVisible { get; set; }

        /// <summary>Items are never put in groups here, so no groups show.</summary>
        internal bool ShowGroupsResolved
        {
            get { return false; }
        }

        public UltraListViewItemSettings ItemSettings
        {
            get { return this.itemSettings; }
        }

        internal ItemSettingsResolved ItemSettingsResolved
        {
            get { return this.itemSettingsResolved; }
        }

        public UltraListViewMainColumn MainColumn
        {
            get { return this.mainColumn; }
        }

        internal ItemMetrics ItemMetrics
        {
            get { return this.itemMetrics; }
        }

        internal UltraListViewMetrics Metrics
        {
            get { return this.metrics; }
        }

        /// <summary>The image of items that have none of their own.</summary>
        public Image DefaultImage { get; set; }

        public ComponentRole ComponentRole
        {
            get { return this.componentRole; }
        }

        internal bool IsDesignMode
        {
            get { return this.DesignMode; }
        }

        /// <summary>The colour the images of the current view's image list treat as transparent.</summary>
        internal Color ImageTransparentColorResolved
        {
            get
            {
                ImageList imageList = this.itemSettingsResolved.ImageList;
                return imageList != null ? imageList.TransparentColor : Color.Transparent;
            }
        }

        internal UltraListViewEditorManager EmbeddableEditorManager
        {
            get { return this.embeddableEditorManager; }
        }

        public KeyActionMappingCollection KeyActionMappings
        {
            get { return this.keyActionMappings; }
        }

        /// <summary>The state the key mappings are matched against.</summary>
        public UltraListViewState CurrentState
        {
            get
            {
                UltraListViewState state = 0;
                if (this.listView.FocusedItem != null)
                    state |= UltraListViewState.ItemActive;
                if (this.listView.SelectedIndices.Count > 0)
                    state |= UltraListViewState.ItemsSelected;
                return state;
            }
        }

        public ScrollBarLook ScrollBarLook
        {
            get { return this.scrollBarLook; }
        }

        /// <summary>The Windows Forms list that shows the items.</summary>
        internal ListView ListView
        {
            get { return this.listView; }
        }

        void ISupportInitialize.BeginInit()
        {
            this.listView.BeginUpdate();
        }

        void ISupportInitialize.EndInit()
        {
            this.listView.EndUpdate();
        }

        /// <summary>
        /// Shows the items as the resolved settings say: in columns that wrap (a multi-column List) or in
        /// one column, as icons in the iconic views, with the view's images unless the image size is
        /// empty, and selecting more than one item when the selection type is extended.
        /// </summary>
        internal void ApplyViewSettings()
        {
            ItemSettingsResolved resolved = this.itemSettingsResolved;
            if (this.IsViewIconic)
                this.listView.View = this.view == UltraListViewStyle.Tiles ? System.Windows.Forms.View.Tile : System.Windows.Forms.View.LargeIcon;
            else
                this.listView.View = resolved.IsMultiColumnList ? System.Windows.Forms.View.List : System.Windows.Forms.View.Details;
            Size imageSize = resolved.ImageSize;
            ImageList imageList = imageSize.Width > 0 && imageSize.Height > 0 ? resolved.ImageList : null;
            this.listView.SmallImageList = this.IsViewIconic ? null : imageList;
            this.listView.LargeImageList = this.IsViewIconic ? imageList : null;
            this.listView.FullRowSelect = resolved.FullRowSelect;
            this.listView.MultiSelect = resolved.SelectionType == SelectionType.Extended;
            this.listView.HideSelection = this.itemSettings.HideSelection;
            this.column.Width = resolved.ItemSize.Width;
        }

        /// <summary>Shows the item's row: its value as text, in the colours and with the image resolved for it.</summary>
        internal void ShowItem(UltraListViewItem item)
        {
            ItemEditorOwner owner = this.itemSettings.EditorOwner;
            object value = owner.GetValue(item);
            string text;
            if (value == null || value is DBNull)
                owner.GetNullText(item, out text);
            else
            {
                string format;
                IFormatProvider provider;
                owner.GetFormatInfo(item, out format, out provider);
                IFormattable formattable = value as IFormattable;
                text = formattable != null && !string.IsNullOrEmpty(format) ? formattable.ToString(format, provider) : value.ToString();
            }

            // The text's colour as the item's editor would show it, then the item area's back colour and image.
            AppearanceData textData = new AppearanceData();
            AppearancePropFlags textProps = AppearancePropFlags.ForeColor;
            owner.ResolveAppearance(item, ref textData, ref textProps, EmbeddableEditorArea.Text, false, null);
            AppearanceData areaData = new AppearanceData();
            AppearancePropFlags areaProps = AppearancePropFlags.BackColor | AppearancePropFlags.Image;
            this.itemSettingsResolved.AppearanceManager.ResolveItemAppearanceHelper(item, ref areaData, ref areaProps,
                item.GetItemState(true), ItemAppearanceResolutionContext.Item);

            ListViewItem row = item.ListViewItem;
            row.Text = text ?? "";
            row.ForeColor = textData.ForeColor;
            row.BackColor = areaData.BackColor;
            row.ImageIndex = areaData.Image is int ? (int)areaData.Image : -1;
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            base.OnEnabledChanged(e);
            for (int i = 0; i < this.items.Count; i++)
                this.ShowItem(this.items[i]);
        }

        private void OnItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            UltraListViewItem item = (UltraListViewItem)e.Item.Tag;
            this.ShowItem(item);
            ItemActivatedEventHandler handler = this.ItemActivated;
            if (e.IsSelected && handler != null)
                handler(this, new ItemActivatedEventArgs(item));
        }

        private void OnMouseDoubleClick(object sender, MouseEventArgs e)
        {
            ItemDoubleClickEventHandler handler = this.ItemDoubleClick;
            if (this.listView.GetItemAt(e.X, e.Y) != null && handler != null)
                handler(this, new ItemDoubleClickEventArgs());
        }
    }

    public enum UltraListViewStyle
    {
        List,
        Details,
        Icons,
        Tiles,
        Thumbnails
    }

    /// <summary>States of the list that key mappings can require or exclude.</summary>
    [Flags]
    public enum UltraListViewState : long
    {
        ItemActive = 1,
        ItemsSelected = 2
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
