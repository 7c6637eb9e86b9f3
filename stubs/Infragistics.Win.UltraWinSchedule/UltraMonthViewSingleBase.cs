// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// base of the month and week views. It keeps the settings the day elements lay out by (which
// activities show, time display, paddings, the visible days of the week), the vertical scroll bar and
// the week-by-week scroll position, the owners shown side by side when activities are grouped by
// owner, and the activity tool tip; it raises the scroll events and adds and removes activities.

using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinSchedule
{
    public abstract class UltraMonthViewSingleBase : UltraScheduleControlBase
    {
        // The room between the owners' columns, and the padding the headers get under 20 pixels.
        public const int INTER_OWNER_HORIZONTAL_SPACING = 4;
        protected const int headerPadding = 4;

        // The licence the control was validated with; null when none could be had.
        protected UltraLicense license;

        internal ScheduleScrollBar vScrollBar;
        internal int lastScrollValue;
        internal bool scrollActionCanceled;
        internal bool isDraggingScrollThumb;
        internal bool isDraggingActivity;
        internal bool sendAccessibilityReorderEventOnPaint;
        internal DateTime previousActiveDay = DateTime.Today;
        internal ScheduleToolTip scrollTip;
        internal ScheduleToolTip toolTip;

        private DateTime firstScrollDate;
        private bool scrollbarInitialized;
        private int scrollChangeSmall = 1;
        private ActivityDisplayStyleEnum activityDisplayStyle = ActivityDisplayStyleEnum.All;
        private TimeDisplayStyleEnum timeDisplayStyle = TimeDisplayStyleEnum.Time12Hour;
        private DayDisplayStyleEnum dayDisplayStyle = DayDisplayStyleEnum.Auto;
        private bool appointmentEndTimeVisible;
        private bool hideMoreActivityIndicator;
        private bool autoAppointmentDialog = true;
        private UIElementBorderStyle borderStyleDay = UIElementBorderStyle.Default;
        private UIElementBorderStyle borderStyle = UIElementBorderStyle.Solid;
        private OwnerDisplayStyle ownerDisplayStyle = OwnerDisplayStyle.Merged;
        private OwnerNavigationStyle ownerNavigationStyle = OwnerNavigationStyle.Scrollbar;
        private int visibleOwnerCount = 3;
        private Owner activeOwner;
        private readonly ScrollBarInfo horizontalScrollbar;
        private UltraMonthViewSingleEventManager eventManager;

        protected UltraMonthViewSingleBase()
        {
            vScrollBar = new ScheduleScrollBar(this);
            horizontalScrollbar = new ScrollBarInfo(this, Orientation.Horizontal, null);
            horizontalScrollbar.Scroll += delegate { DirtyControlChildElements(true); };
            scrollTip = new ScheduleToolTip(this);
            toolTip = new ScheduleToolTip(this);
        }

        #region Settings

        public UltraMonthViewSingleEventManager EventManager
        {
            get
            {
                if (eventManager == null)
                    eventManager = new UltraMonthViewSingleEventManager(this);
                return eventManager;
            }
        }

        public ActivityDisplayStyleEnum ActivityDisplayStyle
        {
            get { return activityDisplayStyle; }
            set { activityDisplayStyle = value; DirtyControlChildElements(true); }
        }

        public TimeDisplayStyleEnum TimeDisplayStyle
        {
            get { return timeDisplayStyle; }
            set { timeDisplayStyle = value; DirtyControlChildElements(true); }
        }

        public DayDisplayStyleEnum DayDisplayStyle
        {
            get { return dayDisplayStyle; }
            set { dayDisplayStyle = value; DirtyControlChildElements(true); }
        }

        public bool AppointmentEndTimeVisible
        {
            get { return appointmentEndTimeVisible; }
            set { appointmentEndTimeVisible = value; DirtyControlChildElements(true); }
        }

        public bool HideMoreActivityIndicator
        {
            get { return hideMoreActivityIndicator; }
            set { hideMoreActivityIndicator = value; DirtyControlChildElements(true); }
        }

        public bool AutoAppointmentDialog
        {
            get { return autoAppointmentDialog; }
            set { autoAppointmentDialog = value; }
        }

        public bool ShouldDisplayAppointmentTooltips
        {
            get { return true; }
        }

        public UIElementBorderStyle BorderStyle
        {
            get { return borderStyle; }
            set { borderStyle = value; DirtyControlChildElements(true); }
        }

        // The days' border: the property, else solid lines.
        public UIElementBorderStyle BorderStyleDayResolved
        {
            get { return borderStyleDay != UIElementBorderStyle.Default ? borderStyleDay : UIElementBorderStyle.Solid; }
        }

        internal virtual MonthViewSingleBaseBorderStyleCache BorderStyleCache
        {
            get { return null; }
        }

        public int DayNumberHeightPadding
        {
            get { return 2; }
        }

        public int AppointmentPadding
        {
            get { return 2; }
        }

        public int GetDefaultPaddingConst()
        {
            return 2;
        }

        public int GetInterActivityPaddingConst()
        {
            return 1;
        }

        public int GetDayNumberBorderPaddingConst()
        {
            return 1;
        }

        public int GetClockImageSizeConst()
        {
            return 11;
        }

        // An activity's row: a line of the control's font with the padding above and below.
        public int GetAppointmentRectHeight(Appointment appointment)
        {
            return MeasureString("Wj", this).Height + AppointmentPadding * 2;
        }

        public int GetHolidayRectHeight(Holiday holiday)
        {
            return MeasureString("Wj", this).Height + AppointmentPadding * 2;
        }

        public int GetNoteRectHeight(Note note)
        {
            return MeasureString("Wj", this).Height + AppointmentPadding * 2;
        }

        // Activities show on the days that can be used.
        public bool DisplayActivityInDay(DateTime date)
        {
            return CalendarInfo.IsDateEnabled(date);
        }

        public bool DisplayDayNumber(DateTime date)
        {
            return true;
        }

        public bool IsDayActive(DateTime date)
        {
            return CalendarInfo.ActiveDay.Date == date.Date;
        }

        public virtual Day FirstVisibleDay
        {
            get { return null; }
        }

        #endregion

        #region Visible days of the week

        public bool IsDayOfWeekVisible(DayOfWeekEnum day)
        {
            return CalendarInfo.DaysOfWeek[day].Visible;
        }

        // The first visible day of the week, from the calendar's first day of the week on; null when none is.
        public DayOfWeek GetFirstVisibleDay()
        {
            int first = (int)CalendarInfo.FirstDayOfWeekResolved;
            for (int i = 0; i < 7; i++)
            {
                DayOfWeek day = CalendarInfo.DaysOfWeek[(DayOfWeekEnum)((first + i) % 7)];
                if (day.Visible)
                    return day;
            }
            return null;
        }

        // The next visible day of the week after the one given; null when none is.
        public DayOfWeek GetNextVisibleDay(DayOfWeekEnum day)
        {
            for (int i = 1; i <= 7; i++)
            {
                DayOfWeek next = CalendarInfo.DaysOfWeek[(DayOfWeekEnum)(((int)day + i) % 7)];
                if (next.Visible)
                    return next;
            }
            return null;
        }

        // The next date after the one given whose day of the week is visible.
        public DateTime GetNextVisibleDay(DateTime date)
        {
            for (int i = 1; i <= 7; i++)
            {
                DateTime next = date.AddDays(i);
                if (CalendarInfo.DaysOfWeek[next.DayOfWeek].Visible)
                    return next;
            }
            return date.AddDays(1);
        }

        public DateTime GetPreviousVisibleDay(DateTime date)
        {
            for (int i = 1; i <= 7; i++)
            {
                DateTime previous = date.AddDays(-i);
                if (CalendarInfo.DaysOfWeek[previous.DayOfWeek].Visible)
                    return previous;
            }
            return date.AddDays(-1);
        }

        #endregion

        #region Appearance (the views resolve these)

        protected internal virtual void ResolveDayOfWeekHeaderAppearance(ref DayOfWeek dayOfWeek, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
        }

        protected internal virtual void ResolveDayAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps, Owner owner)
        {
            AppearanceData defaults = new AppearanceData();
            defaults.BackColor = SystemColors.Window;
            defaults.ForeColor = SystemColors.WindowText;
            defaults.BorderColor = SystemColors.ControlText;
            CalendarLook.ResolveDayAppearance(ScheduleControlRole, date, ref appData, ref requestedProps, false, IsDayActive(date), false, false,
                CalendarInfo, ref defaults, owner);
            ResolveRemainingFontSettings(ref appData, ref requestedProps);
        }

        protected internal virtual void ResolveDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
        }

        protected internal virtual void ResolveSelectedDayAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
        }

        protected internal virtual void ResolveSelectedDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
        }

        // An owner's header: the calendar look's owner header appearance, then the control's colours.
        public void ResolveOwnerHeaderAppearance(Owner owner, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (CalendarLook.HasOwnerHeaderAppearance)
                CalendarLook.OwnerHeaderAppearance.MergeData(ref appData, ref requestedProps);
            if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appData.BackColor = SystemColors.Control;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            ResolveControlAppearanceHelper(ref appData, ref requestedProps, ComponentRole);
        }

        protected internal virtual Rectangle GetGenericDayOfWeekHeaderRect()
        {
            return Rectangle.Empty;
        }

        protected internal virtual int GetRequiredDayOfWeekHeaderHeight()
        {
            return 0;
        }

        protected internal virtual int GetPreWeekAreaWidth()
        {
            return 0;
        }

        #endregion

        #region Hit testing (the views answer these)

        public virtual Day GetDayFromPoint(int x, int y)
        {
            return null;
        }

        public virtual Week GetWeekFromPoint(int x, int y)
        {
            return null;
        }

        public virtual Appointment GetAppointmentFromPoint(int x, int y)
        {
            return null;
        }

        public virtual Holiday GetHolidayFromPoint(int x, int y)
        {
            return null;
        }

        public virtual Note GetNoteFromPoint(int x, int y)
        {
            return null;
        }

        public virtual DayOfWeek GetDayOfWeekFromPoint(int x, int y)
        {
            return null;
        }

        protected virtual UIElement GetAppointmentTimeFromPoint(int x, int y)
        {
            return null;
        }

        protected virtual UIElement GetUIElementFromAppointment(Appointment appointment)
        {
            return null;
        }

        protected virtual UIElement GetUIElementFromHoliday(Holiday holiday)
        {
            return null;
        }

        protected virtual UIElement GetUIElementFromNote(Note note)
        {
            return null;
        }

        protected internal virtual bool IsKeyMapped(Keys keyData)
        {
            return false;
        }

        // The accessible object of the part of a multi-day activity on a day (the month view's own objects).
        internal AccessibleObject CreateAccessibilityInstance(object activityElement, object dayElement)
        {
            UltraMonthViewSingle monthView = this as UltraMonthViewSingle;
            return monthView != null ? monthView.CreateAccessibilityInstance(new object[] { activityElement, dayElement }) : null;
        }

        // A key the month view maps to actions performs them (PerformKeyAction) in the control's state.
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            UltraMonthViewSingle monthView = this as UltraMonthViewSingle;
            if (monthView == null || e.Handled)
                return;
            foreach (UltraMonthViewSingleAction action in monthView.KeyActionMappings.GetActions(e.KeyData, (long)monthView.CurrentState))
            {
                if (monthView.PerformKeyAction(action, e.Shift, e.Control))
                {
                    e.Handled = true;
                    break;
                }
            }
        }

        #endregion

        #region Owners

        public OwnerDisplayStyle OwnerDisplayStyle
        {
            get { return ownerDisplayStyle; }
            set { ownerDisplayStyle = value; DirtyControlChildElements(true); }
        }

        public OwnerNavigationStyle OwnerNavigationStyle
        {
            get { return ownerNavigationStyle; }
            set { ownerNavigationStyle = value; DirtyControlChildElements(true); }
        }

        // The owners shown at once: VisibleOwnerCount, or fewer when the calendar has fewer.
        public int VisibleOwnerCountResolved
        {
            get
            {
                if (!IsAppointmentGroupingInEffect)
                    return 1;
                return Math.Max(1, Math.Min(visibleOwnerCount, CalendarInfo.VisibleOwners.Count));
            }
        }

        // Activities are shown apart by owner when the style is Separate and the calendar has owners.
        public bool IsAppointmentGroupingInEffect
        {
            get { return ownerDisplayStyle == OwnerDisplayStyle.Separate && CalendarInfo.Owners.Count > 0; }
        }

        public Owner ActiveOwner
        {
            get
            {
                if (activeOwner == null && CalendarInfo.VisibleOwners.Count > 0)
                    activeOwner = CalendarInfo.VisibleOwners[0];
                return activeOwner;
            }
            set { activeOwner = value; DirtyControlChildElements(true); }
        }

        // The owners in view, from the horizontal scroll position on.
        public Owner[] GetOwnersInView()
        {
            VisibleOwnersCollection owners = CalendarInfo.VisibleOwners;
            int count = VisibleOwnerCountResolved;
            Owner[] result = new Owner[count];
            for (int i = 0; i < count; i++)
            {
                int index = HorizontalScrollPos + i;
                result[i] = index < owners.Count ? owners[index] : null;
            }
            return result;
        }

        public Owner GetOwnerFromPoint(int x, int y)
        {
            for (UIElement element = ControlUIElement.ElementFromPoint(new Point(x, y)); element != null; element = element.Parent)
            {
                Owner owner = element.PrimaryContext as Owner;
                if (owner != null)
                    return owner;
            }
            return null;
        }

        public bool ShowOwnerHeaderResolved
        {
            get { return IsAppointmentGroupingInEffect; }
        }

        public int OwnerHeaderHeight
        {
            get { return MeasureString("Wj", this).Height + headerPadding; }
        }

        // The width of the owner column at index: the room left shared equally.
        public int GetOwnerColumnWidth(int index)
        {
            int count = VisibleOwnerCountResolved;
            int room = ClientSize.Width - SystemInformation.VerticalScrollBarWidth - (count - 1) * INTER_OWNER_HORIZONTAL_SPACING;
            return Math.Max(0, room / count);
        }

        public bool ShouldDisplayHorizontalScrollBar
        {
            get
            {
                return IsAppointmentGroupingInEffect && CalendarInfo.VisibleOwners.Count > VisibleOwnerCountResolved
                    && (ownerNavigationStyle == OwnerNavigationStyle.Scrollbar || ownerNavigationStyle == OwnerNavigationStyle.DropDownAndScrollbar);
            }
        }

        public int HorizontalScrollPos
        {
            get
            {
                int max = Math.Max(0, CalendarInfo.VisibleOwners.Count - VisibleOwnerCountResolved);
                return Math.Max(0, Math.Min(horizontalScrollbar.Value, max));
            }
        }

        public ScrollBarInfo HorizontalScrollbar
        {
            get
            {
                horizontalScrollbar.Maximum = Math.Max(0, CalendarInfo.VisibleOwners.Count - 1);
                horizontalScrollbar.LargeChange = VisibleOwnerCountResolved;
                return horizontalScrollbar;
            }
        }

        #endregion

        #region Scrolling

        public int ScrollChangeSmall
        {
            get { return scrollChangeSmall; }
            set
            {
                if (value < 1)
                    throw new ArgumentOutOfRangeException("value");
                scrollChangeSmall = value;
                vScrollBar.SmallChange = value;
            }
        }

        public virtual int ScrollChangeLarge
        {
            get { return 5; }
            set { }
        }

        // The first visible day when the thumb was put in the middle; the scroll position counts weeks from it.
        protected DateTime FirstScrollDate
        {
            get { return firstScrollDate; }
            set { firstScrollDate = value; }
        }

        public ScheduleScrollBar VerticalScrollbar
        {
            get { return vScrollBar; }
        }

        protected virtual void InitializeScrollbar()
        {
        }

        internal void EnsureScrollbarInitialized()
        {
            if (scrollbarInitialized)
                return;
            scrollbarInitialized = true;
            InitializeScrollbar();
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            EnsureScrollbarInitialized();
        }

        // The first visible date when the thumb is at its minimum, and at its maximum.
        protected DateTime GetEarliestThumbDate()
        {
            int mid = (vScrollBar.Maximum - vScrollBar.Minimum) / 2;
            return firstScrollDate.AddDays(-7 * (mid - vScrollBar.Minimum));
        }

        protected DateTime GetLatestThumbDate()
        {
            int mid = (vScrollBar.Maximum - vScrollBar.Minimum) / 2;
            return firstScrollDate.AddDays(7 * (vScrollBar.Maximum - mid));
        }

        protected virtual bool IsScrollDateWithinRange(DateTime date, bool backward)
        {
            return true;
        }

        protected internal virtual DateTime GetFirstVisibleDateInWeekFromDate(DateTime date)
        {
            return date;
        }

        protected internal virtual bool ScrollControl(int numberOfWeeks, bool backward, ScrollEventType scrollEventType, bool fireEvents)
        {
            return false;
        }

        // Called when the scroll bar is scrolled, before it takes args.NewValue.
        protected virtual void OnInternalScroll(object sender, ScrollEventArgs args)
        {
        }

        // Called when the scroll bar's value has changed.
        protected virtual void OnScrollValueChanged(object sender, EventArgs args)
        {
        }

        internal void RaiseInternalScroll(ScrollEventArgs args)
        {
            OnInternalScroll(vScrollBar, args);
        }

        internal void RaiseScrollValueChanged()
        {
            OnScrollValueChanged(vScrollBar, EventArgs.Empty);
        }

        protected virtual void OnBeforeScroll(BeforeScrollEventArgs e)
        {
        }

        protected virtual void OnAfterScroll(AfterScrollEventArgs e)
        {
        }

        #endregion

        #region Activities

        // Opens the editor on an appointment or note.
        public void EditActivity(ISelectableItem activity)
        {
            EditorInfoProvider.EnterEditMode(activity as IEditableActivity);
        }

        // Removes the selected appointments and notes that are not locked.
        public void RemoveSelectedActivities()
        {
            if (!EditorInfoProvider.ExitEditMode(true, false))
                return;
            UltraCalendarInfo info = CalendarInfo;
            foreach (Appointment appointment in info.SelectedAppointments)
            {
                if (!appointment.LockedResolved)
                {
                    appointment.Selected = false;
                    info.Appointments.Remove(appointment);
                }
            }
            foreach (Note note in info.SelectedNotes)
            {
                if (!note.LockedResolved)
                {
                    note.Selected = false;
                    info.Notes.Remove(note);
                }
            }
            pivotItem = info.ActiveDay;
        }

        // There is no appointment dialog here: the selected appointment's subject is edited in place.
        public void DisplayAppointmentDialog()
        {
            foreach (Appointment appointment in CalendarInfo.SelectedAppointments)
            {
                EditActivity(appointment);
                return;
            }
        }

        // Adds an all-day appointment over the selected days (the active day when none is) and edits it.
        public void AddNewAppointmentForSelectedDays()
        {
            UltraCalendarInfo info = CalendarInfo;
            DateTime first = info.ActiveDay.Date;
            DateTime last = first;
            Day[] selected = info.SelectedDays;
            if (selected.Length > 0)
            {
                first = last = selected[0].Date;
                foreach (Day day in selected)
                {
                    if (day.Date < first) first = day.Date;
                    if (day.Date > last) last = day.Date;
                }
            }
            Appointment appointment = info.Appointments.Add(first, last.AddDays(1), string.Empty);
            appointment.AllDayEvent = true;
            EditActivity(appointment);
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                scrollTip.Dispose();
                toolTip.Dispose();
                horizontalScrollbar.Dispose();
            }
            base.Dispose(disposing);
        }

        // The border styles worked out once (Default: not yet).
        internal class MonthViewSingleBaseBorderStyleCache
        {
        }
    }

    // The border styles of the month view that are worked out once (Default: not yet).
    internal class MonthViewSingleBorderStyleCache : UltraMonthViewSingleBase.MonthViewSingleBaseBorderStyleCache
    {
        internal UIElementBorderStyle borderStyleDayOfWeekHeader = UIElementBorderStyle.Default;
        internal UIElementBorderStyle borderStyleWeekHeader = UIElementBorderStyle.Default;
    }

    /// <summary>
    /// The vertical scroll bar of a month or week view: a range, a value and the line and page steps.
    /// A scroll bar element shows it; when that element is scrolled, the control hears of it first (and
    /// may change args.NewValue), then the bar takes the new value.
    /// </summary>
    public class ScheduleScrollBar
    {
        private readonly UltraMonthViewSingleBase control;
        private readonly ScrollBarInfo info;
        private int value;

        internal ScheduleScrollBar(UltraMonthViewSingleBase control)
        {
            this.control = control;
            info = new ScrollBarInfo(control, Orientation.Vertical, null);
            info.LargeChange = 1;
            info.Scroll += OnInfoScroll;
        }

        // What the scroll bar element shows.
        public ScrollBarInfo ScrollBarInfo
        {
            get { return info; }
        }

        public ScrollBarLook ScrollBarLook { get; set; }

        public int Minimum
        {
            get { return info.Minimum; }
            set { info.Minimum = value; }
        }

        // The highest value (the element's range ends one page, of one, further).
        public int Maximum
        {
            get { return info.Maximum - 1; }
            set { info.Maximum = value + 1; }
        }

        public int SmallChange
        {
            get { return info.SmallChange; }
            set { info.SmallChange = value; }
        }

        public int LargeChange { get; set; }

        public int Value
        {
            get { return value; }
            set
            {
                if (value < Minimum || value > Maximum)
                    throw new ArgumentOutOfRangeException("value");
                if (this.value == value)
                    return;
                this.value = value;
                info.Value = value;
                control.RaiseScrollValueChanged();
            }
        }

        private void OnInfoScroll(object sender, ScrollEventArgs e)
        {
            // The element has moved the bar already: put it back and let the control decide.
            info.Value = value;
            ScrollEventArgs args = new ScrollEventArgs(e.Type, value, e.NewValue, ScrollOrientation.VerticalScroll);
            control.RaiseInternalScroll(args);
            int newValue = Math.Max(Minimum, Math.Min(Maximum, args.NewValue));
            if (newValue != value && e.Type != ScrollEventType.ThumbTrack)
                Value = newValue;
            control.Invalidate();
        }
    }

    // A small tool tip the views show over an activity or beside the scroll thumb.
    internal class ScheduleToolTip : IDisposable
    {
        private readonly Control control;
        private readonly ToolTip toolTip = new ToolTip();

        public ScheduleToolTip(Control control)
        {
            this.control = control;
        }

        public string ToolTipText { get; set; }

        public Color BackColor
        {
            get { return toolTip.BackColor; }
            set { toolTip.BackColor = value; }
        }

        public Color ForeColor
        {
            get { return toolTip.ForeColor; }
            set { toolTip.ForeColor = value; }
        }

        // Shows the text at the screen point.
        public void Show(Point screenPoint)
        {
            if (control.IsHandleCreated && !string.IsNullOrEmpty(ToolTipText))
                toolTip.Show(ToolTipText, control, control.PointToClient(screenPoint));
        }

        // Shows the text at the top left of the screen rectangle.
        public void Show(Rectangle screenRect)
        {
            Show(screenRect.Location);
        }

        public void Hide()
        {
            if (control.IsHandleCreated)
                toolTip.Hide(control);
        }

        public void Dispose()
        {
            toolTip.Dispose();
        }
    }

    public class BeforeScrollEventArgs : CancelEventArgs
    {
        public BeforeScrollEventArgs(UltraScheduleControlBase control, ScrollEventType scrollType)
        {
        }
    }

    public class AfterScrollEventArgs : EventArgs
    {
        public AfterScrollEventArgs(UltraScheduleControlBase control, ScrollEventType scrollType)
        {
        }
    }

    // The month view's events by id: whether each may be raised and whether it is being raised.
    public class UltraMonthViewSingleEventManager : EventManagerBase
    {
        public UltraMonthViewSingleEventManager(UltraMonthViewSingleBase control)
            : base(Enum.GetValues(typeof(UltraMonthViewSingleEventIds)).Length)
        {
        }

        public bool CanFireEvent(UltraMonthViewSingleEventIds eventId)
        {
            return IsEnabled((int)eventId);
        }

        internal void IncrementInProgress(UltraMonthViewSingleEventIds eventId)
        {
            IncrementInProgress((int)eventId);
        }

        internal void DecrementInProgress(UltraMonthViewSingleEventIds eventId)
        {
            DecrementInProgress((int)eventId);
        }
    }
}
