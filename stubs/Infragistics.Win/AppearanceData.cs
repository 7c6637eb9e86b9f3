// Plain stand-in for part of the Infragistics.Win library, which can't be had: the resolved appearance
// of an element (AppearanceData), the flags that name its properties, and the ids that change
// notifications carry. A property counts as set once it has been given a value; Merge copies the set
// properties that are still requested and clears their flags. Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    [Flags]
    public enum AppearancePropFlags : long
    {
        BackColor = 1L << 0,
        BackColor2 = 1L << 1,
        BackColorAlpha = 1L << 2,
        BackColorDisabled = 1L << 3,
        BackColorDisabled2 = 1L << 4,
        BackGradientAlignment = 1L << 5,
        BackGradientStyle = 1L << 6,
        BackHatchStyle = 1L << 7,
        BorderAlpha = 1L << 8,
        BorderColor = 1L << 9,
        BorderColor3DBase = 1L << 10,
        FontBold = 1L << 11,
        FontItalic = 1L << 12,
        FontName = 1L << 13,
        FontSize = 1L << 14,
        FontStrikeout = 1L << 15,
        FontUnderline = 1L << 16,
        ForeColor = 1L << 17,
        ForeColorDisabled = 1L << 18,
        ForegroundAlpha = 1L << 19,
        Image = 1L << 20,
        ImageAlpha = 1L << 21,
        ImageBackground = 1L << 22,
        ImageBackgroundAlpha = 1L << 23,
        ImageBackgroundDisabled = 1L << 24,
        ImageBackgroundOrigin = 1L << 25,
        ImageBackgroundStretchMargins = 1L << 26,
        ImageBackgroundStyle = 1L << 27,
        ImageHAlign = 1L << 28,
        ImageVAlign = 1L << 29,
        TextHAlign = 1L << 30,
        TextTrimming = 1L << 31,
        TextVAlign = 1L << 32,
        ThemedElementAlpha = 1L << 33,
        Cursor = 1L << 34,
        FontData = FontBold | FontItalic | FontName | FontSize | FontStrikeout | FontUnderline,
        AllRender = (1L << 34) - 1,
        AllRenderAndCursor = AllRender | Cursor,
        BorderColor2 = 1L << 35,
        TextRenderingMode = 1L << 36,
        AllRenderingFlags = AllRender | BorderColor2 | TextRenderingMode,
        ImageBackgroundOrientation = 1L << 37,
        BackColorHatch = 1L << 38,
        AllPlusIcons = AllRenderAndCursor | ImageBackgroundOrientation | BackColorHatch
    }

    // Ids of the appearance properties, as change notifications carry them.
    public enum AppearancePropIds
    {
        Appearance,
        BackColor,
        BorderColor,
        FontData,
        ForeColor,
        Image,
        TextHAlign,
        TextVAlign
    }

    // The font part of an AppearanceData; Default and null/0 mean not set.
    public struct AppearanceFontData
    {
        public string Name;
        public float SizeInPoints;
        public DefaultableBoolean Bold;
        public DefaultableBoolean Italic;
        public DefaultableBoolean Underline;
        public DefaultableBoolean Strikeout;

        // The font flags of the settings that are set.
        public AppearancePropFlags SetFlags
        {
            get
            {
                AppearancePropFlags flags = 0;
                if (!string.IsNullOrEmpty(Name)) flags |= AppearancePropFlags.FontName;
                if (SizeInPoints > 0) flags |= AppearancePropFlags.FontSize;
                if (Bold != DefaultableBoolean.Default) flags |= AppearancePropFlags.FontBold;
                if (Italic != DefaultableBoolean.Default) flags |= AppearancePropFlags.FontItalic;
                if (Underline != DefaultableBoolean.Default) flags |= AppearancePropFlags.FontUnderline;
                if (Strikeout != DefaultableBoolean.Default) flags |= AppearancePropFlags.FontStrikeout;
                return flags;
            }
        }
    }

    public partial struct AppearanceData
    {
        private AppearancePropFlags setFlags;
        private Color backColor, backColor2, foreColor, borderColor;
        private GradientStyle backGradientStyle;
        private GradientAlignment backGradientAlignment;
        private HAlign textHAlign, imageHAlign;
        private VAlign textVAlign, imageVAlign;
        private TextTrimming textTrimming;
        private Alpha themedElementAlpha;
        private Cursor cursor;
        private object image;

        // A field, so that callers can set one font setting in place (appData.FontData.Bold = ...).
        public AppearanceFontData FontData;

        private void Set(AppearancePropFlags flag)
        {
            setFlags |= flag;
        }

        public Color BackColor { get { return backColor; } set { backColor = value; Set(AppearancePropFlags.BackColor); } }
        public Color BackColor2 { get { return backColor2; } set { backColor2 = value; Set(AppearancePropFlags.BackColor2); } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; Set(AppearancePropFlags.ForeColor); } }
        public Color BorderColor { get { return borderColor; } set { borderColor = value; Set(AppearancePropFlags.BorderColor); } }
        public GradientStyle BackGradientStyle { get { return backGradientStyle; } set { backGradientStyle = value; Set(AppearancePropFlags.BackGradientStyle); } }
        public GradientAlignment BackGradientAlignment { get { return backGradientAlignment; } set { backGradientAlignment = value; Set(AppearancePropFlags.BackGradientAlignment); } }
        public HAlign TextHAlign { get { return textHAlign; } set { textHAlign = value; Set(AppearancePropFlags.TextHAlign); } }
        public VAlign TextVAlign { get { return textVAlign; } set { textVAlign = value; Set(AppearancePropFlags.TextVAlign); } }
        public HAlign ImageHAlign { get { return imageHAlign; } set { imageHAlign = value; Set(AppearancePropFlags.ImageHAlign); } }
        public VAlign ImageVAlign { get { return imageVAlign; } set { imageVAlign = value; Set(AppearancePropFlags.ImageVAlign); } }
        public TextTrimming TextTrimming { get { return textTrimming; } set { textTrimming = value; Set(AppearancePropFlags.TextTrimming); } }
        public Alpha ThemedElementAlpha { get { return themedElementAlpha; } set { themedElementAlpha = value; Set(AppearancePropFlags.ThemedElementAlpha); } }
        public Cursor Cursor { get { return cursor; } set { cursor = value; Set(AppearancePropFlags.Cursor); } }
        // An Image, or an Integer index into the owner's image list.
        public object Image { get { return image; } set { image = value; Set(AppearancePropFlags.Image); } }

        public bool HasFontData
        {
            get { return FontData.SetFlags != 0; }
        }

        // The flags of every property that has been set, the font settings included.
        public AppearancePropFlags NonDefaultSettings
        {
            get { return setFlags | FontData.SetFlags; }
        }

        public bool HasPropertyBeenSet(AppearancePropFlags flag)
        {
            return (NonDefaultSettings & flag) != 0;
        }

        public Color GetForeColor(bool enabled)
        {
            if (!enabled)
                return SystemColors.GrayText;
            return foreColor.IsEmpty ? SystemColors.ControlText : foreColor;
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

        // baseFont with the font settings applied; null when none differs from baseFont (the caller disposes a new font).
        public Font CreateFont(Font baseFont)
        {
            if (baseFont == null || !HasFontData)
                return null;
            FontStyle style = baseFont.Style;
            style = Apply(style, FontData.Bold, FontStyle.Bold);
            style = Apply(style, FontData.Italic, FontStyle.Italic);
            style = Apply(style, FontData.Underline, FontStyle.Underline);
            style = Apply(style, FontData.Strikeout, FontStyle.Strikeout);
            string name = string.IsNullOrEmpty(FontData.Name) ? baseFont.Name : FontData.Name;
            float size = FontData.SizeInPoints > 0 ? FontData.SizeInPoints : baseFont.SizeInPoints;
            if (style == baseFont.Style && name == baseFont.Name && size == baseFont.SizeInPoints)
                return null;
            return new Font(name, size, style, GraphicsUnit.Point);
        }

        private static FontStyle Apply(FontStyle style, DefaultableBoolean setting, FontStyle flag)
        {
            if (setting == DefaultableBoolean.True)
                return style | flag;
            if (setting == DefaultableBoolean.False)
                return style & ~flag;
            return style;
        }

        // Copies into target each property that source has set and that is still requested, and clears its flag.
        public static void Merge(ref AppearanceData target, ref AppearanceData source, ref AppearancePropFlags requested)
        {
            // In this stub, the alpha settings, BorderColor3DBase and ImageBackground still count
            // as set, so their requested flags are cleared here, but the lines below never copy
            // them into target; the Infragistics merge copies every set property that is still
            // requested.
            AppearancePropFlags take = source.NonDefaultSettings & requested;
            if (take == 0)
                return;
            if ((take & AppearancePropFlags.BackColor) != 0) target.BackColor = source.backColor;
            if ((take & AppearancePropFlags.BackColor2) != 0) target.BackColor2 = source.backColor2;
            if ((take & AppearancePropFlags.ForeColor) != 0) target.ForeColor = source.foreColor;
            if ((take & AppearancePropFlags.BorderColor) != 0) target.BorderColor = source.borderColor;
            if ((take & AppearancePropFlags.BackGradientStyle) != 0) target.BackGradientStyle = source.backGradientStyle;
            if ((take & AppearancePropFlags.BackGradientAlignment) != 0) target.BackGradientAlignment = source.backGradientAlignment;
            if ((take & AppearancePropFlags.TextHAlign) != 0) target.TextHAlign = source.textHAlign;
            if ((take & AppearancePropFlags.TextVAlign) != 0) target.TextVAlign = source.textVAlign;
            if ((take & AppearancePropFlags.ImageHAlign) != 0) target.ImageHAlign = source.imageHAlign;
            if ((take & AppearancePropFlags.ImageVAlign) != 0) target.ImageVAlign = source.imageVAlign;
            if ((take & AppearancePropFlags.TextTrimming) != 0) target.TextTrimming = source.textTrimming;
            if ((take & AppearancePropFlags.ThemedElementAlpha) != 0) target.ThemedElementAlpha = source.themedElementAlpha;
            if ((take & AppearancePropFlags.Cursor) != 0) target.Cursor = source.cursor;
            if ((take & AppearancePropFlags.Image) != 0) target.Image = source.image;
            if ((take & AppearancePropFlags.FontName) != 0) target.FontData.Name = source.FontData.Name;
            if ((take & AppearancePropFlags.FontSize) != 0) target.FontData.SizeInPoints = source.FontData.SizeInPoints;
            if ((take & AppearancePropFlags.FontBold) != 0) target.FontData.Bold = source.FontData.Bold;
            if ((take & AppearancePropFlags.FontItalic) != 0) target.FontData.Italic = source.FontData.Italic;
            if ((take & AppearancePropFlags.FontUnderline) != 0) target.FontData.Underline = source.FontData.Underline;
            if ((take & AppearancePropFlags.FontStrikeout) != 0) target.FontData.Strikeout = source.FontData.Strikeout;
            requested &= ~take;
        }
    }
}
