// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// rest of the day view, whose appearance resolution is the piece's own (006's UltraDayView.cs). Here:
// the control itself (its element tree, the dates it shows, its appearances and grouping), and the
// day view's elements: a header for each date, the all-day event area with an element for each
// all-day or multi-day appointment and holiday, and the time slots with the hours and the timed
// appointments placed by their times. Each element resolves its look through the piece's methods.

using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinSchedule.DayView;

namespace Infragistics.Win.UltraWinSchedule
{
    // An owner of embedded editors that can tell whether an activity is being edited.
    public interface IEmbeddableEditorOwner
    {
        bool IsActivityInEditMode(object activity);
    }

    // An owner of a text box that edits without raising the control's own events.
    public interface ISilentTextBoxOwner
    {
    }

    public partial class UltraDayView
    {
        private readonly UltraDayViewUIElement mainElement;
        /// <summary>
        /// The default is to group dates within owners, but the layout here builds only one column
        /// per visible date, with no owner columns, while the library's day view splits its columns
        /// by owner when several owners are shown.
        /// </summary>
        private DayViewGroupingStyle groupingStyle = DayViewGroupingStyle.DateWithinOwner;
        private Appearance editAppearance;
        private Appearance allDayEventAreaAppearance;
        private Appearance timeSlotDescriptorAppearance;
        private bool useLargeFontOnHourElement = true;
        private int firstVisibleHour = 8;
        private UltraLicense license;

        public UltraDayView()
        {
            mainElement = new UltraDayViewUIElement(this);
            SetBoundsCore(0, 0, 300, 300, BoundsSpecified.All);
        }

        protected override ControlUIElementBase ControlUIElement
        {
            get { return mainElement; }
        }

        public UltraDayViewUIElement UIElement
        {
            get { return mainElement; }
        }

        // No licence was validated for the day view here.
        UltraLicense IUltraLicensedComponent.License
        {
            get { return license; }
        }

        protected override ComponentRole CreateComponentRole()
        {
            return new UltraDayViewRole(this);
        }

        // The hour shown at the top of the time slots.
        public int FirstVisibleHour
        {
            get { return firstVisibleHour; }
            set { firstVisibleHour = Math.Max(0, Math.Min(23, value)); mainElement.DirtyChildElements(true); }
        }

        public bool UseLargeFontOnHourElement
        {
            get { return useLargeFontOnHourElement; }
            set { useLargeFontOnHourElement = value; mainElement.DirtyChildElements(true); }
        }

        public bool HasEditAppearance { get { return editAppearance != null; } }
        public bool HasAllDayEventAreaAppearance { get { return allDayEventAreaAppearance != null; } }
        public bool HasTimeSlotDescriptorAppearance { get { return timeSlotDescriptorAppearance != null; } }

        public Appearance EditAppearance { get { return GetAppearance(ref editAppearance); } }
        public Appearance AllDayEventAreaAppearance { get { return GetAppearance(ref allDayEventAreaAppearance); } }
        public Appearance TimeSlotDescriptorAppearance { get { return GetAppearance(ref timeSlotDescriptorAppearance); } }

        private Appearance GetAppearance(ref Appearance appearance)
        {
            if (appearance == null)
            {
                appearance = new Appearance();
                appearance.Changed += delegate { mainElement.DirtyChildElements(true); };
            }
            return appearance;
        }

        // The dates shown: the selected days in date order, else the active day.
        public DateTime[] VisibleDates
        {
            get
            {
                ArrayList dates = new ArrayList();
                foreach (Day day in CalendarInfo.SelectedDays)
                    dates.Add(day.Date);
                if (dates.Count == 0)
                    dates.Add(CalendarInfo.ActiveDay.Date);
                dates.Sort();
                return (DateTime[])dates.ToArray(typeof(DateTime));
            }
        }

        bool IEmbeddableEditorOwner.IsActivityInEditMode(object activity)
        {
            return EditorInfoProvider.IsActivityInEditMode(activity);
        }

        protected override void OnCalendarInfoChanged(object sender, CalendarInfoChangedEventArgs args)
        {
            mainElement.DirtyChildElements(true);
        }

        protected override void OnCalendarLookChanged(object sender, CalendarLookChangedEventArgs args)
        {
            mainElement.DirtyChildElements(true);
        }

        protected override void DirtyControlChildElements(bool invalidate)
        {
            mainElement.DirtyChildElements(invalidate);
        }
    }

    /// <summary>The element of the whole day view: a column of header, all-day events and time slots a date.</summary>
    public class UltraDayViewUIElement : ControlUIElementBase
    {
        public UltraDayViewUIElement(UltraDayView dayView) : base(dayView, dayView)
        {
        }

        public UltraDayView DayView
        {
            get { return (UltraDayView)Control; }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            if (old != null)
                old.DisposeElements();
            UltraDayView dayView = DayView;
            Rectangle rect = RectInsideBorders;
            DateTime[] dates = dayView.VisibleDates;
            int lineHeight = dayView.MeasureString("Wj", this).Height;
            int hourWidth = dayView.MeasureString("00", this).Width * 2 + 8;
            int headerHeight = lineHeight + 6;
            int slotHeight = lineHeight + 4;
            UltraCalendarInfo info = dayView.CalendarInfo;

            // The all-day events of the dates shown, a row each.
            ArrayList allDay = new ArrayList();
            DateTime first = dates[0];
            DateTime last = dates[dates.Length - 1].AddDays(1);
            foreach (Appointment appointment in info.GetAppointmentsInRange(first, last))
            {
                if (appointment.VisibleResolved && (appointment.AllDayEvent || appointment.IsMultiDay))
                    allDay.Add(appointment);
            }
            foreach (Holiday holiday in info.GetHolidaysInRange(first, last.AddDays(-1)))
            {
                if (holiday.Visible)
                    allDay.Add(holiday);
            }

            int columnWidth = Math.Max(1, (rect.Width - hourWidth) / dates.Length);
            int areaTop = rect.Top + headerHeight;
            int areaHeight = Math.Max(1, allDay.Count) * slotHeight + 4;
            AllDayEventAreaUIElement area = new AllDayEventAreaUIElement(this);
            area.Rect = new Rectangle(rect.Left + hourWidth, areaTop, rect.Width - hourWidth, areaHeight);
            ChildElements.Add(area);
            for (int i = 0; i < dates.Length; i++)
            {
                DayHeaderUIElement header = new DayHeaderUIElement(this, dates[i]);
                header.Rect = new Rectangle(rect.Left + hourWidth + i * columnWidth, rect.Top, columnWidth, headerHeight);
                ChildElements.Add(header);
            }
            for (int row = 0; row < allDay.Count; row++)
            {
                Appointment appointment = allDay[row] as Appointment;
                DateTime start = appointment != null ? appointment.StartDateTime.Date : ((Holiday)allDay[row]).StartDate;
                DateTime end = appointment != null ? appointment.EndDateTime : ((Holiday)allDay[row]).EndDate.AddDays(1);
                // The columns of the dates shown that the event covers.
                int from = -1, to = -1;
                for (int i = 0; i < dates.Length; i++)
                {
                    if (dates[i] >= start && (dates[i] < end || dates[i] == start))
                    {
                        if (from < 0)
                            from = i;
                        to = i + 1;
                    }
                }
                if (from < 0)
                    continue;
                AllDayEventUIElement element = new AllDayEventUIElement(area, allDay[row]);
                element.Rect = new Rectangle(area.Rect.Left + from * columnWidth + 2, areaTop + 2 + row * slotHeight, (to - from) * columnWidth - 4, slotHeight - 2);
                area.ChildElements.Add(element);
            }

            // The time slots, an hour each from the first visible hour, as many as there is room for.
            int slotsTop = areaTop + areaHeight;
            // The hour rows have a fixed height of two line heights, and only as many as fit below
            // the all-day area are made, with no scrolling to later hours; the library's day view
            // divides each hour by its time slot interval and scrolls the time slots.
            int hours = Math.Max(0, Math.Min(24 - dayView.FirstVisibleHour, (rect.Bottom - slotsTop) / (slotHeight * 2)));
            for (int h = 0; h < hours; h++)
            {
                HourUIElement hour = new HourUIElement(this, dayView.FirstVisibleHour + h);
                hour.Rect = new Rectangle(rect.Left, slotsTop + h * slotHeight * 2, hourWidth, slotHeight * 2);
                ChildElements.Add(hour);
            }
            for (int i = 0; i < dates.Length; i++)
            {
                TimeSlotAreaUIElement slots = new TimeSlotAreaUIElement(this, dates[i]);
                slots.Rect = new Rectangle(rect.Left + hourWidth + i * columnWidth, slotsTop, columnWidth, hours * slotHeight * 2);
                ChildElements.Add(slots);
                DateTime dayStart = dates[i].AddHours(dayView.FirstVisibleHour);
                foreach (Appointment appointment in info.GetDay(dates[i], true).Appointments)
                {
                    if (!appointment.VisibleResolved || appointment.AllDayEvent || appointment.IsMultiDay)
                        continue;
                    // Each timed appointment is given the whole column width less its margins, so
                    // appointments at the same time are drawn over one another here, whereas the
                    // library's day view places concurrent appointments side by side.
                    double top = (appointment.StartDateTime - dayStart).TotalHours * slotHeight * 2;
                    double bottom = (appointment.EndDateTime - dayStart).TotalHours * slotHeight * 2;
                    if (bottom - top < slotHeight)
                        bottom = top + slotHeight;
                    if (bottom <= 0 || top >= slots.Rect.Height)
                        continue;
                    TimeSlotAppointmentUIElement element = new TimeSlotAppointmentUIElement(slots, appointment);
                    element.Rect = Rectangle.Intersect(slots.Rect, new Rectangle(slots.Rect.Left + 6, slots.Rect.Top + (int)top, slots.Rect.Width - 8, (int)(bottom - top)));
                    slots.ChildElements.Add(element);
                }
            }
        }
    }
}

namespace Infragistics.Win.UltraWinSchedule.DayView
{
    // The header of a date: its day and date, in the piece's day header appearance.
    public class DayHeaderUIElement : UIElement
    {
        // The headers' font when no appearance gives one.
        public const string FONT_NAME = "Tahoma";
        public const float FONT_SIZE = 8.25f;

        private readonly DateTime date;

        public DayHeaderUIElement(UIElement parent, DateTime date) : base(parent)
        {
            this.date = date;
            PrimaryContext = date;
        }

        public string Text
        {
            get { return date.ToString("dddd d", CultureInfo.CurrentCulture); }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraDayView)Control).ResolveDayHeaderAppearance(date, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, Text, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled),
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
        }
    }

    // The area of the all-day events, across the dates.
    public class AllDayEventAreaUIElement : UIElement
    {
        public AllDayEventAreaUIElement(UIElement parent) : base(parent)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraDayView)Control).ResolveAllDayEventAreaAppearance(ref appData, ref requestedProps);
        }
    }

    // An all-day or multi-day appointment, or a holiday, in the all-day event area.
    public class AllDayEventUIElement : UIElement
    {
        // The all-day events' font when no appearance gives one.
        public const string FONT_NAME = "Tahoma";
        public const float FONT_SIZE = 8.25f;

        public AllDayEventUIElement(UIElement parent, object allDayEvent) : base(parent)
        {
            PrimaryContext = allDayEvent;
        }

        public string Text
        {
            get
            {
                Appointment appointment = PrimaryContext as Appointment;
                return appointment != null ? appointment.Subject : ((Holiday)PrimaryContext).Subject;
            }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        public override ISelectableItem SelectableItem
        {
            get { return PrimaryContext as ISelectableItem; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraDayView)Control).ResolveAllDayEventAppearance(PrimaryContext, ref appData, ref requestedProps, true);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, Text, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled),
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
        }
    }

    // The label of an hour beside the time slots.
    public class HourUIElement : UIElement
    {
        private readonly int hour;

        public HourUIElement(UIElement parent, int hour) : base(parent)
        {
            this.hour = hour;
        }

        public int Hour
        {
            get { return hour; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        // The hour's font size and alignment unless an appearance gave them: larger for the hour itself.
        public static void SetFontAppearanceDefaults(bool useLargeFont, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if ((requestedProps & AppearancePropFlags.FontSize) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.FontSize))
            {
                appData.FontData.SizeInPoints = useLargeFont ? 14f : 8.25f;
                requestedProps &= ~AppearancePropFlags.FontSize;
            }
            if ((requestedProps & AppearancePropFlags.TextHAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
            {
                appData.TextHAlign = HAlign.Right;
                requestedProps &= ~AppearancePropFlags.TextHAlign;
            }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraDayView)Control).ResolveHourElementAppearance(ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, hour.ToString("00", CultureInfo.CurrentCulture), drawParams.Font, RectInsideBorders,
                drawParams.AppearanceData.GetForeColor(Enabled), TextFormatFlags.Right | TextFormatFlags.Top | TextFormatFlags.SingleLine);
        }
    }

    // The time slots of a date.
    public class TimeSlotAreaUIElement : UIElement
    {
        public TimeSlotAreaUIElement(UIElement parent, DateTime date) : base(parent)
        {
            PrimaryContext = date;
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            // Every slot of the date gets the working-hour back colour in this stub, whatever the
            // hour; the library's day view shades non-working hours in a different colour.
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = Outlook2003Colors.WorkingHourTimeSlotBackColor;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            base.InitAppearance(ref appData, ref requestedProps);
        }
    }

    // A timed appointment in the time slots of its date.
    public class TimeSlotAppointmentUIElement : UIElement
    {
        public TimeSlotAppointmentUIElement(UIElement parent, Appointment appointment) : base(parent)
        {
            PrimaryContext = appointment;
        }

        public Appointment Appointment
        {
            get { return (Appointment)PrimaryContext; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        public override ISelectableItem SelectableItem
        {
            get { return Appointment; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraDayView)Control).ResolveAppointmentAppearance(Appointment, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, Appointment.Subject, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled),
                TextFormatFlags.Left | TextFormatFlags.Top | TextFormatFlags.WordBreak | TextFormatFlags.EndEllipsis);
        }
    }
}
