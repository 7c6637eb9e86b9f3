// Plain stand-in for part of the Infragistics.Win library, which can't be had: how alpha blending is drawn.

namespace Infragistics.Win
{
    public enum AlphaBlendMode
    {
        Default,
        Optimized,
        Standard,
        Disabled
    }
}
