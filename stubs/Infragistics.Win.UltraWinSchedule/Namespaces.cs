// Stand-in part of the Infragistics.Win.UltraWinSchedule library's assembly: the toolbars namespace,
// which the day view's piece imports but takes nothing from (the schedule part does not reference the
// toolbars part), is declared here with one internal type so that the import resolves.

namespace Infragistics.Win.UltraWinToolbars
{
    internal static class ScheduleNamespaceMarker
    {
    }
}
