// Plain stand-in for part of the Infragistics.Win library, which can't be had: an appearance of any kind
// can be merged into the resolved appearance of an element. Written from the callers' use.

namespace Infragistics.Win
{
    public abstract partial class AppearanceBase
    {
        // Copies into data the settings that are set and still requested, and clears their flags.
        public abstract void MergeData(ref AppearanceData data, ref AppearancePropFlags requestedProps);
    }
}
