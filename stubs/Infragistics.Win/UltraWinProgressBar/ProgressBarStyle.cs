// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// the style of a progress bar, as the status bar's progress panel uses it.

namespace Infragistics.Win.UltraWinProgressBar
{
    public enum ProgressBarStyle
    {
        Default,
        Continuous,
        Segmented,
        SegmentedPartial
    }
}
