// Plain stand-in for part of the Infragistics.Win library, which can't be had: the constraint a custom
// style property's values must meet.

namespace Infragistics.Win.AppStyling.Definitions
{
    public partial class AppStyleProperty
    {
        // The constraint the property's values meet; null when any value of its type will do.
        public ValueConstraint Constraint { get; set; }
    }
}
