// Plain stand-in for part of the Infragistics.Win library, which can't be had: the value list (items
// that pair a data value with a text) and what its drop-down list (the piece's own ValueListDropDown)
// needs around it: the owner that hosts it, the most-recently-used list, the resolved item appearance,
// the scrolling of the list rows and the drop-down manager that shows it in a pop-up window below the
// owner's edit area. Written from the callers' use.

using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win
{
    // The control that shows a value list and drops it down.
    public interface IValueListOwner
    {
        Control Control { get; }
        IUltraControl UltraControl { get; }
        ImageList ImageList { get; }
        ScrollBarLook ScrollBarLook { get; }
        void OnCloseUp();
        // Resolves the requested properties of the list's look.
        void ResolveValueListAppearance(ref AppearanceData appData, AppearancePropFlags requestedProps);
    }

    // Finds items by text or by data value; index is where the search starts and receives the item found.
    public interface IValueList
    {
        object GetValue(string text, ref int index);
        string GetText(object dataValue, ref int index);
    }

    public interface IMRUListProvider
    {
        bool SupportsMRUList { get; }
        int MaxItems { get; }
        ArrayList MRUList { get; }
    }

    public class ValueListChangedEventArgs : EventArgs
    {
        private readonly ValueListChangeType changeType;
        private readonly ValueListItem valueListItem;

        public ValueListChangedEventArgs(ValueListChangeType changeType, ValueListItem valueListItem)
        {
            this.changeType = changeType;
            this.valueListItem = valueListItem;
        }

        public ValueListChangeType ChangeType { get { return changeType; } }
        public ValueListItem ValueListItem { get { return valueListItem; } }
    }

    public delegate void ValueListChangedEventHandler(object sender, ValueListChangedEventArgs e);

    // Drawing of an item by the host; DoDefaultDrawing false means the host has drawn it.
    public class DrawValueListItemEventArgs : EventArgs
    {
        public DrawValueListItemEventArgs(DrawItemEventArgs drawItemEventArgs, ValueListItem valueListItem, AppearanceData appearance)
        {
            DrawItemEventArgs = drawItemEventArgs;
            ValueListItem = valueListItem;
            Appearance = appearance;
            DoDefaultDrawing = true;
        }

        public DrawItemEventArgs DrawItemEventArgs { get; private set; }
        public ValueListItem ValueListItem { get; private set; }
        public AppearanceData Appearance { get; private set; }
        public bool DoDefaultDrawing { get; set; }
    }

    // Measuring of an item by the host; DoDefaultMeasuring false means the host's size is taken.
    public class MeasureValueListItemEventArgs : EventArgs
    {
        public MeasureValueListItemEventArgs(MeasureItemEventArgs measureItemEventArgs, ValueListItem valueListItem, AppearanceData appearance)
        {
            MeasureItemEventArgs = measureItemEventArgs;
            ValueListItem = valueListItem;
            Appearance = appearance;
            DoDefaultMeasuring = true;
        }

        public MeasureItemEventArgs MeasureItemEventArgs { get; private set; }
        public ValueListItem ValueListItem { get; private set; }
        public AppearanceData Appearance { get; private set; }
        public bool DoDefaultMeasuring { get; set; }
    }

    public class ValueList : KeyedSubObjectBase, IValueList
    {
        private readonly ValueListItemsCollection valueListItems;
        private IValueListOwner owner;
        private ValueListDropDown dropDown;
        private ValueListItemMetrics itemMetrics;
        private readonly Appearance appearance = new Appearance();
        private ValueListDisplayStyle displayStyle = ValueListDisplayStyle.Default;

        public ValueList() : this(null)
        {
        }

        public ValueList(IValueListOwner owner)
        {
            this.owner = owner;
            valueListItems = new ValueListItemsCollection(this);
            valueListItems.ListChanged += delegate(object sender, ValueListChangedEventArgs e)
            {
                if (itemMetrics != null)
                    itemMetrics.OnValueListItemsCollectionContentsChanged(sender, e);
            };
            MaxDropDownItems = 8;
            DropDownListWidth = -1;
            ScaleItemImage = ScaleImage.OnlyWhenNeeded;
            DrawMode = DrawMode.Normal;
        }

        public IValueListOwner Owner
        {
            get { return owner; }
            set { owner = value; }
        }

        public ValueListItemsCollection ValueListItems
        {
            get { return valueListItems; }
        }

        public ValueListDisplayStyle DisplayStyle
        {
            get { return displayStyle; }
            set
            {
                displayStyle = value;
                if (itemMetrics != null)
                    itemMetrics.OnValueListPropertyChanged(new PropChangeInfo(this, ValueListPropIds.DisplayStyle, null));
            }
        }

        // Pictures are shown unless only the text is.
        public bool DisplayPicture
        {
            get { return displayStyle != ValueListDisplayStyle.DisplayText; }
        }

        public int MaxDropDownItems { get; set; }
        public int ItemHeight { get; set; }
        // Positive: that width; 0: the edit area's width; negative: as wide as the widest item.
        public int DropDownListWidth { get; set; }
        public int DropDownListMinWidth { get; set; }
        public DropDownListAlignment DropDownListAlignment { get; set; }
        public ScaleImage ScaleItemImage { get; set; }
        public DrawMode DrawMode { get; set; }
        public IMRUListProvider MRUListProvider { get; set; }

        internal ValueListItemMetrics ItemMetrics
        {
            get
            {
                if (itemMetrics == null)
                    itemMetrics = new ValueListItemMetrics(this);
                return itemMetrics;
            }
        }

        internal bool HasDropDownControlBeenCreated
        {
            get { return dropDown != null; }
        }

        internal ValueListDropDown DropDown
        {
            get
            {
                if (dropDown == null)
                    dropDown = new ValueListDropDownUnsafe(this);
                return dropDown;
            }
        }

        // The appearance of an item (or of the list, for a null item): the item's own settings, then the
        // list's, then what the owner resolves.
        internal static AppearanceData GetResolvedAppearance(ValueListItem valueListItem, ValueList valueList, AppearancePropFlags requestedProps)
        {
            AppearanceData appData = new AppearanceData();
            if (valueListItem != null && valueListItem.HasAppearance)
                valueListItem.Appearance.MergeData(ref appData, ref requestedProps);
            if (valueList != null)
            {
                valueList.appearance.MergeData(ref appData, ref requestedProps);
                if (valueList.owner != null && requestedProps != 0)
                {
                    AppearanceData ownerData = new AppearanceData();
                    valueList.owner.ResolveValueListAppearance(ref ownerData, requestedProps);
                    AppearanceData.Merge(ref appData, ref ownerData, ref requestedProps);
                }
            }
            return appData;
        }

        internal void ProcessSelectedIndexChanged(int index, bool fromCode)
        {
        }

        internal void ProcessSelectionChangeCommitted()
        {
        }

        internal void FireDrawValueListItem(DrawValueListItemEventArgs e)
        {
        }

        internal void FireMeasureValueListItem(MeasureValueListItemEventArgs e)
        {
        }

        // The data value of the first item (from index on, then from the start) whose text is text.
        public object GetValue(string text, ref int index)
        {
            int found = Find(delegate(ValueListItem item) { return string.Equals(item.DisplayString, text, StringComparison.CurrentCultureIgnoreCase); }, index);
            if (found < 0)
                return null;
            index = found;
            return valueListItems[found].DataValue;
        }

        // The text of the first item (from index on, then from the start) whose data value is dataValue.
        public string GetText(object dataValue, ref int index)
        {
            int found = Find(delegate(ValueListItem item) { return Equals(item.DataValue, dataValue); }, index);
            if (found < 0)
                return null;
            index = found;
            return valueListItems[found].DisplayString;
        }

        private int Find(Predicate<ValueListItem> match, int start)
        {
            int count = valueListItems.Count;
            if (start >= 0 && start < count && match(valueListItems[start]))
                return start;
            for (int i = 0; i < count; i++)
            {
                if (match(valueListItems[i]))
                    return i;
            }
            return -1;
        }

        protected override void OnDispose()
        {
            if (dropDown != null)
            {
                dropDown.Dispose();
                dropDown = null;
            }
        }
    }

    // The vertical scrolling of a drop-down list: which row is at the top, whether a scroll bar is
    // needed, wheel scrolling and scrolling while the mouse is dragged above or below the list.
    internal class ValueListDropDownScrollManager : IDisposable
    {
        private readonly ValueListDropDown dropDown;
        private int scrollPosition;
        private ScrollBarInfo vScrollBarInfo;
        private Timer dragTimer;
        private int dragDirection;

        internal ValueListDropDownScrollManager(ValueListDropDown dropDown)
        {
            this.dropDown = dropDown;
        }

        // Set when the rows changed; the scroll bar range is brought level on next use.
        internal bool IsDirty { get; set; }

        internal ScrollBarLook ScrollBarLook { get; set; }

        internal int ScrollPosition
        {
            get { return scrollPosition; }
        }

        private int RowCount
        {
            get { return dropDown.Items.Count; }
        }

        private Size RowSize(int index)
        {
            return dropDown.ValueList.ItemMetrics.GetItemSize(dropDown.Items[index]);
        }

        // The rows (from the last one up) that fit in the list's height.
        private int VisibleRowsFromBottom
        {
            get
            {
                int height = dropDown.UIElement.RectInsideBorders.Height;
                int sum = 0, rows = 0;
                for (int i = RowCount - 1; i >= 0; i--)
                {
                    sum += RowSize(i).Height;
                    if (sum > height)
                        break;
                    rows++;
                }
                return Math.Max(1, rows);
            }
        }

        private int MaxScrollPosition
        {
            get { return Math.Max(0, RowCount - VisibleRowsFromBottom); }
        }

        // Puts the row at index at the top, as far as the rows below it fill the list.
        internal void SetScrollPosition(int index)
        {
            int newPosition = Math.Max(0, Math.Min(index, MaxScrollPosition));
            if (newPosition == scrollPosition && !IsDirty)
                return;
            scrollPosition = newPosition;
            SyncScrollBar();
            if (dropDown.IsHandleCreated)
                dropDown.UIElement.DirtyChildElements();
        }

        internal bool NeedsVerticalScrollbar(int height)
        {
            return ScrollExtent.Height > height;
        }

        // The widest row and the height of all rows (with the separator after the recently used ones).
        internal Size ScrollExtent
        {
            get
            {
                int width = 0, height = 0;
                for (int i = 0; i < RowCount; i++)
                {
                    Size size = RowSize(i);
                    width = Math.Max(width, size.Width);
                    height += size.Height;
                }
                if (dropDown.HasMRUItems)
                    height += ValueListDropDownMRUSeparatorUIElement.defaultHeight;
                return new Size(width, height);
            }
        }

        internal ScrollBarInfo VScrollBarInfo
        {
            get
            {
                if (vScrollBarInfo == null)
                {
                    vScrollBarInfo = new ScrollBarInfo(dropDown, Orientation.Vertical, ScrollBarLook);
                    vScrollBarInfo.Scroll += delegate(object sender, ScrollEventArgs e) { SetScrollPosition(e.NewValue); };
                }
                SyncScrollBar();
                return vScrollBarInfo;
            }
        }

        private void SyncScrollBar()
        {
            IsDirty = false;
            if (vScrollBarInfo == null)
                return;
            int visible = VisibleRowsFromBottom;
            vScrollBarInfo.Minimum = 0;
            vScrollBarInfo.Maximum = Math.Max(0, RowCount - 1);
            vScrollBarInfo.LargeChange = visible;
            vScrollBarInfo.SmallChange = 1;
            vScrollBarInfo.Value = scrollPosition;
        }

        // Wheel scrolling: three rows a notch.
        internal void DoDragScroll(MouseEventArgs e)
        {
            if (e.Delta == 0)
                return;
            int notches = e.Delta / 120;
            if (notches == 0)
                notches = e.Delta > 0 ? 1 : -1;
            SetScrollPosition(scrollPosition - notches * 3);
        }

        // While the mouse is dragged outside the list, a timer scrolls a row towards it; direction 0 stops the scrolling.
        internal void OnDragScrollPositionChanged(int deltaFromExtremity, int direction)
        {
            dragDirection = direction;
            if (direction == 0)
                return;
            if (dragTimer == null)
            {
                dragTimer = new Timer();
                dragTimer.Tick += delegate
                {
                    if (dragDirection != 0)
                        SetScrollPosition(scrollPosition + dragDirection);
                };
            }
            dragTimer.Interval = Math.Max(20, 150 - 4 * deltaFromExtremity);
            dragTimer.Enabled = true;
        }

        internal void KillDragScrollTimer(bool disposing)
        {
            dragDirection = 0;
            if (dragTimer != null)
            {
                dragTimer.Enabled = false;
                if (disposing)
                {
                    dragTimer.Dispose();
                    dragTimer = null;
                }
            }
        }

        public void Dispose()
        {
            KillDragScrollTimer(true);
            if (vScrollBarInfo != null)
                vScrollBarInfo.Dispose();
        }
    }

    // Shows a drop-down control in a pop-up window, one for each owner control.
    public static class DropDownManager
    {
        private class PopupForm : Form
        {
            internal Control DropDownControl;
            internal EventHandler CloseUp;
            internal MouseEventHandler OutsideClick;

            internal PopupForm()
            {
                FormBorderStyle = FormBorderStyle.None;
                ShowInTaskbar = false;
                StartPosition = FormStartPosition.Manual;
                TopMost = true;
            }

            protected override bool ShowWithoutActivation
            {
                get { return true; }
            }
        }

        private static readonly Hashtable popups = new Hashtable();

        // Shows dropDownControl at location (screen coordinates) with the given size below editRect.
        public static void DropDown(Control owner, Control dropDownControl, Control focusControl, EventHandler closeUp,
            Rectangle editRect, Size size, Point location, bool preventFocus)
        {
            CloseDropDown(owner);
            PopupForm popup = new PopupForm();
            popup.DropDownControl = dropDownControl;
            popup.CloseUp = closeUp;
            popup.Bounds = new Rectangle(location, size);
            dropDownControl.Parent = popup;
            dropDownControl.Visible = true;
            dropDownControl.Bounds = new Rectangle(Point.Empty, size);
            popups[owner] = popup;
            // A press outside the list (which has the mouse captured) closes it.
            popup.OutsideClick = delegate(object sender, MouseEventArgs e)
            {
                if (!dropDownControl.ClientRectangle.Contains(e.Location))
                    CloseDropDown(owner);
            };
            dropDownControl.MouseDown += popup.OutsideClick;
            Form ownerForm = owner.FindForm();
            if (ownerForm != null)
                popup.Show(ownerForm);
            else
                popup.Show();
            popup.Bounds = new Rectangle(location, size);
        }

        public static bool IsDroppedDown(Control owner)
        {
            PopupForm popup = owner != null ? popups[owner] as PopupForm : null;
            return popup != null && popup.Visible;
        }

        // Closes the pop-up of the owner (the drop-down control goes back to the owner) and raises its close-up handler.
        public static void CloseDropDown(Control owner)
        {
            PopupForm popup = owner != null ? popups[owner] as PopupForm : null;
            if (popup == null)
                return;
            popups.Remove(owner);
            popup.Hide();
            if (popup.DropDownControl != null && !popup.DropDownControl.IsDisposed)
            {
                popup.DropDownControl.MouseDown -= popup.OutsideClick;
                popup.DropDownControl.Visible = false;
                popup.DropDownControl.Parent = owner;
            }
            EventHandler closeUp = popup.CloseUp;
            popup.Dispose();
            if (closeUp != null)
                closeUp(owner, EventArgs.Empty);
        }
    }
}
