// Plain stand-in for part of the Infragistics.Win library, which can't be had: the small elements the
// pieces build on (image, text, button, adjustable), tool tip items, text measuring and border
// helpers (DrawUtility), and the operating-system themes, which are not used here (XPThemes draws
// nothing, so the elements draw their plain look). Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public interface IToolTipItem
    {
        ToolTipInfo GetToolTipInfo(Point mousePosition, UIElement element, UIElement previousToolTipElement, ToolTipInfo toolTipInfoDefault);
    }

    public class ToolTipInfo
    {
        public string ToolTipText { get; set; }
        public bool DelayUntilMouseHover { get; set; }
    }

    public partial class AdjustableUIElement : UIElement
    {
        private readonly bool supportsLeftRightAdjustments;
        private readonly bool supportsUpDownAdjustments;

        public AdjustableUIElement(UIElement parent, bool supportsLeftRightAdjustments, bool supportsUpDownAdjustments) : base(parent)
        {
            this.supportsLeftRightAdjustments = supportsLeftRightAdjustments;
            this.supportsUpDownAdjustments = supportsUpDownAdjustments;
        }

        public virtual bool Adjustable
        {
            get { return supportsLeftRightAdjustments || supportsUpDownAdjustments; }
        }
    }

    // Draws an image, scaled into the element when Scaled is set.
    public class ImageUIElement : ImageUIElementBase
    {
        private Image image;
        private bool scaled;

        public ImageUIElement(UIElement parent, Image image) : base(parent)
        {
            this.image = image;
        }

        public Image Image
        {
            get { return image; }
            set { image = value; }
        }

        public bool Scaled
        {
            get { return scaled; }
            set { scaled = value; }
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            if (image == null)
                return;
            Rectangle rect = RectInsideBorders;
            if (scaled)
                drawParams.Graphics.DrawImage(image, rect);
            else
                drawParams.Graphics.DrawImage(image, Appearance.Align(rect, image.Size, HAlign.Center, VAlign.Middle));
        }
    }

    // Draws a text in the resolved fore colour and font, aligned in the element.
    public partial class TextUIElement : UIElement
    {
        private string text;

        public TextUIElement(UIElement parent, string text) : base(parent)
        {
            this.text = text;
        }

        public string Text
        {
            get { return text; }
            set { text = value; }
        }

        public HAlign TextHAlign { get; set; }
        public VAlign TextVAlign { get; set; }
        public bool WrapText { get; set; }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            if (string.IsNullOrEmpty(text))
                return;
            TextFormatFlags flags = TextFormatFlags.NoPrefix;
            flags |= TextHAlign == HAlign.Center ? TextFormatFlags.HorizontalCenter : TextHAlign == HAlign.Right ? TextFormatFlags.Right : TextFormatFlags.Left;
            flags |= TextVAlign == VAlign.Top ? TextFormatFlags.Top : TextVAlign == VAlign.Bottom ? TextFormatFlags.Bottom : TextFormatFlags.VerticalCenter;
            flags |= WrapText ? TextFormatFlags.WordBreak : TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis;
            TextRenderer.DrawText(drawParams.Graphics, text, drawParams.Font, RectInsideBorders,
                drawParams.AppearanceData.GetForeColor(Enabled), flags);
        }
    }

    public class ButtonUIElementBase : UIElement
    {
        public ButtonUIElementBase(UIElement parent) : base(parent)
        {
        }

        // The flat command-button look: the highlight colours while the mouse is over or pressing the button.
        public static void ResolveWindowsXPCommandButtonAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps, UIElementButtonState buttonState)
        {
            if (buttonState == UIElementButtonState.Normal)
                return;
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = buttonState == UIElementButtonState.MouseDownAndOver ? SystemColors.ControlDark : SystemColors.ControlLight;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.BorderColor) != 0)
            {
                appData.BorderColor = SystemColors.Highlight;
                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
        }
    }

    public static partial class DrawUtility
    {
        // A graphics object for measuring: the control's, or a screen-compatible one when it has no window yet.
        public static Graphics GetCachedGraphics(Control control)
        {
            if (control != null && control.IsHandleCreated && !control.IsDisposed)
                return control.CreateGraphics();
            return Graphics.FromImage(new Bitmap(1, 1));
        }

        public static void ReleaseCachedGraphics(Graphics graphics)
        {
            if (graphics != null)
                graphics.Dispose();
        }

        // Text is measured and drawn with GDI+ here.
        public static bool UseGDIPlusHelper(GdiDrawStringFlags flags, StringFormat format)
        {
            return true;
        }

        public static GdiDrawStringFlags GetGdiDrawStringFlags(UIElement element)
        {
            return GdiDrawStringFlags.None;
        }

        public static GdiDrawStringFlags GetGdiDrawStringFlags(EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            return GdiDrawStringFlags.None;
        }

        public static GdiDrawStringFlags GetGdiDrawStringFlags(IValueListOwner owner)
        {
            return GdiDrawStringFlags.None;
        }

        public static TextFormatFlags TextFormatFlagsFromStringFormat(StringFormat format)
        {
            TextFormatFlags flags = TextFormatFlags.Default;
            if (format == null)
                return flags;
            if (format.Alignment == StringAlignment.Center) flags |= TextFormatFlags.HorizontalCenter;
            else if (format.Alignment == StringAlignment.Far) flags |= TextFormatFlags.Right;
            if (format.LineAlignment == StringAlignment.Center) flags |= TextFormatFlags.VerticalCenter;
            else if (format.LineAlignment == StringAlignment.Far) flags |= TextFormatFlags.Bottom;
            if ((format.FormatFlags & StringFormatFlags.NoWrap) == 0) flags |= TextFormatFlags.WordBreak;
            if ((format.FormatFlags & StringFormatFlags.NoClip) != 0) flags |= TextFormatFlags.NoClipping;
            if (format.HotkeyPrefix == System.Drawing.Text.HotkeyPrefix.None) flags |= TextFormatFlags.NoPrefix;
            return flags;
        }

        public static SizeF MeasureString(Graphics graphics, string text, Font font, SizeF layoutArea, StringFormat format)
        {
            return graphics.MeasureString(text, font, layoutArea, format);
        }

        public static SizeF MeasureString(Graphics graphics, string text, Font font, GdiDrawStringFlags flags)
        {
            return graphics.MeasureString(text, font);
        }

        public static UIElementBorderWidths CalculateBorderWidths(UIElementBorderStyle borderStyle)
        {
            return CalculateBorderWidths(borderStyle, Border3DSide.All);
        }

        // One pixel on each drawn side for a solid border, two for the three-dimensional ones.
        public static UIElementBorderWidths CalculateBorderWidths(UIElementBorderStyle borderStyle, Border3DSide sides)
        {
            int width;
            switch (borderStyle)
            {
                case UIElementBorderStyle.Solid:
                    width = 1;
                    break;
                case UIElementBorderStyle.Inset:
                case UIElementBorderStyle.Raised:
                    width = 2;
                    break;
                default:
                    width = 0;
                    break;
            }
            UIElementBorderWidths widths = new UIElementBorderWidths();
            if ((sides & Border3DSide.Left) != 0) widths.Left = width;
            if ((sides & Border3DSide.Top) != 0) widths.Top = width;
            if ((sides & Border3DSide.Right) != 0) widths.Right = width;
            if ((sides & Border3DSide.Bottom) != 0) widths.Bottom = width;
            return widths;
        }

        /// <summary>
        /// This stub ignores the button style, button state, element and focus-rectangle arguments
        /// and always gives the one-pixel solid widths on the given sides; in the library the
        /// widths follow the button style.
        /// </summary>
        public static UIElementBorderWidths CalculateButtonBorderWidths(UIElementButtonStyle buttonStyle, UIElementButtonState buttonState,
            Border3DSide sides, UIElement element, bool includeFocusRect)
        {
            return CalculateBorderWidths(UIElementBorderStyle.Solid, sides);
        }
    }

    public static class ThemedHeader
    {
        public enum HeaderItemType
        {
            Normal,
            NormalAlongDivider
        }
    }

    // Operating-system themes are not used here: IsThemeActive is false and the theme parts draw nothing.
    public static class XPThemes
    {
        public static bool IsThemeActive
        {
            get { return false; }
        }

        public static readonly ThemedTreeView TreeView = new ThemedTreeView();
        public static readonly ThemedHeaderPart Header = new ThemedHeaderPart();

        public class ThemedTreeView
        {
            public bool DrawBackground(bool enabled, ref UIElementDrawParams drawParams, Rectangle rect, Rectangle invalidRect)
            {
                return false;
            }
        }

        public class ThemedHeaderPart
        {
            public bool DrawHeaderItem(ThemedHeader.HeaderItemType itemType, ref UIElementDrawParams drawParams, Rectangle rect,
                Rectangle invalidRect, UIElementButtonState state)
            {
                return false;
            }
        }
    }
}
