// Plain stand-in for part of the Infragistics.Win library, which can't be had: the alpha settings of a
// resolved appearance (border, background and foreground), which the schedule pieces set.

namespace Infragistics.Win
{
    public partial struct AppearanceData
    {
        private Alpha borderAlpha;
        private Alpha backColorAlpha;
        private Alpha foregroundAlpha;

        public Alpha BorderAlpha { get { return borderAlpha; } set { borderAlpha = value; Set(AppearancePropFlags.BorderAlpha); } }
        public Alpha BackColorAlpha { get { return backColorAlpha; } set { backColorAlpha = value; Set(AppearancePropFlags.BackColorAlpha); } }
        public Alpha ForegroundAlpha { get { return foregroundAlpha; } set { foregroundAlpha = value; Set(AppearancePropFlags.ForegroundAlpha); } }
    }
}
