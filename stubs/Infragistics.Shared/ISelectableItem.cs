// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// an item that a control's selection manager can select (a day, an appointment, a note, ...).

namespace Infragistics.Shared
{
    public interface ISelectableItem
    {
        bool IsSelected { get; }

        // False when the item can't be selected at the moment.
        bool IsSelectable { get; }
    }
}
