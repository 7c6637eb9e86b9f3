// Plain stand-in for part of the Infragistics.Win library, which can't be had: selection of a
// control's items. The control (ISelectionManager) selects, unselects and activates items and keeps the
// pivot item (where a range starts); a selection strategy decides from the keys held what a press on
// an item does: Single selects only it, Extended adds (Ctrl) or selects a range from the pivot (Shift).
// Written from the callers' use.

using Infragistics.Shared;

namespace Infragistics.Win
{
    public partial interface ISelectionManager
    {
        // The strategy for items like this one; null when the item can't be selected.
        ISelectionStrategy GetSelectionStrategy(ISelectableItem item);

        // Selects the item, first clearing the selection when clearExistingSelection is set.
        bool SelectItem(ISelectableItem item, bool clearExistingSelection);

        bool UnselectItem(ISelectableItem item, bool clearExistingSelection);

        // Selects the items from the pivot item to this one.
        bool SelectRange(ISelectableItem item, bool clearExistingSelection);

        // Makes the item the one that has the focus.
        void ActivateItem(ISelectableItem item);

        void SetPivotItem(ISelectableItem item, bool isRangeSelect);

        ISelectableItem GetPivotItem(ISelectableItem item);
    }

    public interface ISelectionStrategy
    {
        bool ProcessKeyBoardItem(ISelectableItem item, bool shift, bool control);

        // forceToggle: Ctrl adds the item to (or takes it from) the selection instead of replacing it.
        bool ProcessKeyBoardItem(ISelectableItem item, bool shift, bool control, bool forceToggle);
    }

    public abstract class SelectionStrategyBase : ISelectionStrategy
    {
        private readonly ISelectionManager manager;

        protected SelectionStrategyBase(ISelectionManager manager)
        {
            this.manager = manager;
        }

        protected ISelectionManager SelectionManager
        {
            get { return manager; }
        }

        public bool ProcessKeyBoardItem(ISelectableItem item, bool shift, bool control)
        {
            return ProcessKeyBoardItem(item, shift, control, false);
        }

        public abstract bool ProcessKeyBoardItem(ISelectableItem item, bool shift, bool control, bool forceToggle);
    }

    // Only one item is selected at a time.
    public class SelectionStrategySingle : SelectionStrategyBase
    {
        public SelectionStrategySingle(ISelectionManager manager) : base(manager)
        {
        }

        public override bool ProcessKeyBoardItem(ISelectableItem item, bool shift, bool control, bool forceToggle)
        {
            if (item == null)
                return false;
            SelectionManager.ActivateItem(item);
            SelectionManager.SetPivotItem(item, false);
            return SelectionManager.SelectItem(item, true);
        }
    }

    // As Single; the item can also be dragged once selected.
    public class SelectionStrategySingleAutoDrag : SelectionStrategySingle
    {
        public SelectionStrategySingleAutoDrag(ISelectionManager manager) : base(manager)
        {
        }
    }

    // Shift selects a range from the pivot item; Ctrl with forceToggle adds or removes the item.
    public class SelectionStrategyExtended : SelectionStrategyBase
    {
        public SelectionStrategyExtended(ISelectionManager manager) : base(manager)
        {
        }

        public override bool ProcessKeyBoardItem(ISelectableItem item, bool shift, bool control, bool forceToggle)
        {
            if (item == null)
                return false;
            SelectionManager.ActivateItem(item);
            if (shift && SelectionManager.GetPivotItem(item) != null)
                return SelectionManager.SelectRange(item, !control);
            SelectionManager.SetPivotItem(item, false);
            if (control && forceToggle)
            {
                if (item.IsSelected)
                    return SelectionManager.UnselectItem(item, false);
                return SelectionManager.SelectItem(item, false);
            }
            return SelectionManager.SelectItem(item, true);
        }
    }

    // Nothing is selected.
    public class SelectionStrategyNone : SelectionStrategyBase
    {
        public SelectionStrategyNone(ISelectionManager manager) : base(manager)
        {
        }

        public override bool ProcessKeyBoardItem(ISelectableItem item, bool shift, bool control, bool forceToggle)
        {
            if (item == null)
                return false;
            SelectionManager.ActivateItem(item);
            return true;
        }
    }
}
