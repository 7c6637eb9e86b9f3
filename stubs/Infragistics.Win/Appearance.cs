// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// Appearance (colours, gradient, images, alignment and font of an element), FontData,
// and the value-list items that the combo editor and value lists hold. Written from the callers' use.
// An appearance can be changed after it was given to its owner; Changed tells the owner to repaint,
// and SubObjectPropChanged tells an owner that keeps the settings elsewhere. ToData and ApplyData turn
// the settings that are set into an AppearanceData and back.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
    // An appearance that can be kept under a key; its changes are told through SubObjectPropChanged.
    public abstract partial class AppearanceBase : KeyedSubObjectBase
    {
        // Puts every setting back to not set.
        public abstract void Reset();

        // True when any setting is set.
        public abstract bool ShouldSerialize();
    }

    public partial class Appearance : AppearanceBase
    {
        private Color backColor = Color.Empty;
        private Color backColor2 = Color.Empty;
        private Color borderColor = Color.Empty;
        private Color foreColor = Color.Empty;
        private GradientStyle backGradientStyle = GradientStyle.Default;
        private GradientAlignment backGradientAlignment = GradientAlignment.Default;
        private object image;
        private Image imageBackground;
        private ImageBackgroundStyle imageBackgroundStyle = ImageBackgroundStyle.Default;
        private HAlign imageHAlign = HAlign.Default;
        private VAlign imageVAlign = VAlign.Default;
        private HAlign textHAlign = HAlign.Default;
        private VAlign textVAlign = VAlign.Default;
        private Alpha themedElementAlpha = Alpha.Default;
        private readonly FontData fontData;

        // Raised whenever a property changes, so that the owner can repaint.
        public event EventHandler Changed;

        public Appearance()
        {
            fontData = new FontData();
            fontData.Changed += delegate { OnChanged(); };
        }

        public Color BackColor
        {
            get { return backColor; }
            set { backColor = value; OnChanged(); }
        }

        public Color BackColor2
        {
            get { return backColor2; }
            set { backColor2 = value; OnChanged(); }
        }

        public GradientStyle BackGradientStyle
        {
            get { return backGradientStyle; }
            set { backGradientStyle = value; OnChanged(); }
        }

        public GradientAlignment BackGradientAlignment
        {
            get { return backGradientAlignment; }
            set { backGradientAlignment = value; OnChanged(); }
        }

        public Color BorderColor
        {
            get { return borderColor; }
            set { borderColor = value; OnChanged(); }
        }

        public Color ForeColor
        {
            get { return foreColor; }
            set { foreColor = value; OnChanged(); }
        }

        public FontData FontData
        {
            get { return fontData; }
        }

        // An Image, an Integer index into the owner's image list, or null.
        public object Image
        {
            get { return image; }
            set { image = value; OnChanged(); }
        }

        public Image ImageBackground
        {
            get { return imageBackground; }
            set { imageBackground = value; OnChanged(); }
        }

        public ImageBackgroundStyle ImageBackgroundStyle
        {
            get { return imageBackgroundStyle; }
            set { imageBackgroundStyle = value; OnChanged(); }
        }

        public HAlign ImageHAlign
        {
            get { return imageHAlign; }
            set { imageHAlign = value; OnChanged(); }
        }

        public VAlign ImageVAlign
        {
            get { return imageVAlign; }
            set { imageVAlign = value; OnChanged(); }
        }

        public HAlign TextHAlign
        {
            get { return textHAlign; }
            set { textHAlign = value; OnChanged(); }
        }

        public string TextHAlignAsString
        {
            get { return textHAlign.ToString(); }
            set { TextHAlign = (HAlign)Enum.Parse(typeof(HAlign), value, true); }
        }

        public VAlign TextVAlign
        {
            get { return textVAlign; }
            set { textVAlign = value; OnChanged(); }
        }

        public Alpha ThemedElementAlpha
        {
            get { return themedElementAlpha; }
            set { themedElementAlpha = value; OnChanged(); }
        }

        protected virtual void OnChanged()
        {
            EventHandler handler = Changed;
            if (handler != null)
                handler(this, EventArgs.Empty);
            // In this stub every change is reported with AppearancePropIds.Appearance, whatever
            // property changed. Infragistics reports the id of the property itself, such as
            // AppearancePropIds.BackColor, so an owner that looks for one property's id finds no
            // match here.
            NotifyPropChange(AppearancePropIds.Appearance);
        }

        public override void Reset()
        {
            ApplyData(new AppearanceData(), true);
        }

        public override bool ShouldSerialize()
        {
            return ToData().NonDefaultSettings != 0;
        }

        // The settings that are set, as an AppearanceData.
        public AppearanceData ToData()
        {
            AppearanceData data = new AppearanceData();
            if (!backColor.IsEmpty) data.BackColor = backColor;
            if (!backColor2.IsEmpty) data.BackColor2 = backColor2;
            if (!borderColor.IsEmpty) data.BorderColor = borderColor;
            if (!foreColor.IsEmpty) data.ForeColor = foreColor;
            if (backGradientStyle != GradientStyle.Default) data.BackGradientStyle = backGradientStyle;
            if (backGradientAlignment != GradientAlignment.Default) data.BackGradientAlignment = backGradientAlignment;
            if (image != null) data.Image = image;
            if (imageHAlign != HAlign.Default) data.ImageHAlign = imageHAlign;
            if (imageVAlign != VAlign.Default) data.ImageVAlign = imageVAlign;
            if (textHAlign != HAlign.Default) data.TextHAlign = textHAlign;
            if (textVAlign != VAlign.Default) data.TextVAlign = textVAlign;
            if (themedElementAlpha != Alpha.Default) data.ThemedElementAlpha = themedElementAlpha;
            data.FontData.Name = fontData.Name;
            data.FontData.SizeInPoints = fontData.SizeInPoints;
            data.FontData.Bold = fontData.Bold;
            data.FontData.Italic = fontData.Italic;
            data.FontData.Underline = fontData.Underline;
            data.FontData.Strikeout = fontData.Strikeout;
            return data;
        }

        // Takes the settings that data has set; with clearOthers, the others are put back to not set.
        public void ApplyData(AppearanceData data, bool clearOthers)
        {
            AppearancePropFlags set = data.NonDefaultSettings;
            if (clearOthers || (set & AppearancePropFlags.BackColor) != 0) backColor = data.BackColor;
            if (clearOthers || (set & AppearancePropFlags.BackColor2) != 0) backColor2 = data.BackColor2;
            if (clearOthers || (set & AppearancePropFlags.BorderColor) != 0) borderColor = data.BorderColor;
            if (clearOthers || (set & AppearancePropFlags.ForeColor) != 0) foreColor = data.ForeColor;
            if (clearOthers || (set & AppearancePropFlags.BackGradientStyle) != 0) backGradientStyle = data.BackGradientStyle;
            if (clearOthers || (set & AppearancePropFlags.BackGradientAlignment) != 0) backGradientAlignment = data.BackGradientAlignment;
            if (clearOthers || (set & AppearancePropFlags.Image) != 0) image = data.Image;
            if (clearOthers || (set & AppearancePropFlags.ImageHAlign) != 0) imageHAlign = data.ImageHAlign;
            if (clearOthers || (set & AppearancePropFlags.ImageVAlign) != 0) imageVAlign = data.ImageVAlign;
            if (clearOthers || (set & AppearancePropFlags.TextHAlign) != 0) textHAlign = data.TextHAlign;
            if (clearOthers || (set & AppearancePropFlags.TextVAlign) != 0) textVAlign = data.TextVAlign;
            if (clearOthers || (set & AppearancePropFlags.ThemedElementAlpha) != 0) themedElementAlpha = data.ThemedElementAlpha;
            fontData.Apply(data.FontData, clearOthers);
            OnChanged();
        }

        // Copies into data the settings that are set and still requested, and clears their flags.
        public override void MergeData(ref AppearanceData data, ref AppearancePropFlags requestedProps)
        {
            AppearanceData own = ToData();
            AppearanceData.Merge(ref data, ref own, ref requestedProps);
        }

        // The image this appearance names: the Image itself, or the entry of imageList at the Integer index.
        public Image GetImage(ImageList imageList)
        {
            Image asImage = image as Image;
            if (asImage != null)
                return asImage;
            if (image is int && imageList != null)
            {
                int index = (int)image;
                if (index >= 0 && index < imageList.Images.Count)
                    return imageList.Images[index];
            }
            return null;
        }

        // Fills bounds with BackColor, or with the gradient from BackColor to BackColor2; then the background image.
        public void DrawBackground(Graphics graphics, Rectangle bounds, Color defaultBackColor)
        {
            if (bounds.Width <= 0 || bounds.Height <= 0)
                return;
            Color color1 = backColor.IsEmpty ? defaultBackColor : backColor;
            bool gradient = !backColor2.IsEmpty && backGradientStyle != GradientStyle.Default && backGradientStyle != GradientStyle.None;
            if (!gradient)
            {
                if (!color1.IsEmpty)
                {
                    using (SolidBrush brush = new SolidBrush(color1))
                        graphics.FillRectangle(brush, bounds);
                }
            }
            else if (backGradientStyle == GradientStyle.Rectangular)
            {
                using (GraphicsPath path = new GraphicsPath())
                {
                    path.AddRectangle(bounds);
                    using (PathGradientBrush brush = new PathGradientBrush(path))
                    {
                        brush.CenterColor = backColor2;
                        brush.SurroundColors = new Color[] { color1 };
                        graphics.FillRectangle(brush, bounds);
                    }
                }
            }
            else
            {
                float angle = backGradientStyle == GradientStyle.Vertical ? 90f : backGradientStyle == GradientStyle.Horizontal ? 0f : 45f;
                using (LinearGradientBrush brush = new LinearGradientBrush(bounds, color1, backColor2, angle))
                    graphics.FillRectangle(brush, bounds);
            }

            if (imageBackground != null)
            {
                if (imageBackgroundStyle == ImageBackgroundStyle.Stretched)
                    graphics.DrawImage(imageBackground, bounds);
                else
                    graphics.DrawImage(imageBackground, Align(bounds, imageBackground.Size, imageHAlign, imageVAlign));
            }
        }

        // Draws a one-pixel border in BorderColor, or in defaultBorderColor when none is set.
        public void DrawBorder(Graphics graphics, Rectangle bounds, Color defaultBorderColor)
        {
            Color color = borderColor.IsEmpty ? defaultBorderColor : borderColor;
            if (color.IsEmpty || bounds.Width <= 0 || bounds.Height <= 0)
                return;
            using (Pen pen = new Pen(color))
                graphics.DrawRectangle(pen, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);
        }

        // Draws text in ForeColor and the FontData font, aligned by TextHAlign/TextVAlign (or the given defaults).
        public void DrawText(Graphics graphics, string text, Font baseFont, Color defaultForeColor, Rectangle bounds,
            HAlign defaultHAlign, VAlign defaultVAlign, bool wrap)
        {
            if (string.IsNullOrEmpty(text))
                return;
            HAlign hAlign = textHAlign == HAlign.Default ? defaultHAlign : textHAlign;
            VAlign vAlign = textVAlign == VAlign.Default ? defaultVAlign : textVAlign;
            TextFormatFlags flags = TextFormatFlags.NoPrefix;
            flags |= hAlign == HAlign.Center ? TextFormatFlags.HorizontalCenter : hAlign == HAlign.Right ? TextFormatFlags.Right : TextFormatFlags.Left;
            flags |= vAlign == VAlign.Middle ? TextFormatFlags.VerticalCenter : vAlign == VAlign.Bottom ? TextFormatFlags.Bottom : TextFormatFlags.Top;
            if (wrap)
                flags |= TextFormatFlags.WordBreak;
            Color color = foreColor.IsEmpty ? defaultForeColor : foreColor;
            TextRenderer.DrawText(graphics, text, fontData.GetFont(baseFont), bounds, color, flags);
        }

        // The rectangle of the given size placed inside bounds by the alignments (centre when not set).
        public static Rectangle Align(Rectangle bounds, Size size, HAlign hAlign, VAlign vAlign)
        {
            int x = hAlign == HAlign.Left ? bounds.Left : hAlign == HAlign.Right ? bounds.Right - size.Width : bounds.Left + (bounds.Width - size.Width) / 2;
            int y = vAlign == VAlign.Top ? bounds.Top : vAlign == VAlign.Bottom ? bounds.Bottom - size.Height : bounds.Top + (bounds.Height - size.Height) / 2;
            return new Rectangle(x, y, size.Width, size.Height);
        }
    }

    // The font settings of an Appearance; what is not set comes from the owner's font.
    public class FontData
    {
        private DefaultableBoolean bold = DefaultableBoolean.Default;
        private DefaultableBoolean italic = DefaultableBoolean.Default;
        private DefaultableBoolean underline = DefaultableBoolean.Default;
        private DefaultableBoolean strikeout = DefaultableBoolean.Default;
        private string name;
        private float sizeInPoints;
        private Font cachedFont;
        private Font cachedBaseFont;

        public event EventHandler Changed;

        public DefaultableBoolean Bold
        {
            get { return bold; }
            set { bold = value; OnChanged(); }
        }

        public string BoldAsString
        {
            get { return bold.ToString(); }
            set { Bold = (DefaultableBoolean)Enum.Parse(typeof(DefaultableBoolean), value, true); }
        }

        public DefaultableBoolean Italic
        {
            get { return italic; }
            set { italic = value; OnChanged(); }
        }

        public DefaultableBoolean Underline
        {
            get { return underline; }
            set { underline = value; OnChanged(); }
        }

        public DefaultableBoolean Strikeout
        {
            get { return strikeout; }
            set { strikeout = value; OnChanged(); }
        }

        public string Name
        {
            get { return name; }
            set { name = value; OnChanged(); }
        }

        internal void Apply(AppearanceFontData data, bool clearOthers)
        {
            if (clearOthers || !string.IsNullOrEmpty(data.Name)) name = data.Name;
            if (clearOthers || data.SizeInPoints > 0) sizeInPoints = data.SizeInPoints;
            if (clearOthers || data.Bold != DefaultableBoolean.Default) bold = data.Bold;
            if (clearOthers || data.Italic != DefaultableBoolean.Default) italic = data.Italic;
            if (clearOthers || data.Underline != DefaultableBoolean.Default) underline = data.Underline;
            if (clearOthers || data.Strikeout != DefaultableBoolean.Default) strikeout = data.Strikeout;
            OnChanged();
        }

        public float SizeInPoints
        {
            get { return sizeInPoints; }
            set { sizeInPoints = value; OnChanged(); }
        }

        private void OnChanged()
        {
            cachedFont = null;
            EventHandler handler = Changed;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        // baseFont with these settings applied; baseFont itself when none is set.
        public Font GetFont(Font baseFont)
        {
            if (bold == DefaultableBoolean.Default && italic == DefaultableBoolean.Default && underline == DefaultableBoolean.Default
                && strikeout == DefaultableBoolean.Default && string.IsNullOrEmpty(name) && sizeInPoints <= 0)
                return baseFont;
            if (cachedFont != null && cachedBaseFont == baseFont)
                return cachedFont;
            FontStyle style = baseFont.Style;
            style = Apply(style, bold, FontStyle.Bold);
            style = Apply(style, italic, FontStyle.Italic);
            style = Apply(style, underline, FontStyle.Underline);
            style = Apply(style, strikeout, FontStyle.Strikeout);
            cachedFont = new Font(string.IsNullOrEmpty(name) ? baseFont.Name : name,
                sizeInPoints > 0 ? sizeInPoints : baseFont.SizeInPoints, style, GraphicsUnit.Point);
            cachedBaseFont = baseFont;
            return cachedFont;
        }

        private static FontStyle Apply(FontStyle style, DefaultableBoolean setting, FontStyle flag)
        {
            if (setting == DefaultableBoolean.True)
                return style | flag;
            if (setting == DefaultableBoolean.False)
                return style & ~flag;
            return style;
        }
    }

    // An entry of a value list: the value it stands for, and the text it shows.
    public class ValueListItem
    {
        private object dataValue;
        private string displayText;
        private Appearance appearance;
        private ValueList valueList;

        public ValueListItem(object dataValue, string displayText)
        {
            this.dataValue = dataValue;
            this.displayText = displayText;
        }

        // The value behind the item; changing it leaves the shown text as it was.
        public object DataValue
        {
            get { return dataValue; }
            set { dataValue = value; }
        }

        // The text shown: DisplayText, or the value's text when none is set.
        public string DisplayString
        {
            get
            {
                if (displayText != null)
                    return displayText;
                return dataValue == null ? string.Empty : dataValue.ToString();
            }
        }

        public Appearance Appearance
        {
            get
            {
                if (appearance == null)
                    appearance = new Appearance();
                return appearance;
            }
        }

        public bool HasAppearance
        {
            get { return appearance != null; }
        }

        // The value list that holds the item; null when it is in none.
        public ValueList ValueList
        {
            get { return valueList; }
        }

        internal void SetValueList(ValueList owner)
        {
            valueList = owner;
        }

        public override string ToString()
        {
            return displayText ?? string.Empty;
        }
    }

    public class ValueListItemsCollection : IEnumerable<ValueListItem>, ICollection
    {
        private readonly List<ValueListItem> items = new List<ValueListItem>();
        private readonly ValueList owner;

        // Raised when items are added or removed, so that the owning editor can refresh its list.
        public event EventHandler Changed;

        // Raised with the item added or removed, or with a reset when the list is cleared.
        public event ValueListChangedEventHandler ListChanged;

        public ValueListItemsCollection()
        {
        }

        internal ValueListItemsCollection(ValueList owner)
        {
            this.owner = owner;
        }

        public int Count
        {
            get { return items.Count; }
        }

        public ValueListItem this[int index]
        {
            get { return items[index]; }
        }

        // Adds an item whose value is dataValue and whose text is the value's text at this moment.
        public ValueListItem Add(object dataValue)
        {
            return Add(new ValueListItem(dataValue, dataValue == null ? string.Empty : dataValue.ToString()));
        }

        public ValueListItem Add(ValueListItem item)
        {
            items.Add(item);
            item.SetValueList(owner);
            OnChanged(ValueListChangeType.ItemAdded, item);
            return item;
        }

        public void Clear()
        {
            foreach (ValueListItem item in items)
                item.SetValueList(null);
            items.Clear();
            OnChanged(ValueListChangeType.Reset, null);
        }

        public int IndexOf(ValueListItem item)
        {
            return items.IndexOf(item);
        }

        public bool Contains(ValueListItem item)
        {
            return items.Contains(item);
        }

        // The first item (from index on, then from the start) whose DataValue equals dataValue; index receives its position.
        public ValueListItem GetItemFromDataValue(ref int index, object dataValue)
        {
            if (index >= 0 && index < items.Count && Equals(items[index].DataValue, dataValue))
                return items[index];
            for (int i = 0; i < items.Count; i++)
            {
                if (Equals(items[i].DataValue, dataValue))
                {
                    index = i;
                    return items[i];
                }
            }
            return null;
        }

        private void OnChanged(ValueListChangeType changeType, ValueListItem item)
        {
            EventHandler handler = Changed;
            if (handler != null)
                handler(this, EventArgs.Empty);
            ValueListChangedEventHandler listHandler = ListChanged;
            if (listHandler != null)
                listHandler(this, new ValueListChangedEventArgs(changeType, item));
        }

        public IEnumerator<ValueListItem> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }

        void ICollection.CopyTo(Array array, int index)
        {
            ((ICollection)items).CopyTo(array, index);
        }

        bool ICollection.IsSynchronized
        {
            get { return false; }
        }

        object ICollection.SyncRoot
        {
            get { return ((ICollection)items).SyncRoot; }
        }
    }
}
