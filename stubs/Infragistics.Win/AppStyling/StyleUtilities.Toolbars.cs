// Plain stand-in for part of the Infragistics.Win library, which can't be had: a value resolved from the
// style's and the control's values by the resolution order.

namespace Infragistics.Win.AppStyling
{
    public static partial class StyleUtilities
    {
        // The style's value before the control's when the order puts the style first, else the control's,
        // else the style's when the order puts it after; a value equal to notSetValue is not set, and
        // fallbackValue is taken when neither is.
        public static object CalculateResolvedValue(ResolutionOrder order, object styleValue, object controlValue, object notSetValue, object fallbackValue)
        {
            ResolutionOrderInfo info = new ResolutionOrderInfo(order);
            bool styleSet = styleValue != null && !Equals(styleValue, notSetValue);
            bool controlSet = controlValue != null && !Equals(controlValue, notSetValue);
            if (styleSet && info.UseStyleBefore)
                return styleValue;
            if (controlSet && info.UseControlInfo)
                return controlValue;
            if (styleSet && info.UseStyleAfter)
                return styleValue;
            return fallbackValue;
        }
    }
}
