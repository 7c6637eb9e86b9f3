// Plain stand-in for part of the Infragistics.Win library, which can't be had: a constraint on the values
// of a style property. The callers only pass it on, so it has no members here.

namespace Infragistics.Win
{
    public class ValueConstraint
    {
    }
}
