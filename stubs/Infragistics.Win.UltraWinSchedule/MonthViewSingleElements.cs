// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// elements of the month view that its pieces (006's day, appointment and owner elements) are placed
// in. The control's element holds the day-of-week headers, the week numbers, the month area (or, when
// activities are grouped by owner, the owner area) and the vertical scroll bar. The month area has a
// row (WeekUIElement) for each visible week, from the first visible day on; a row holds a DayUIElement
// for each visible day (Saturday and Sunday share a column, one above the other, when the weekend is
// compressed), the bars of the multi-day appointments and holidays across its days, and the note
// elements that the days place.

using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinSchedule.MonthViewSingle;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>The element of the whole month view.</summary>
    public class UltraMonthViewSingleUIElement : ControlUIElementBase
    {
        private AccessibleObject accessibleObject;

        public UltraMonthViewSingleUIElement(UltraMonthViewSingle monthView) : base(monthView, monthView)
        {
        }

        public UltraMonthViewSingle MonthView
        {
            get { return (UltraMonthViewSingle)Control; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return MonthView.BorderStyle == UIElementBorderStyle.Default ? UIElementBorderStyle.Solid : MonthView.BorderStyle; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                    accessibleObject = MonthView.AccessibilityObject;
                return accessibleObject;
            }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            UltraMonthViewSingle monthView = MonthView;
            monthView.EnsureScrollbarInitialized();
            Rectangle rect = RectInsideBorders;

            ScrollBarUIElement scrollBar = ExtractExistingElement(old, typeof(ScrollBarUIElement), true) as ScrollBarUIElement;
            if (scrollBar == null)
                scrollBar = new ScrollBarUIElement(this, monthView.VerticalScrollbar.ScrollBarInfo);
            int scrollBarWidth = SystemInformation.VerticalScrollBarWidth;
            scrollBar.Rect = new Rectangle(rect.Right - scrollBarWidth, rect.Top, scrollBarWidth, rect.Height);
            rect.Width -= scrollBarWidth;

            if (monthView.IsAppointmentGroupingInEffect)
            {
                OwnerAreaUIElement ownerArea = ExtractExistingElement(old, typeof(OwnerAreaUIElement), true) as OwnerAreaUIElement;
                if (ownerArea == null)
                    ownerArea = new OwnerAreaUIElement(this);
                ownerArea.Rect = rect;
                ChildElements.Add(ownerArea);
            }
            else
            {
                if (monthView.DayOfWeekHeadersVisible)
                {
                    DayOfWeekHeaderAreaUIElement headers = ExtractExistingElement(old, typeof(DayOfWeekHeaderAreaUIElement), true) as DayOfWeekHeaderAreaUIElement;
                    if (headers == null)
                        headers = new DayOfWeekHeaderAreaUIElement(this);
                    int height = monthView.GetGenericDayOfWeekHeaderRect().Height;
                    int weekNumberWidth = monthView.GetPreWeekAreaWidth();
                    headers.Rect = new Rectangle(rect.Left + weekNumberWidth, rect.Top, rect.Width - weekNumberWidth, height);
                    ChildElements.Add(headers);
                    rect.Y += height;
                    rect.Height -= height;
                }
                int preWeekWidth = monthView.GetPreWeekAreaWidth();
                if (preWeekWidth > 0)
                {
                    PreWeekAreaUIElement preWeek = ExtractExistingElement(old, typeof(PreWeekAreaUIElement), true) as PreWeekAreaUIElement;
                    if (preWeek == null)
                        preWeek = new PreWeekAreaUIElement(this);
                    preWeek.Rect = new Rectangle(rect.Left, rect.Top, preWeekWidth, rect.Height);
                    ChildElements.Add(preWeek);
                    rect.X += preWeekWidth;
                    rect.Width -= preWeekWidth;
                }
                MonthAreaUIElement monthArea = ExtractExistingElement(old, typeof(MonthAreaUIElement), true) as MonthAreaUIElement;
                if (monthArea == null)
                    monthArea = new MonthAreaUIElement(this);
                monthArea.Rect = rect;
                ChildElements.Add(monthArea);
            }
            ChildElements.Add(scrollBar);
            if (old != null)
                old.DisposeElements();
        }
    }

    /// <summary>What a move or resize of an activity by the mouse started from and has reached.</summary>
    public class ActivityDragInfo
    {
        public ActivityDragInfo(UltraMonthViewSingleBase control)
        {
        }

        public DateTime StartDragDate { get; set; }
        public DateTime LastDragDate { get; set; }
        public DateTime StartDateTime { get; set; }
        public DateTime EndDateTime { get; set; }
    }

    // Draws the little clock faces that show an appointment's times.
    public static class Clock
    {
        private const int Size = 11;

        // A clock face showing the time, drawn in the appearance's fore and back colours.
        public static Image GetClockImage(DateTime time, AppearanceData appearance)
        {
            Bitmap bitmap = new Bitmap(Size, Size);
            Color back = appearance.BackColor.IsEmpty || appearance.BackColor.A == 0 ? SystemColors.Window : appearance.BackColor;
            Color fore = appearance.GetForeColor(true);
            using (Graphics g = Graphics.FromImage(bitmap))
            using (Pen pen = new Pen(fore))
            using (SolidBrush brush = new SolidBrush(back))
            {
                g.Clear(Color.Transparent);
                g.FillEllipse(brush, 0, 0, Size - 1, Size - 1);
                g.DrawEllipse(pen, 0, 0, Size - 1, Size - 1);
                PointF center = new PointF((Size - 1) / 2f, (Size - 1) / 2f);
                double minuteAngle = time.Minute / 60.0 * 2 * Math.PI;
                double hourAngle = ((time.Hour % 12) + time.Minute / 60.0) / 12.0 * 2 * Math.PI;
                g.DrawLine(pen, center, new PointF(center.X + (float)(Math.Sin(minuteAngle) * 4), center.Y - (float)(Math.Cos(minuteAngle) * 4)));
                g.DrawLine(pen, center, new PointF(center.X + (float)(Math.Sin(hourAngle) * 2.5), center.Y - (float)(Math.Cos(hourAngle) * 2.5)));
            }
            return bitmap;
        }
    }

    // What the appointment dialog formats times with: the culture's short time pattern.
    public class AppointmentDialog
    {
        public static string TimeFormatString
        {
            get { return CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern; }
        }
    }

    // The colours of the Visual Studio 2005 look.
    internal static class VisualStudio2005ColorTable
    {
        public static readonly ColorTable Colors = new ColorTable();

        public class ColorTable
        {
            public readonly Color ToolbarGradientLight = Color.FromArgb(250, 249, 245);
            public readonly Color ToolbarGradientDark = Color.FromArgb(192, 192, 168);
            public readonly Color DockManagerTabAreaGradientLight = Color.FromArgb(243, 242, 231);
            public readonly Color DockManagerTabAreaGradientDark = Color.FromArgb(229, 229, 215);
            public readonly Color HighlightNotPressedGradientLight = Color.FromArgb(255, 242, 200);
            public readonly Color HighlightMouseDownGradientLight = Color.FromArgb(254, 128, 62);
            public readonly Color ToolboxGroupHeaderBackColor = Color.FromArgb(222, 222, 212);
        }
    }

    // The colours of the Outlook 2003 look.
    public static class Outlook2003Colors
    {
        public static readonly Color WorkingHourTimeSlotBackColor = Color.FromArgb(255, 255, 213);
        public static readonly Color NonWorkingHourTimeSlotBackColor = Color.FromArgb(255, 244, 188);

        // The lower colour of today's header gradient: the colour darkened a little.
        public static Color GetTodayHeaderBackColor2(Color backColor)
        {
            return Color.FromArgb(backColor.A, backColor.R * 4 / 5, backColor.G * 4 / 5, backColor.B * 4 / 5);
        }
    }

    public class DayOfWeekHeaderClickedEventArgs : EventArgs
    {
        /// <summary>
        /// The dayOfWeek argument is dropped in this stub, so handlers of the clicked event get no
        /// day from these args, unlike Infragistics, where the args give the clicked header's day
        /// through a DayOfWeek property.
        /// </summary>
        public DayOfWeekHeaderClickedEventArgs(DayOfWeek dayOfWeek)
        {
        }
    }

    public delegate void DayOfWeekHeaderClickedEventHandler(object sender, DayOfWeekHeaderClickedEventArgs e);

    public class BeforeMonthViewSinglePerformActionEventArgs : System.ComponentModel.CancelEventArgs
    {
        private readonly UltraMonthViewSingleAction action;

        /// <summary>
        /// This stub keeps the action only in a private field with no property, so a handler can't
        /// tell which action is about to run, unlike Infragistics, where the args expose it through
        /// an Action property.
        /// </summary>
        public BeforeMonthViewSinglePerformActionEventArgs(UltraMonthViewSingleAction action)
        {
            this.action = action;
        }
    }

    public delegate void BeforeMonthViewSinglePerformActionEventHandler(object sender, BeforeMonthViewSinglePerformActionEventArgs e);

    public class AfterMonthViewSinglePerformActionEventArgs : EventArgs
    {
        private readonly UltraMonthViewSingleAction action;

        /// <summary>
        /// This stub keeps the action only in a private field with no property, so a handler can't
        /// tell which action has run, unlike Infragistics, where the args expose it through an
        /// Action property.
        /// </summary>
        public AfterMonthViewSinglePerformActionEventArgs(UltraMonthViewSingleAction action)
        {
            this.action = action;
        }
    }

    public delegate void AfterMonthViewSinglePerformActionEventHandler(object sender, AfterMonthViewSinglePerformActionEventArgs e);

    public class UltraMonthViewSingleDesigner : Infragistics.Win.Design.UltraControlDesigner
    {
    }
}

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
    /// <summary>The weeks of the month view, one row each from the first visible day.</summary>
    public class MonthAreaUIElement : UIElement
    {
        private AccessibleObject accessibleObject;

        public MonthAreaUIElement(UIElement parent) : base(parent)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        public override bool IsAccessibleElement
        {
            get { return true; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                {
                    UltraMonthViewSingle monthView = Control as UltraMonthViewSingle;
                    accessibleObject = monthView != null ? monthView.CreateAccessibilityInstance(this) : new MonthAreaAccessibleObject(this).AccessibleObject;
                }
                return accessibleObject;
            }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            UltraMonthViewSingle monthView = (UltraMonthViewSingle)Control;
            int weeks = monthView.VisibleWeeks;
            Rectangle rect = RectInsideBorders;
            DateTime date = monthView.GetFirstVisibleDayAsDateTime();
            int top = rect.Top;
            for (int i = 0; i < weeks; i++)
            {
                int height = i == weeks - 1 ? rect.Bottom - top : rect.Height / weeks;
                WeekUIElement week = ExtractExistingElement(old, typeof(WeekUIElement), true) as WeekUIElement;
                if (week == null)
                    week = new WeekUIElement(this, i, date);
                else
                    week.InitWeek(i, date);
                week.Rect = new Rectangle(rect.Left, top, rect.Width, height);
                ChildElements.Add(week);
                top += height;
                date = date.AddDays(7);
            }
            if (old != null)
                old.DisposeElements();
        }

        public class MonthAreaAccessibleObject : UIElementAccessibleObject
        {
            private readonly MonthAreaUIElement monthArea;

            public MonthAreaAccessibleObject(MonthAreaUIElement monthArea) : base(monthArea, AccessibleRole.Table, "Month")
            {
                this.monthArea = monthArea;
            }

            public override int GetChildCount()
            {
                return monthArea.ChildElements.Count;
            }

            public override AccessibleObject GetChild(int index)
            {
                return index >= 0 && index < monthArea.ChildElements.Count ? monthArea.ChildElements[index].AccessibilityInstance : null;
            }

            // The active day's object when it is in view.
            public override AccessibleObject GetFocused()
            {
                UltraMonthViewSingle monthView = monthArea.Control as UltraMonthViewSingle;
                if (monthView == null)
                    return null;
                UIElement day = monthArea.GetDescendant(typeof(DayUIElement), monthView.CalendarInfo.ActiveDay);
                return day != null ? day.AccessibilityInstance : null;
            }
        }
    }

    /// <summary>A row of the month view: the visible days of a week and the activities across them.</summary>
    public class WeekUIElement : UIElement
    {
        private int visiblePosition;
        private DateTime firstDate;
        private AccessibleObject accessibleObject;

        public WeekUIElement(UIElement parent, int visiblePosition, DateTime firstDate) : base(parent)
        {
            InitWeek(visiblePosition, firstDate);
        }

        internal void InitWeek(int visiblePosition, DateTime firstDate)
        {
            this.visiblePosition = visiblePosition;
            this.firstDate = firstDate.Date;
            DirtyChildElements(false);
        }

        // The row's position from the top, 0 for the first.
        public int VisiblePosition
        {
            get { return visiblePosition; }
        }

        public DateTime FirstDate
        {
            get { return firstDate; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        public override bool IsAccessibleElement
        {
            get { return true; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                {
                    UltraMonthViewSingle monthView = Control as UltraMonthViewSingle;
                    accessibleObject = monthView != null ? monthView.CreateAccessibilityInstance(this) : new WeekAccessibleObject(this).AccessibleObject;
                }
                return accessibleObject;
            }
        }

        // Adjacent days share their border lines when the days' border is a line.
        internal bool CanMergeAdjacentBorders()
        {
            UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)Control;
            UIElementBorderStyle style = control.BorderStyleDayResolved;
            return style == UIElementBorderStyle.Solid || style == UIElementBorderStyle.Dashed || style == UIElementBorderStyle.Dotted;
        }

        // Marks the day as having more activities than fit, and adds the indicator in its corner.
        internal void AddMoreActivityUIElement(DayUIElement day)
        {
            if (day.MoreActivityIndicatorVisible)
                return;
            day.MoreActivityIndicatorVisible = true;
            MoreActivityIndicatorUIElement indicator = new MoreActivityIndicatorUIElement(this, day.Date);
            Rectangle rect = day.RectInsideBorders;
            indicator.Rect = new Rectangle(rect.Right - 10, rect.Bottom - 7, 8, 6);
            ChildElements.Add(indicator);
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            UltraMonthViewSingle monthView = (UltraMonthViewSingle)Control;
            UltraCalendarInfo info = monthView.CalendarInfo;
            bool compressed = monthView.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed;
            Rectangle rect = RectInsideBorders;

            // The visible dates of the week and their columns (Sunday goes under Saturday when compressed).
            ArrayList dates = new ArrayList();
            for (int i = 0; i < 7; i++)
            {
                DateTime date = firstDate.AddDays(i);
                if (info.DaysOfWeek[date.DayOfWeek].Visible)
                    dates.Add(date);
            }
            int columns = dates.Count;
            if (compressed && columns > 1)
                columns--;
            columns = Math.Max(1, columns);
            int columnWidth = rect.Width / columns;

            ArrayList days = new ArrayList();
            int column = 0;
            DayUIElement saturday = null;
            for (int i = 0; i < dates.Count; i++)
            {
                DateTime date = (DateTime)dates[i];
                DayUIElement day = ExtractDay(old, date);
                if (day == null)
                    day = new DayUIElement(this, i, date);
                else
                    day.InitDate(i, date);
                int left = rect.Left + column * columnWidth;
                int width = column == columns - 1 ? rect.Right - left : columnWidth;
                bool sunday = date.DayOfWeek == System.DayOfWeek.Sunday;
                if (compressed && sunday && saturday != null)
                {
                    // Sunday takes the lower half of the Saturday column.
                    Rectangle sat = saturday.Rect;
                    saturday.Rect = new Rectangle(sat.Left, sat.Top, sat.Width, sat.Height / 2);
                    day.Rect = new Rectangle(sat.Left, sat.Top + sat.Height / 2, sat.Width, sat.Height - sat.Height / 2);
                }
                else if (compressed && sunday && i == 0)
                {
                    // A week row that starts on Sunday puts it in the upper half of the last column.
                    int lastLeft = rect.Left + (columns - 1) * columnWidth;
                    day.Rect = new Rectangle(lastLeft, rect.Top, rect.Right - lastLeft, rect.Height / 2);
                }
                else
                {
                    day.Rect = new Rectangle(left, rect.Top, width, rect.Height);
                    column++;
                }
                if (date.DayOfWeek == System.DayOfWeek.Saturday)
                    saturday = day;
                days.Add(day);
                ChildElements.Add(day);
            }

            AddMultiDayActivities(monthView, days, old);
            AddNotes(monthView, days, old);
            if (old != null)
                old.DisposeElements();
        }

        private static DayUIElement ExtractDay(UIElementsCollection old, DateTime date)
        {
            if (old == null)
                return null;
            for (int i = 0; i < old.Count; i++)
            {
                DayUIElement day = old[i] as DayUIElement;
                if (day != null && day.Date == date)
                {
                    old.RemoveAt(i);
                    return day;
                }
            }
            return null;
        }

        // A bar for each multi-day appointment and holiday across the days of the row it covers, one
        // below the other from the top of the days' activity areas.
        private void AddMultiDayActivities(UltraMonthViewSingle monthView, ArrayList days, UIElementsCollection old)
        {
            if (days.Count == 0 || !(monthView.ActivityDisplayStyle != ActivityDisplayStyleEnum.None))
                return;
            UltraCalendarInfo info = monthView.CalendarInfo;
            DateTime rowStart = ((DayUIElement)days[0]).Date;
            DateTime rowEnd = ((DayUIElement)days[days.Count - 1]).Date.AddDays(1);
            int gap = monthView.GetDefaultPaddingConst();
            int padding = monthView.GetInterActivityPaddingConst();
            Owner owner = GetOwner();

            ArrayList activities = new ArrayList();
            if ((monthView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Holidays) != 0)
            {
                foreach (Holiday holiday in info.GetHolidaysInRange(rowStart, rowEnd.AddDays(-1)))
                {
                    if (holiday.Visible && holiday.NumberOfDays > 1)
                        activities.Add(holiday);
                }
            }
            if ((monthView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Appointments) != 0)
            {
                foreach (Appointment appointment in info.GetAppointmentsInRange(rowStart, rowEnd))
                {
                    if (appointment.IsMultiDay && appointment.VisibleResolved && (owner == null || appointment.IsAssociatedWithOwner(owner)))
                        activities.Add(appointment);
                }
            }

            foreach (object activity in activities)
            {
                Appointment appointment = activity as Appointment;
                Holiday holiday = activity as Holiday;
                DateTime start = appointment != null ? appointment.StartDateTime.Date : holiday.StartDate;
                DateTime end = appointment != null ? appointment.EndDateTime : holiday.EndDate.AddDays(1);
                if (appointment != null && appointment.AllDayEvent && end.TimeOfDay == TimeSpan.Zero)
                    end = end.AddDays(-1);
                DateTime lastDay = appointment != null && !appointment.AllDayEvent ? end.Date : (holiday != null ? holiday.EndDate : end.Date);

                // The days of the row the activity covers; they must sit side by side.
                DayUIElement first = null, last = null;
                int firstIndex = -1;
                for (int i = 0; i < days.Count; i++)
                {
                    DayUIElement day = (DayUIElement)days[i];
                    if (day.Date >= start && day.Date <= lastDay)
                    {
                        if (first == null)
                        {
                            first = day;
                            firstIndex = i;
                        }
                        last = day;
                    }
                }
                if (first == null)
                    continue;
                int height = appointment != null ? monthView.GetAppointmentRectHeight(appointment) : monthView.GetHolidayRectHeight(holiday);
                int top = 0;
                for (int i = firstIndex; i < days.Count && ((DayUIElement)days[i]).Date <= last.Date; i++)
                    top = Math.Max(top, ((DayUIElement)days[i]).MultiDayActivityArea.Top);
                Rectangle bar = new Rectangle(first.RectInsideBorders.Left + gap, top, last.RectInsideBorders.Right - first.RectInsideBorders.Left - gap * 2, height);
                if (bar.Width <= 0 || bar.Bottom > first.RectInsideBorders.Bottom)
                {
                    AddMoreActivityUIElement(first);
                    continue;
                }
                bool hasStart = start >= first.Date;
                bool hasEnd = lastDay <= last.Date;
                UIElement element;
                if (appointment != null)
                {
                    MultiDayAppointmentUIElement appointmentElement = ExtractExistingElement(old, typeof(MultiDayAppointmentUIElement), true, appointment) as MultiDayAppointmentUIElement;
                    if (appointmentElement == null)
                        appointmentElement = new MultiDayAppointmentUIElement(this, appointment, hasStart, hasEnd);
                    else
                        appointmentElement.Initialize(appointment, hasStart, hasEnd);
                    appointmentElement.startDate = first.Date;
                    appointmentElement.daysSpanned = (last.Date - first.Date).Days + 1;
                    appointmentElement.ResetPartialMultiDayAppointmentAccessibleObjects();
                    element = appointmentElement;
                }
                else
                {
                    MultiDayHolidayUIElement holidayElement = ExtractExistingElement(old, typeof(MultiDayHolidayUIElement), true, holiday) as MultiDayHolidayUIElement;
                    if (holidayElement == null)
                        holidayElement = new MultiDayHolidayUIElement(this, holiday, hasStart, hasEnd);
                    else
                        holidayElement.Initialize(holiday, hasStart, hasEnd);
                    element = holidayElement;
                }
                element.Rect = bar;
                ChildElements.Add(element);
                int used = bar.Bottom + padding - top;
                for (int i = firstIndex; i < days.Count && ((DayUIElement)days[i]).Date <= last.Date; i++)
                {
                    DayUIElement day = (DayUIElement)days[i];
                    day.DecreaseMultiDayActivityAreaHeight(bar.Bottom + padding - day.MultiDayActivityArea.Top);
                }
            }
        }

        // An element for each visible note of the row's days; a day places it when it lays itself out.
        private void AddNotes(UltraMonthViewSingle monthView, ArrayList days, UIElementsCollection old)
        {
            if ((monthView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Notes) == 0)
                return;
            Owner owner = GetOwner();
            foreach (DayUIElement day in days)
            {
                Day dayObject = monthView.CalendarInfo.GetDay(day.Date, false);
                if (dayObject == null)
                    continue;
                foreach (Note note in dayObject.Notes)
                {
                    if (!note.VisibleResolved || (owner != null && !note.IsAssociatedWithOwner(owner)))
                        continue;
                    NoteUIElement element = ExtractExistingElement(old, typeof(NoteUIElement), true, note) as NoteUIElement;
                    if (element == null)
                        element = new NoteUIElement(this, note);
                    element.Rect = Rectangle.Empty;
                    ChildElements.Add(element);
                }
            }
        }

        private Owner GetOwner()
        {
            OwnerUIElement ownerElement = GetAncestor(typeof(OwnerUIElement)) as OwnerUIElement;
            return ownerElement != null ? ownerElement.Owner : null;
        }

        public class WeekAccessibleObject : UIElementAccessibleObject
        {
            private readonly WeekUIElement week;

            public WeekAccessibleObject(WeekUIElement week) : base(week, AccessibleRole.Row, "Week of " + week.FirstDate.ToShortDateString())
            {
                this.week = week;
            }

            public override int GetChildCount()
            {
                int count = 0;
                foreach (UIElement element in week.ChildElements)
                {
                    if (element is DayUIElement)
                        count++;
                }
                return count;
            }

            public override AccessibleObject GetChild(int index)
            {
                foreach (UIElement element in week.ChildElements)
                {
                    if (element is DayUIElement && index-- == 0)
                        return element.AccessibilityInstance;
                }
                return null;
            }
        }
    }

    /// <summary>The number (or label) at the top of a day.</summary>
    public class DayNumberUIElement : UIElement
    {
        private string text = string.Empty;

        public DayNumberUIElement(UIElement parent) : base(parent)
        {
        }

        public string Text
        {
            get { return text; }
        }

        internal void InitText(string text)
        {
            this.text = text ?? string.Empty;
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        // The day's header look: the selected one when the day is selected.
        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            DayUIElement day = (DayUIElement)Parent;
            UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)Control;
            Day dayObject = control.CalendarInfo.GetDay(day.Date, false);
            if (dayObject != null && dayObject.Selected)
                control.ResolveSelectedDayHeaderAppearance(day.Date, ref appData, ref requestedProps);
            control.ResolveDayHeaderAppearance(day.Date, ref appData, ref requestedProps);
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
            Color back = drawParams.AppearanceData.BackColor;
            if (!back.IsEmpty && back.A != 0)
                base.DrawBackColor(ref drawParams);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            HAlign hAlign = drawParams.AppearanceData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign) ? drawParams.AppearanceData.TextHAlign : HAlign.Right;
            TextFormatFlags flags = TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter
                | (hAlign == HAlign.Left ? TextFormatFlags.Left : hAlign == HAlign.Center ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Right);
            TextRenderer.DrawText(drawParams.Graphics, text, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled), flags);
        }
    }

    /// <summary>The headers of the days of the week over the month area, one a column.</summary>
    public class DayOfWeekHeaderAreaUIElement : UIElement
    {
        public DayOfWeekHeaderAreaUIElement(UIElement parent) : base(parent)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            UltraMonthViewSingle monthView = (UltraMonthViewSingle)Control;
            UltraCalendarInfo info = monthView.CalendarInfo;
            bool compressed = monthView.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed;
            int count = monthView.GetNumberOfVisibleHeaders();
            if (count == 0)
                return;
            Rectangle rect = RectInsideBorders;
            int width = rect.Width / count;
            DateTime date = monthView.GetFirstVisibleDayAsDateTime();
            int column = 0;
            for (int i = 0; i < 7 && column < count; i++, date = date.AddDays(1))
            {
                DayOfWeek dayOfWeek = info.DaysOfWeek[date.DayOfWeek];
                if (!dayOfWeek.Visible || (compressed && date.DayOfWeek == System.DayOfWeek.Sunday && column > 0))
                    continue;
                DayOfWeekHeaderUIElement header = new DayOfWeekHeaderUIElement(this, dayOfWeek,
                    compressed && date.DayOfWeek == System.DayOfWeek.Saturday);
                int left = rect.Left + column * width;
                header.Rect = new Rectangle(left, rect.Top, column == count - 1 ? rect.Right - left : width, rect.Height);
                ChildElements.Add(header);
                column++;
            }
            if (old != null)
                old.DisposeElements();
        }
    }

    /// <summary>The header of a day of the week (Saturday's header also names Sunday when the weekend is compressed).</summary>
    public class DayOfWeekHeaderUIElement : UIElement
    {
        private readonly DayOfWeek dayOfWeek;
        private readonly bool compressedWeekend;

        public DayOfWeekHeaderUIElement(UIElement parent, DayOfWeek dayOfWeek, bool compressedWeekend) : base(parent)
        {
            this.dayOfWeek = dayOfWeek;
            this.compressedWeekend = compressedWeekend;
            PrimaryContext = dayOfWeek;
        }

        public DayOfWeek DayOfWeek
        {
            get { return dayOfWeek; }
        }

        // The day's name as DayOfWeekHeaderDisplayStyle asks: full, short, or the first letter (Auto: what fits).
        public string Text
        {
            get
            {
                UltraMonthViewSingle monthView = (UltraMonthViewSingle)Control;
                UltraCalendarInfo info = monthView.CalendarInfo;
                DayOfWeek sunday = info.DaysOfWeek[DayOfWeekEnum.Sunday];
                string full = compressedWeekend ? dayOfWeek.LongDescriptionResolved + "/" + sunday.LongDescriptionResolved : dayOfWeek.LongDescriptionResolved;
                string abbreviated = compressedWeekend ? dayOfWeek.ShortDescriptionResolved + "/" + sunday.ShortDescriptionResolved : dayOfWeek.ShortDescriptionResolved;
                switch (monthView.DayOfWeekHeaderDisplayStyle)
                {
                    case DayDisplayStyleEnum.Full:
                        return full;
                    case DayDisplayStyleEnum.Medium:
                        return abbreviated;
                    case DayDisplayStyleEnum.Short:
                        return abbreviated.Substring(0, 1);
                    default:
                        return monthView.MeasureString(full, this).Width < RectInsideBorders.Width ? full : abbreviated;
                }
            }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return ((UltraMonthViewSingle)Control).BorderStyleDayOfWeekHeaderResolved; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            DayOfWeek day = dayOfWeek;
            ((UltraMonthViewSingle)Control).ResolveDayOfWeekHeaderAppearance(ref day, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, Text, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled),
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
        }

        protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            if (e.Button != MouseButtons.Left)
                return false;
            ((UltraMonthViewSingle)Control).OnDayOfWeekHeaderClicked(new DayOfWeekHeaderClickedEventArgs(dayOfWeek));
            return true;
        }
    }

    /// <summary>The number of a week, left of its row.</summary>
    public class WeekNumberUIElement : UIElement
    {
        private readonly int weekNumber;
        private readonly DateTime firstVisibleDayInWeek;
        private readonly int index;

        public WeekNumberUIElement(UIElement parent, int weekNumber, DateTime firstVisibleDayInWeek, int index) : base(parent)
        {
            this.weekNumber = weekNumber;
            this.firstVisibleDayInWeek = firstVisibleDayInWeek;
            this.index = index;
        }

        public DateTime FirstVisibleDayInWeek
        {
            get { return firstVisibleDayInWeek; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return ((UltraMonthViewSingle)Control).BorderStyleWeekNumberResolved; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraMonthViewSingle)Control).ResolveWeekHeaderAppearance(firstVisibleDayInWeek, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, weekNumber.ToString(CultureInfo.CurrentCulture), drawParams.Font, RectInsideBorders,
                drawParams.AppearanceData.GetForeColor(Enabled), TextFormatFlags.HorizontalCenter | TextFormatFlags.Top | TextFormatFlags.SingleLine);
        }
    }

    /// <summary>The subject of an activity, drawn by the control's activity editor.</summary>
    public abstract class ActivityTextHostUIElement : UIElement
    {
        protected ActivityTextHostUIElement(UIElement parent) : base(parent)
        {
        }

        protected abstract object Activity { get; }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            UltraScheduleControlBase control = (UltraScheduleControlBase)Control;
            object activity = Activity;
            EmbeddableEditorBase editor = control.EditorInfoProvider.GetEditor(activity);
            EmbeddableUIElementBase previous = ExtractExistingElement(old, editor.GetEmbeddableElementType(), true) as EmbeddableUIElementBase;
            EmbeddableUIElementBase element = editor.GetEmbeddableElement(this, control.EmbeddableEditorOwner, activity,
                control.ShouldIncludeEditElements(activity), false, false, false, previous);
            element.Rect = RectInsideBorders;
            ChildElements.Add(element);
        }
    }

    /// <summary>The subject of a multi-day appointment between its times.</summary>
    public class MultiDayAppointmentSubjectUIElement : ActivityTextHostUIElement
    {
        public MultiDayAppointmentSubjectUIElement(UIElement parent) : base(parent)
        {
        }

        protected override object Activity
        {
            get { return ((MultiDayAppointmentUIElement)Parent).Appointment; }
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }
    }

    /// <summary>A note of a day.</summary>
    public class NoteUIElement : ActivityTextHostUIElement
    {
        private AccessibleObject accessibleObject;

        public NoteUIElement(UIElement parent, Note note) : base(parent)
        {
            PrimaryContext = note;
        }

        public Note Note
        {
            get { return (Note)PrimaryContext; }
        }

        protected override object Activity
        {
            get { return Note; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        public override ISelectableItem SelectableItem
        {
            get { return Note; }
        }

        public override bool IsAccessibleElement
        {
            get { return true; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                {
                    UltraMonthViewSingle monthView = Control as UltraMonthViewSingle;
                    accessibleObject = monthView != null ? monthView.CreateAccessibilityInstance(this) : new NoteAccessibleObject(this).AccessibleObject;
                }
                return accessibleObject;
            }
        }

        // A note is drawn in the info colours, with the selection's border when selected.
        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = SystemColors.Info;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.ForeColor) != 0)
            {
                appData.ForeColor = SystemColors.InfoText;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
            if ((requestedProps & AppearancePropFlags.BorderColor) != 0)
            {
                appData.BorderColor = Note.Selected ? SystemColors.Highlight : SystemColors.ControlDark;
                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
            base.InitAppearance(ref appData, ref requestedProps);
        }

        public class NoteAccessibleObject : UIElementAccessibleObject
        {
            public NoteAccessibleObject(NoteUIElement element) : base(element, AccessibleRole.Text, "Note: " + element.Note.Description)
            {
            }
        }
    }

    /// <summary>A holiday of one day, in its day.</summary>
    public class SingleDayHolidayUIElement : UIElement
    {
        private AccessibleObject accessibleObject;

        public SingleDayHolidayUIElement(UIElement parent, Holiday holiday) : base(parent)
        {
            PrimaryContext = holiday;
        }

        public Holiday Holiday
        {
            get { return (Holiday)PrimaryContext; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        public override ISelectableItem SelectableItem
        {
            get { return Holiday; }
        }

        public override bool IsAccessibleElement
        {
            get { return true; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                {
                    UltraMonthViewSingle monthView = Control as UltraMonthViewSingle;
                    accessibleObject = monthView != null ? monthView.CreateAccessibilityInstance(this) : new SingleDayHolidayAccessibleObject(this).AccessibleObject;
                }
                return accessibleObject;
            }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            HolidayAppearance.Resolve(this, Holiday, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            HolidayAppearance.DrawText(this, Holiday, ref drawParams);
        }

        public class SingleDayHolidayAccessibleObject : UIElementAccessibleObject
        {
            public SingleDayHolidayAccessibleObject(SingleDayHolidayUIElement element) : base(element, AccessibleRole.Text, "Holiday: " + element.Holiday.Subject)
            {
            }
        }
    }

    /// <summary>The bar of a holiday of several days across the days of a row.</summary>
    public class MultiDayHolidayUIElement : UIElement
    {
        private bool hasStartDate;
        private bool hasEndDate;
        private AccessibleObject accessibleObject;

        public MultiDayHolidayUIElement(UIElement parent, Holiday holiday, bool hasStartDate, bool hasEndDate) : base(parent)
        {
            Initialize(holiday, hasStartDate, hasEndDate);
        }

        public void Initialize(Holiday holiday, bool hasStartDate, bool hasEndDate)
        {
            PrimaryContext = holiday;
            this.hasStartDate = hasStartDate;
            this.hasEndDate = hasEndDate;
        }

        public Holiday Holiday
        {
            get { return (Holiday)PrimaryContext; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        public override Border3DSide BorderSides
        {
            get
            {
                Border3DSide sides = Border3DSide.All;
                if (!hasStartDate)
                    sides &= ~Border3DSide.Left;
                if (!hasEndDate)
                    sides &= ~Border3DSide.Right;
                return sides;
            }
        }

        public override ISelectableItem SelectableItem
        {
            get { return Holiday; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                    accessibleObject = new UIElementAccessibleObject(this, AccessibleRole.Text, "Holiday: " + Holiday.Subject).AccessibleObject;
                return accessibleObject;
            }
        }

        // The accessible object of the part of the bar within the day.
        internal AccessibleObject GetPartialMultiDayHolidayAccessibleObject(DayUIElement day)
        {
            UltraMonthViewSingle monthView = Control as UltraMonthViewSingle;
            return monthView != null ? monthView.CreateAccessibilityInstance(new object[] { this, day })
                : new PartialMultiDayHolidayAccessibleObject(this, day).AccessibleObject;
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            HolidayAppearance.Resolve(this, Holiday, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            HolidayAppearance.DrawText(this, Holiday, ref drawParams);
        }

        public class PartialMultiDayHolidayAccessibleObject : UIElementAccessibleObject
        {
            private readonly DayUIElement day;

            public PartialMultiDayHolidayAccessibleObject(MultiDayHolidayUIElement element, DayUIElement day)
                : base(element, AccessibleRole.Text, "Holiday: " + element.Holiday.Subject)
            {
                this.day = day;
            }

            public override AccessibleObject Parent
            {
                get { return day.AccessibilityInstance; }
            }
        }
    }

    // How holidays look: the calendar look's (selected) holiday appearance, else a light green.
    internal static class HolidayAppearance
    {
        internal static void Resolve(UIElement element, Holiday holiday, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            UltraScheduleControlBase control = (UltraScheduleControlBase)element.Control;
            UltraCalendarLook look = control.CalendarLook;
            if (holiday.Selected && look.HasSelectedHolidayAppearance)
                look.SelectedHolidayAppearance.MergeData(ref appData, ref requestedProps);
            if (holiday.HasAppearance)
                holiday.Appearance.MergeData(ref appData, ref requestedProps);
            if (look.HasHolidayAppearance)
                look.HolidayAppearance.MergeData(ref appData, ref requestedProps);
            if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appData.BackColor = Color.FromArgb(204, 255, 204);
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                appData.BorderColor = holiday.Selected ? SystemColors.Highlight : SystemColors.ControlDark;
                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
        }

        internal static void DrawText(UIElement element, Holiday holiday, ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, holiday.Subject, drawParams.Font, element.RectInsideBorders,
                drawParams.AppearanceData.GetForeColor(element.Enabled),
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
        }
    }

    /// <summary>The mark in a day's corner that says it has more activities than are shown.</summary>
    public class MoreActivityIndicatorUIElement : UIElement
    {
        private readonly DateTime date;

        public MoreActivityIndicatorUIElement(UIElement parent, DateTime date) : base(parent)
        {
            this.date = date;
            PrimaryContext = date;
        }

        public DateTime Date
        {
            get { return date; }
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            Rectangle rect = Rect;
            Point[] arrow = { new Point(rect.Left, rect.Top), new Point(rect.Right, rect.Top), new Point(rect.Left + rect.Width / 2, rect.Bottom) };
            using (SolidBrush brush = new SolidBrush(SystemColors.ControlDarkDark))
                drawParams.Graphics.FillPolygon(brush, arrow);
        }
    }

    /// <summary>The characters that mark an activity (none are shown here, so it takes no room).</summary>
    public class SymbolCharactersUIElement : UIElement
    {
        public SymbolCharactersUIElement(UIElement parent, object activity) : base(parent)
        {
            PrimaryContext = activity;
        }

        public Size GetSize()
        {
            return Size.Empty;
        }
    }

    /// <summary>The header of an owner's column when activities are grouped by owner.</summary>
    public class OwnerHeaderUIElement : UIElement
    {
        private int visiblePosition;

        public OwnerHeaderUIElement(UIElement parent, Owner owner, int visiblePosition) : base(parent)
        {
            Initialize(owner, visiblePosition);
        }

        public void Initialize(Owner owner, int visiblePosition)
        {
            PrimaryContext = owner;
            this.visiblePosition = visiblePosition;
        }

        public Owner Owner
        {
            get { return (Owner)PrimaryContext; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraMonthViewSingleBase)Control).ResolveOwnerHeaderAppearance(Owner, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, Owner.Name, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled),
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
        }
    }

    // The buttons an owner header can have to scroll the owners or pick one from a list (not shown here).
    public class OwnerHeaderScrollButtonUIElement : UIElement
    {
        public OwnerHeaderScrollButtonUIElement(UIElement parent) : base(parent)
        {
        }

        public class OwnerHeaderScrollButtonAccessibleObject : UIElementAccessibleObject
        {
            public OwnerHeaderScrollButtonAccessibleObject(OwnerHeaderScrollButtonUIElement element) : base(element, AccessibleRole.PushButton, "Scroll owners")
            {
            }
        }
    }

    public class OwnerHeaderDropDownButtonUIElement : UIElement
    {
        public OwnerHeaderDropDownButtonUIElement(UIElement parent) : base(parent)
        {
        }

        public class OwnerHeaderDropDownButtonAccessibleObject : UIElementAccessibleObject
        {
            public OwnerHeaderDropDownButtonAccessibleObject(OwnerHeaderDropDownButtonUIElement element) : base(element, AccessibleRole.ButtonDropDown, "Owners")
            {
            }
        }
    }

    /// <summary>The appointments, holidays and notes in view, ordered by start and then by kind (holidays first).</summary>
    public class ActivitiesArrayList : ArrayList, IComparer
    {
        private readonly UltraCalendarInfo calendarInfo;

        public ActivitiesArrayList(int capacity, UltraCalendarInfo calendarInfo, DateTime startDate, DateTime endDate) : base(capacity)
        {
            this.calendarInfo = calendarInfo;
        }

        public void AddAppointments(AppointmentsSubsetCollection appointments)
        {
            foreach (Appointment appointment in appointments)
            {
                if (appointment.VisibleResolved)
                    Add(appointment);
            }
        }

        public void AddHolidays(HolidaysSubsetCollection holidays)
        {
            foreach (Holiday holiday in holidays)
            {
                if (holiday.Visible)
                    Add(holiday);
            }
        }

        public void AddNotes(NotesSubsetCollection notes)
        {
            foreach (Note note in notes)
            {
                if (note.VisibleResolved)
                    Add(note);
            }
        }

        private static DateTime StartOf(object activity)
        {
            if (activity is Appointment)
                return ((Appointment)activity).StartDateTime;
            if (activity is Holiday)
                return ((Holiday)activity).StartDate;
            return ((Note)activity).Date.Date;
        }

        private static int KindOf(object activity)
        {
            return activity is Holiday ? 0 : activity is Appointment ? 1 : 2;
        }

        public int Compare(object x, object y)
        {
            int result = StartOf(x).Date.CompareTo(StartOf(y).Date);
            if (result == 0)
                result = KindOf(x).CompareTo(KindOf(y));
            if (result == 0)
                result = StartOf(x).CompareTo(StartOf(y));
            return result;
        }
    }
}
