// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// Appearance (colours, gradient, images, alignment and font of an element), FontData,
// and the value-list items that the combo editor holds. Written from the callers' use.
// An appearance can be changed after it was given to its owner; Changed tells the owner to repaint.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public class Appearance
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

        public string Name
        {
            get { return name; }
            set { name = value; OnChanged(); }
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
            if (bold == DefaultableBoolean.Default && string.IsNullOrEmpty(name) && sizeInPoints <= 0)
                return baseFont;
            if (cachedFont != null && cachedBaseFont == baseFont)
                return cachedFont;
            FontStyle style = baseFont.Style;
            if (bold == DefaultableBoolean.True)
                style |= FontStyle.Bold;
            else if (bold == DefaultableBoolean.False)
                style &= ~FontStyle.Bold;
            cachedFont = new Font(string.IsNullOrEmpty(name) ? baseFont.Name : name,
                sizeInPoints > 0 ? sizeInPoints : baseFont.SizeInPoints, style, GraphicsUnit.Point);
            cachedBaseFont = baseFont;
            return cachedFont;
        }
    }

    // An entry of a value list: the value it stands for, and the text it shows.
    public class ValueListItem
    {
        private object dataValue;
        private string displayText;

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

        public string DisplayText
        {
            get { return displayText; }
            set { displayText = value; }
        }

        public override string ToString()
        {
            return displayText ?? string.Empty;
        }
    }

    public class ValueListItemsCollection : IEnumerable<ValueListItem>
    {
        private readonly List<ValueListItem> items = new List<ValueListItem>();

        // Raised when items are added or removed, so that the owning editor can refresh its list.
        public event EventHandler Changed;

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
            ValueListItem item = new ValueListItem(dataValue, dataValue == null ? string.Empty : dataValue.ToString());
            items.Add(item);
            OnChanged();
            return item;
        }

        public void Clear()
        {
            items.Clear();
            OnChanged();
        }

        public int IndexOf(ValueListItem item)
        {
            return items.IndexOf(item);
        }

        private void OnChanged()
        {
            EventHandler handler = Changed;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        public IEnumerator<ValueListItem> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }
}
