// Example: puts 006's entry points to work on input made here, and prints what they computed: an
// UltraMonthViewSingle and an UltraDayView on a form, bound to an UltraCalendarInfo holding a few
// appointments and a note, laid out (the weeks, days and appointment elements the pieces create) and
// driven by a key action and a hit test; AppointmentsDataBinding and NotesDataBinding filling a
// calendar from DataTables; and NullableDateTimeEditor's value conversion.
// Usage (needs a display, e.g. under Xvfb): mono bin/Debug/Schedule.exe

using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Day = Infragistics.Win.UltraWinSchedule.Day;
using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Win.UltraWinSchedule.MonthViewSingle;

internal static class Program
{
    private static readonly DateTime Day13 = new DateTime(2024, 3, 13);

    // With "--wait SECONDS" the form stays open that long at the end, to be looked at.
    [STAThread]
    private static int Main(string[] args)
    {
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US");
        UltraCalendarInfo info = new UltraCalendarInfo();
        info.FirstDayOfWeek = Infragistics.Win.UltraWinSchedule.FirstDayOfWeek.Sunday;
        info.Appointments.Add(Day13.AddHours(9), Day13.AddHours(10.5), "Dimmer test");
        info.Appointments.Add(Day13.AddHours(19), Day13.AddHours(19.5), "Scene: Evening");
        info.Appointments.Add(Day13.AddDays(1).AddHours(14), Day13.AddDays(1).AddHours(15), "Firmware update");
        Appointment vacation = info.Appointments.Add(Day13.AddDays(5), Day13.AddDays(8), "Vacation lights");
        vacation.AllDayEvent = true;
        info.Notes.Add(Day13.AddHours(6.2), "Sunrise 6:12 am");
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
            Application.DoEvents();

            MonthView(monthView, info);
            DayView(dayView, info);
            if (args.Length == 2 && args[0] == "--wait")
            {
                DateTime end = DateTime.Now.AddSeconds(int.Parse(args[1], CultureInfo.InvariantCulture));
                while (DateTime.Now < end)
                {
                    Application.DoEvents();
                    Thread.Sleep(50);
                }
            }
        }
        DataBinding();
        Editor();
        return 0;
    }

    private static string R(Rectangle r)
    {
        return string.Format("({0},{1} {2}x{3})", r.X, r.Y, r.Width, r.Height);
    }

    private static void MonthView(UltraMonthViewSingle monthView, UltraCalendarInfo info)
    {
        Console.WriteLine("== Month view (first visible day {0:ddd d MMM yyyy}, {1} weeks)", monthView.FirstVisibleDay.Date, monthView.VisibleWeeks);
        UIElement main = monthView.UIElement;
        DayOfWeekHeaderAreaUIElement headers = (DayOfWeekHeaderAreaUIElement)main.GetDescendant(typeof(DayOfWeekHeaderAreaUIElement));
        Console.Write("day-of-week headers:");
        foreach (UIElement e in headers.ChildElements)
            Console.Write(" [" + ((DayOfWeekHeaderUIElement)e).Text + "]");
        Console.WriteLine();
        MonthAreaUIElement monthArea = (MonthAreaUIElement)main.GetDescendant(typeof(MonthAreaUIElement));
        foreach (UIElement w in monthArea.ChildElements)
        {
            WeekUIElement week = (WeekUIElement)w;
            Console.Write("week {0} {1}:", week.VisiblePosition, R(week.Rect));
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
                        if (a == null)
                            continue;
                        SingleDayAppointmentTimeRangeUIElement time = (SingleDayAppointmentTimeRangeUIElement)a.GetDescendant(typeof(SingleDayAppointmentTimeRangeUIElement));
                        TextUIElement timeText = time != null ? (TextUIElement)time.GetDescendant(typeof(TextUIElement)) : null;
                        Console.WriteLine("  {0:ddd d}: appointment \"{1}\" {2} time \"{3}\"", day.Date, a.Appointment.Subject, R(a.Rect), timeText != null ? timeText.Text : "");
                    }
                }
                MultiDayAppointmentUIElement multi = e as MultiDayAppointmentUIElement;
                if (multi != null)
                    Console.WriteLine("  multi-day appointment \"{0}\" {1} start shown {2}, end shown {3}", multi.Appointment.Subject, R(multi.Rect), multi.HasStartDate, multi.HasEndDate);
                NoteUIElement note = e as NoteUIElement;
                if (note != null)
                    Console.WriteLine("  note \"{0}\" placed by its day at {1}", note.Note.Description, R(note.Rect));
                MoreActivityIndicatorUIElement more = e as MoreActivityIndicatorUIElement;
                if (more != null)
                    Console.WriteLine("  {0:ddd d}: more activities than fit", more.Date);
            }
        }

        // A hit test through the month view's own lookups, at the middle of the first appointment.
        SingleDayAppointmentUIElement first = (SingleDayAppointmentUIElement)monthArea.GetDescendant(typeof(SingleDayAppointmentUIElement), info.Appointments[0]);
        Point center = new Point(first.Rect.Left + first.Rect.Width / 2, first.Rect.Top + first.Rect.Height / 2);
        Console.WriteLine("appointment at {0},{1}: \"{2}\"; day there: {3:d}; week number there: {4}", center.X, center.Y,
            monthView.GetAppointmentFromPoint(center).Subject, monthView.GetDayFromPoint(center).Date, monthView.GetWeekFromPoint(center).WeekNumber);

        // Keys: the state the mappings are checked against, then NextDay and a week down.
        Console.WriteLine("state: {0}", monthView.CurrentState);
        monthView.PerformAction(UltraMonthViewSingleAction.NextDay, false, false);
        Console.WriteLine("after NextDay: active day {0:d}, selected {1}", info.ActiveDay.Date, Dates(info.SelectedDays));
        monthView.PerformAction(UltraMonthViewSingleAction.SameDayOfWeekInNextWeek, true, false);
        Console.WriteLine("after Shift+Down: active day {0:d}, selected {1}", info.ActiveDay.Date, Dates(info.SelectedDays));
        monthView.ScrollDayIntoView(new DateTime(2024, 5, 20), true);
        Console.WriteLine("scrolled to 20 May as the first week: first visible day {0:d}", monthView.FirstVisibleDay.Date);
    }

    private static string Dates(Day[] days)
    {
        string[] texts = new string[days.Length];
        for (int i = 0; i < days.Length; i++)
            texts[i] = days[i].Date.ToString("d MMM", CultureInfo.CurrentCulture);
        return "[" + string.Join(", ", texts) + "]";
    }

    private static void DayView(UltraDayView dayView, UltraCalendarInfo info)
    {
        info.ActiveDay = info.GetDay(Day13.AddDays(5), true);
        foreach (Day day in info.SelectedDays)
            day.Selected = false;
        info.GetDay(Day13, true).Selected = true;
        info.GetDay(Day13.AddDays(5), true).Selected = true;
        Console.WriteLine("== Day view ({0} dates)", dayView.VisibleDates.Length);
        Print(dayView.UIElement, "");
        AllDayEventUIElement allDay = (AllDayEventUIElement)dayView.UIElement.GetDescendant(typeof(AllDayEventUIElement));
        Console.WriteLine("all-day event back colour: {0}", BackColor(allDay));
        ((Appointment)allDay.AllDayEvent).Selected = true;
        Console.WriteLine("selected, its back colour: {0}", BackColor(allDay));
    }

    private static string BackColor(UIElement element)
    {
        AppearanceData appData = new AppearanceData();
        AppearancePropFlags flags = AppearancePropFlags.BackColor;
        element.ResolveAppearance(ref appData, ref flags);
        return appData.BackColor.IsKnownColor ? appData.BackColor.Name : "#" + appData.BackColor.ToArgb().ToString("X8");
    }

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
        DataTable appointments = new DataTable("Events");
        appointments.Columns.Add("Start", typeof(string));
        appointments.Columns.Add("End", typeof(string));
        appointments.Columns.Add("Name", typeof(string));
        appointments.Columns.Add("AllDay", typeof(bool));
        appointments.Rows.Add("13.03.2024 07:30", "13.03.2024 08:00", "Porch light on", false);
        appointments.Rows.Add("16.03.2024 00:00", "18.03.2024 00:00", "Away", true);
        appointments.Rows.Add("not a date", "13.03.2024 08:00", "Bad row", false);
        DataTable notes = new DataTable("Notes");
        notes.Columns.Add("When", typeof(DateTime));
        notes.Columns.Add("Text", typeof(string));
        notes.Rows.Add(Day13.AddHours(18.5), "Sunset 6:30 pm");

        UltraCalendarInfo info = new UltraCalendarInfo();
        AppointmentsDataBinding bindings = info.DataBindingsForAppointments;
        bindings.StartDateTimeMember = "Events.Start";
        bindings.EndDateTimeMember = "End";
        bindings.SubjectMember = "Name";
        bindings.AllDayEventMember = "AllDay";
        bindings.DateTimeFormatString = "dd.MM.yyyy HH:mm";
        bindings.SetDataBinding(appointments, string.Empty);
        NotesDataBinding noteBindings = info.DataBindingsForNotes;
        noteBindings.DateMember = "When";
        noteBindings.DescriptionMember = "Text";
        noteBindings.SetDataBinding(notes, string.Empty);
        Console.WriteLine("start member \"{0}\"; {1} rows give {2} appointments:", bindings.StartDateTimeMember, appointments.Rows.Count, info.Appointments.Count);
        foreach (Appointment a in info.Appointments)
            Console.WriteLine("  {0:g} - {1:g} \"{2}\"{3}", a.StartDateTime, a.EndDateTime, a.Subject, a.AllDayEvent ? " (all day, multi-day " + a.IsMultiDay + ")" : "");
        appointments.Rows.Add("14.03.2024 21:00", "14.03.2024 21:15", "Night scene", false);
        Console.WriteLine("row added: {0} appointments; on 14 Mar: \"{1}\"", info.Appointments.Count, info.GetDay(Day13.AddDays(1), true).Appointments[0].Subject);
        Console.WriteLine("notes: {0} \"{1}\" on {2:g}", info.Notes.Count, info.Notes[0].Description, info.Notes[0].Date);
        Console.WriteLine("bindings to keep: appointments {0}, notes {1}", bindings.ShouldSerialize(), noteBindings.ShouldSerialize());
    }

    // Answers the editor's drop-down as a person would: picks a date in the calendar it shows (or closes it).
    private class EditorService : ITypeDescriptorContext, IWindowsFormsEditorService
    {
        private readonly DateTime? pick;

        public EditorService(DateTime? pick)
        {
            this.pick = pick;
        }

        public object GetService(Type serviceType)
        {
            return serviceType == typeof(IWindowsFormsEditorService) ? this : null;
        }

        // A click on a day of the calendar selects it and raises DateSelected, which the editor takes.
        public void DropDownControl(Control control)
        {
            MonthCalendar calendar = Find(control);
            if (!pick.HasValue || calendar == null)
                return;
            calendar.SetDate(pick.Value);
            typeof(MonthCalendar).GetMethod("OnDateSelected", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(calendar, new object[] { new DateRangeEventArgs(pick.Value, pick.Value) });
        }

        public IContainer Container { get { return null; } }
        public object Instance { get { return null; } }
        public PropertyDescriptor PropertyDescriptor { get { return null; } }
        public bool OnComponentChanging() { return true; }
        public void OnComponentChanged() { }

        private static MonthCalendar Find(Control control)
        {
            if (control is MonthCalendar)
                return (MonthCalendar)control;
            foreach (Control child in control.Controls)
            {
                MonthCalendar found = Find(child);
                if (found != null)
                    return found;
            }
            return null;
        }

        public void CloseDropDown()
        {
        }

        public DialogResult ShowDialog(Form dialog)
        {
            return DialogResult.Cancel;
        }
    }

    private static string Show(object value)
    {
        return value == null ? "null" : value == DBNull.Value ? "DBNull" : value is string ? "\"" + value + "\"" : ((DateTime)value).ToString("d", CultureInfo.CurrentCulture);
    }

    private static void Editor()
    {
        Console.WriteLine("== NullableDateTimeEditor");
        NullableDateTimeEditor editor = new NullableDateTimeEditor();
        EditorService cancel = new EditorService(null);
        EditorService pick = new EditorService(new DateTime(2024, 4, 1));
        foreach (object value in new object[] { null, DBNull.Value, "", Day13 })
        {
            Console.WriteLine("{0}: closed without a pick -> {1}; 1 Apr picked -> {2}", Show(value),
                Show(editor.EditValue(cancel, cancel, value)), Show(editor.EditValue(pick, pick, value)));
        }
    }
}
