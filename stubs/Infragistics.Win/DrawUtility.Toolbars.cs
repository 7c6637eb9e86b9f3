// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the drawing
// helpers (see Elements.cs), as the toolbar menus ask them: a border style fitted to the element, and
// the background image of an appearance drawn into a rectangle.

using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public static partial class DrawUtility
    {
        // The border style as drawn here: the soft styles are drawn as their plain ones.
        public static UIElementBorderStyle AdjustBorderStyle(UIElementBorderStyle borderStyle, UIElement element)
        {
            if (borderStyle == UIElementBorderStyle.InsetSoft)
                return UIElementBorderStyle.Inset;
            if (borderStyle == UIElementBorderStyle.RaisedSoft)
                return UIElementBorderStyle.Raised;
            return borderStyle;
        }

        // Draws the appearance's background image stretched over the rectangle, clipped to clipRect.
        public static void DrawImageBackground(Graphics graphics, ref AppearanceData appearance, AlphaBlendMode alphaBlendMode, Rectangle rect,
            Control control, Rectangle clipRect, object imageAttributes, bool enabled)
        {
            Image image = appearance.ImageBackground;
            if (image == null || rect.Width <= 0 || rect.Height <= 0)
                return;
            Region clip = graphics.Clip;
            graphics.SetClip(clipRect, System.Drawing.Drawing2D.CombineMode.Intersect);
            if (enabled)
                graphics.DrawImage(image, rect);
            else
                ControlPaint.DrawImageDisabled(graphics, image, rect.X, rect.Y, SystemColors.Control);
            graphics.Clip = clip;
        }
    }
}
