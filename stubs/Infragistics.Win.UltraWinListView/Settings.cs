// Plain stand-in for part of the Infragistics.Win.UltraWinListView library, which can't be had: the
// settings that a list view's items are resolved from (the settings of each view, the item settings and
// the main column) and the sizes the resolution falls back on (ItemMetrics, UltraListViewMetrics).
// A change of a setting that the Windows Forms list shows is applied to it at once.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
    /// <summary>What the settings of every view have: the images of the items and their size.</summary>
    public abstract class UltraListViewViewSettingsBase
    {
        private readonly Action changed;
        private ImageList imageList;
        private Size imageSize;

        protected UltraListViewViewSettingsBase(Action changed, Size imageSize)
        {
            this.changed = changed;
            this.imageSize = imageSize;
        }

        public ImageList ImageList
        {
            get { return this.imageList; }
            set
            {
                this.imageList = value;
                this.OnChanged();
            }
        }

        /// <summary>The size of the items' images; in the List and Details views an empty size shows no images.</summary>
        public Size ImageSize
        {
            get { return this.imageSize; }
            set
            {
                this.imageSize = value;
                this.OnChanged();
            }
        }

        protected void OnChanged()
        {
            this.changed();
        }
    }

    /// <summary>Settings of the List view of an UltraListView.</summary>
    public class ViewSettingsList : UltraListViewViewSettingsBase
    {
        private bool multiColumn = true;
        private int columnWidth;

        internal ViewSettingsList(Action changed) : base(changed, new Size(16, 16))
        {
        }

        /// <summary>True arranges the items in columns that wrap; False in one column.</summary>
        public bool MultiColumn
        {
            get { return this.multiColumn; }
            set
            {
                this.multiColumn = value;
                this.OnChanged();
            }
        }

        /// <summary>The width of the columns of a multi-column list; zero or less leaves it to the list.</summary>
        public int ColumnWidth
        {
            get { return this.columnWidth; }
            set
            {
                this.columnWidth = value;
                this.OnChanged();
            }
        }
    }

    /// <summary>Settings of the Details view of an UltraListView.</summary>
    public class ViewSettingsDetails : UltraListViewViewSettingsBase
    {
        private bool fullRowSelect;

        internal ViewSettingsDetails(Action changed) : base(changed, new Size(16, 16))
        {
        }

        public bool FullRowSelect
        {
            get { return this.fullRowSelect; }
            set
            {
                this.fullRowSelect = value;
                this.OnChanged();
            }
        }
    }

    /// <summary>Settings of the iconic views (Icons, Tiles, Thumbnails); zero sizes leave them to the list.</summary>
    public abstract class UltraListViewIconicViewSettingsBase : UltraListViewViewSettingsBase
    {
        internal const int defaultMaxLines = 0;

        private ItemAlignment alignment = ItemAlignment.LeftToRight;
        private Size spacing;
        private Size itemSize;
        private int maxLines = defaultMaxLines;
        private TextAreaAlignment textAreaAlignment = TextAreaAlignment.Default;

        protected UltraListViewIconicViewSettingsBase(Action changed) : base(changed, Size.Empty)
        {
        }

        public ItemAlignment Alignment
        {
            get { return this.alignment; }
            set
            {
                this.alignment = value;
                this.OnChanged();
            }
        }

        public Size Spacing
        {
            get { return this.spacing; }
            set
            {
                this.spacing = value;
                this.OnChanged();
            }
        }

        public Size ItemSize
        {
            get { return this.itemSize; }
            set
            {
                this.itemSize = value;
                this.OnChanged();
            }
        }

        public int MaxLines
        {
            get { return this.maxLines; }
            set
            {
                this.maxLines = value;
                this.OnChanged();
            }
        }

        public TextAreaAlignment TextAreaAlignment
        {
            get { return this.textAreaAlignment; }
            set
            {
                this.textAreaAlignment = value;
                this.OnChanged();
            }
        }
    }

    /// <summary>The settings of one of the iconic views.</summary>
    internal class IconicViewSettings : UltraListViewIconicViewSettingsBase
    {
        internal IconicViewSettings(Action changed) : base(changed)
        {
        }
    }

    public enum ItemAlignment
    {
        LeftToRight,
        TopToBottom
    }

    public enum TextAreaAlignment
    {
        Default,
        Right,
        Bottom
    }

    public enum SelectionType
    {
        Default,
        Extended
    }

    /// <summary>Settings of all the items of an UltraListView.</summary>
    public class UltraListViewItemSettings
    {
        private readonly UltraListView control;
        private readonly Action changed;
        private SelectionType selectionType = SelectionType.Default;
        private bool hideSelection;
        private ItemEditorOwner editorOwner;

        internal UltraListViewItemSettings(UltraListView control, Action changed)
        {
            this.control = control;
            this.changed = changed;
            this.AllowEdit = DefaultableBoolean.Default;
        }

        public UltraListView Control
        {
            get { return this.control; }
        }

        /// <summary>The image of items that have none of their own.</summary>
        public Image DefaultImage { get; set; }

        public SelectionType SelectionType
        {
            get { return this.selectionType; }
            set
            {
                this.selectionType = value;
                this.changed();
            }
        }

        /// <summary>True hides the selection while the list doesn't have the focus.</summary>
        public bool HideSelection
        {
            get { return this.hideSelection; }
            set
            {
                this.hideSelection = value;
                this.changed();
            }
        }

        public DefaultableBoolean AllowEdit { get; set; }

        /// <summary>Whether the items follow the pointer, where an item leaves it to this setting.</summary>
        public bool HotTracking { get; set; }

        internal ItemSettingsResolved SettingsResolved
        {
            get { return this.control.ItemSettingsResolved; }
        }

        /// <summary>The owner through which the items' values and appearance are given.</summary>
        internal ItemEditorOwner EditorOwner
        {
            get
            {
                if (this.editorOwner == null)
                    this.editorOwner = new ItemEditorOwner(this);
                return this.editorOwner;
            }
        }
    }

    /// <summary>The column of the items' own values.</summary>
    public class UltraListViewMainColumn
    {
        private readonly UltraListViewMainColumnSettingsResolved settingsResolved;

        public UltraListViewMainColumn()
        {
            this.DataType = typeof(string);
            this.settingsResolved = new UltraListViewMainColumnSettingsResolved(this);
        }

        public Type DataType { get; set; }

        public string Format { get; set; }

        public IFormatProvider FormatProvider { get; set; }

        public IValueList ValueList { get; set; }

        /// <summary>The text shown for an item whose value is null.</summary>
        public string NullText { get; set; }

        public UltraListViewMainColumnSettingsResolved SettingsResolved
        {
            get { return this.settingsResolved; }
        }
    }

    public class UltraListViewMainColumnSettingsResolved
    {
        private readonly UltraListViewMainColumn column;

        internal UltraListViewMainColumnSettingsResolved(UltraListViewMainColumn column)
        {
            this.column = column;
        }

        /// <summary>The rows are shown and not edited by the Windows Forms list, so no editor is made.</summary>
        public EmbeddableEditorBase Editor
        {
            get { return null; }
        }

        public string NullText
        {
            get { return this.column.NullText ?? string.Empty; }
        }
    }

    /// <summary>The sizes that the item settings fall back on, from the list's font and resolved image size.</summary>
    internal class ItemMetrics
    {
        internal static readonly Size textAreaPaddingIconic = new Size(2, 2);

        private readonly UltraListView control;

        internal ItemMetrics(UltraListView control)
        {
            this.control = control;
        }

        public Size DefaultImageSize
        {
            get { return this.control.IsViewIconic ? new Size(32, 32) : new Size(16, 16); }
        }

        public Size DefaultSpacing
        {
            get { return new Size(4, 4); }
        }

        /// <summary>A row of the List and Details views: a line of text or the image, with a pixel above and below.</summary>
        public int ItemHeightList
        {
            get { return Math.Max(this.control.Font.Height, this.control.ItemSettingsResolved.ImageSize.Height) + 2; }
        }

        /// <summary>An iconic item's width: the image beside (Tiles) or above its text, with the spacing when asked.</summary>
        public int GetDefaultIconicColumnWidth(bool includeSpacing)
        {
            ItemSettingsResolved resolved = this.control.ItemSettingsResolved;
            int image = resolved.ImageSize.Width + resolved.ImagePadding.Width * 2;
            int text = this.control.Font.Height * (this.control.View == UltraListViewStyle.Tiles ? 10 : 5);
            int width = this.control.View == UltraListViewStyle.Tiles ? image + text : Math.Max(image, text);
            width += textAreaPaddingIconic.Width * 2;
            return includeSpacing ? width + resolved.Spacing.Width * 2 : width;
        }

        /// <summary>An iconic item's height: the image beside (Tiles) or above its lines of text, with the spacing when asked.</summary>
        public int GetDefaultIconicRowHeight(bool includeSpacing)
        {
            ItemSettingsResolved resolved = this.control.ItemSettingsResolved;
            int image = resolved.ImageSize.Height + resolved.ImagePadding.Height * 2;
            int text = this.control.Font.Height * resolved.MaxLines;
            int height = this.control.View == UltraListViewStyle.Tiles ? Math.Max(image, text) : image + text;
            height += textAreaPaddingIconic.Height * 2;
            return includeSpacing ? height + resolved.Spacing.Height * 2 : height;
        }
    }

    /// <summary>The sizes of the list's areas.</summary>
    internal class UltraListViewMetrics
    {
        private readonly ListView listView;

        internal UltraListViewMetrics(ListView listView)
        {
            this.listView = listView;
        }

        /// <summary>The area the items are laid out in: the inside of the Windows Forms list.</summary>
        public Size ItemContainerSize
        {
            get { return this.listView.ClientSize; }
        }
    }
}
