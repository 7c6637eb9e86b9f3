// Example: puts 006's entry points to work on input made here, and prints what they computed: an
// UltraMonthViewSingle and an UltraDayView on a form, bound to an UltraCalendarInfo holding a few
// appointments, laid out (the weeks, days and appointment elements the pieces create), one key action
// and one hit test; and AppointmentsDataBinding filling a calendar from a DataTable.
// Usage (needs a display, e.g. under Xvfb): mono bin/Debug/Schedule.exe

using System;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Win.UltraWinSchedule.MonthViewSingle;

/// <summary>
/// Main builds one UltraCalendarInfo that both views share, so the appointments show in each view,
/// and the NextDay action in MonthView moves info.ActiveDay, which is what gets printed afterwards.
/// </summary>
internal static class Program
{
    private static readonly DateTime Day13 = new DateTime(2024, 3, 13);

    [STAThread]
    private static int Main()
    {
        // A fixed en-US culture keeps the ddd, MMM, d and g formats below the same on every
        // machine.
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US");
        UltraCalendarInfo info = new UltraCalendarInfo();
        // The first day of the week decides which day starts each week row that the month view
        // prints.
        info.FirstDayOfWeek = Infragistics.Win.UltraWinSchedule.FirstDayOfWeek.Sunday;
        // AddHours(10.5) ends this appointment an hour and a half after its start. Being added
        // first, it is Appointments[0], which MonthView uses for the hit test.
        info.Appointments.Add(Day13.AddHours(9), Day13.AddHours(10.5), "Dimmer test");
        info.Appointments.Add(Day13.AddHours(19), Day13.AddHours(19.5), "Scene: Evening");
        // Starts five days after Day13 and ends three days later. As an all-day event spanning
        // days, it is the one the month loop may meet as a MultiDayAppointmentUIElement.
        Appointment vacation = info.Appointments.Add(Day13.AddDays(5), Day13.AddDays(8), "Vacation lights");
        vacation.AllDayEvent = true;
        info.ActiveDay = info.GetDay(Day13, true);

        using (Form form = new Form())
        {
            form.Text = "Schedule";
            form.StartPosition = FormStartPosition.Manual;
            form.Bounds = new Rectangle(20, 20, 1000, 540);
            UltraMonthViewSingle monthView = new UltraMonthViewSingle();
            monthView.Bounds = new Rectangle(10, 10, 660, 480);
            monthView.CalendarInfo = info;
            UltraDayView dayView = new UltraDayView();
            dayView.Bounds = new Rectangle(680, 10, 290, 480);
            dayView.CalendarInfo = info;
            form.Controls.Add(monthView);
            form.Controls.Add(dayView);
            form.Show();
            // DoEvents lets the shown form handle pending messages so the views have laid out
            // their elements before they are printed.
            Application.DoEvents();

            Console.WriteLine("== Day view");
            Print(dayView.UIElement, "");
            MonthView(monthView, info);
        }
        DataBinding();
        return 0;
    }

    private static string R(Rectangle r)
    {
        return string.Format("({0},{1} {2}x{3})", r.X, r.Y, r.Width, r.Height);
    }

    private static void MonthView(UltraMonthViewSingle monthView, UltraCalendarInfo info)
    {
        Console.WriteLine("== Month view (first visible day {0:ddd d MMM yyyy})", monthView.FirstVisibleDay.Date);
        // The loop casts each child of the month area to WeekUIElement, so any other child type
        // would throw InvalidCastException.
        MonthAreaUIElement monthArea = (MonthAreaUIElement)monthView.UIElement.GetDescendant(typeof(MonthAreaUIElement));
        foreach (UIElement w in monthArea.ChildElements)
        {
            WeekUIElement week = (WeekUIElement)w;
            Console.Write("week {0} {1}:", week.VisiblePosition, R(week.Rect));
            // Two passes over the same week: the first prints its day numbers on one line, and the
            // second prints the appointment elements inside each day plus any multi-day elements
            // placed directly on the week.
            foreach (UIElement e in week.ChildElements)
            {
                DayUIElement day = e as DayUIElement;
                if (day != null)
                    Console.Write(" {0}", ((DayNumberUIElement)day.GetDescendant(typeof(DayNumberUIElement))).Text);
            }
            Console.WriteLine();
            foreach (UIElement e in week.ChildElements)
            {
                DayUIElement day = e as DayUIElement;
                if (day != null)
                {
                    foreach (UIElement c in day.ChildElements)
                    {
                        SingleDayAppointmentUIElement a = c as SingleDayAppointmentUIElement;
                        if (a != null)
                            Console.WriteLine("  {0:ddd d}: appointment \"{1}\" {2}", day.Date, a.Appointment.Subject, R(a.Rect));
                    }
                }
                MultiDayAppointmentUIElement multi = e as MultiDayAppointmentUIElement;
                if (multi != null)
                    Console.WriteLine("  multi-day appointment \"{0}\" {1}", multi.Appointment.Subject, R(multi.Rect));
            }
        }

        // A hit test through the month view's own lookups, at the middle of the first appointment.
        SingleDayAppointmentUIElement first = (SingleDayAppointmentUIElement)monthArea.GetDescendant(typeof(SingleDayAppointmentUIElement), info.Appointments[0]);
        Point center = new Point(first.Rect.Left + first.Rect.Width / 2, first.Rect.Top + first.Rect.Height / 2);
        Console.WriteLine("appointment at {0},{1}: \"{2}\"", center.X, center.Y, monthView.GetAppointmentFromPoint(center).Subject);

        // A key action: the next day becomes the active one.
        monthView.PerformAction(UltraMonthViewSingleAction.NextDay, false, false);
        Console.WriteLine("after NextDay: active day {0:d}", info.ActiveDay.Date);
    }

    /// <summary>
    /// Prints the tree depth first, two spaces deeper per level. Hours are printed only when
    /// divisible by 4, so 8:00 shows and 9:00 does not, but every hour's children are still
    /// visited.
    /// </summary>
    private static void Print(UIElement element, string indent)
    {
        string text = element is DayHeaderUIElement ? " \"" + ((DayHeaderUIElement)element).Text + "\""
            : element is AllDayEventUIElement ? " \"" + ((AllDayEventUIElement)element).Text + "\""
            : element is TimeSlotAppointmentUIElement ? " \"" + ((TimeSlotAppointmentUIElement)element).Appointment.Subject + "\""
            : element is HourUIElement ? " " + ((HourUIElement)element).Hour + ":00" : "";
        if (!(element is HourUIElement) || ((HourUIElement)element).Hour % 4 == 0)
            Console.WriteLine("{0}{1}{2} {3}", indent, element.GetType().Name, text, R(element.Rect));
        foreach (UIElement child in element.ChildElements)
            Print(child, indent + "  ");
    }

    private static void DataBinding()
    {
        Console.WriteLine("== Data binding");
        // All three columns are strings, so the binding parses the dates using
        // DateTimeFormatString below. The first row matches that day-first format; the second
        // row's start does not.
        DataTable appointments = new DataTable("Events");
        appointments.Columns.Add("Start", typeof(string));
        appointments.Columns.Add("End", typeof(string));
        appointments.Columns.Add("Name", typeof(string));
        appointments.Rows.Add("13.03.2024 07:30", "13.03.2024 08:00", "Porch light on");
        appointments.Rows.Add("not a date", "13.03.2024 08:00", "Bad row");

        // A fresh calendar info, unconnected to the views above, so its Appointments hold only
        // what the binding made.
        UltraCalendarInfo info = new UltraCalendarInfo();
        AppointmentsDataBinding bindings = info.DataBindingsForAppointments;
        bindings.StartDateTimeMember = "Start";
        bindings.EndDateTimeMember = "End";
        bindings.SubjectMember = "Name";
        bindings.DateTimeFormatString = "dd.MM.yyyy HH:mm";
        bindings.SetDataBinding(appointments, string.Empty);
        // Comparing the row count with the appointment count shows what the binding did with the
        // unparsable row.
        Console.WriteLine("{0} rows give {1} appointments:", appointments.Rows.Count, info.Appointments.Count);
        foreach (Appointment a in info.Appointments)
            Console.WriteLine("  {0:g} - {1:g} \"{2}\"", a.StartDateTime, a.EndDateTime, a.Subject);
    }
}
