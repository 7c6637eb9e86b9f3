// Plain stand-in for part of the Infragistics.Win library, which can't be had: the short names under
// which the line positioning reads what a line item's offset is measured from (LineItem's own
// LineItemOffsetType values).

namespace Infragistics.Win.FormattedLinkLabel
{
    internal static class LineOffsetType
    {
        internal const LineItem.LineItemOffsetType Top = LineItem.LineItemOffsetType.FromTopBaseLine;
        internal const LineItem.LineItemOffsetType Bottom = LineItem.LineItemOffsetType.FromBottomBaseLine;
    }
}
