// Plain stand-in for part of the Infragistics.Win library, which can't be had: a back colour drawn from a
// given appearance and clipped, as the toolbar menus draw their icon column.

using System.Drawing;

namespace Infragistics.Win
{
    public partial struct UIElementDrawParams
    {
        // Fills rect with the appearance's back colour (a gradient to BackColor2 when it has one), clipped to clipRect.
        public void DrawBackColor(ref AppearanceData appearance, Rectangle rect, Rectangle clipRect, bool clip, System.Drawing.Drawing2D.Blend blend)
        {
            AppearanceData saved = this.AppearanceData;
            this.AppearanceData = appearance;
            Region oldClip = this.Graphics.Clip;
            if (clip)
                this.Graphics.SetClip(clipRect, System.Drawing.Drawing2D.CombineMode.Intersect);
            this.DrawBackColor(rect);
            this.Graphics.Clip = oldClip;
            this.AppearanceData = saved;
        }
    }
}
