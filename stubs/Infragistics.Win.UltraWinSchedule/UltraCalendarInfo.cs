// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// calendar information component. It keeps the appointments, notes, holidays and owners (the program
// adds appointments and notes to it), the days of the week and the first day of the week, the active
// day and the selected days and activities, and answers which activities fall on a day or in a range.
// Every change is told to the controls bound to it through CalendarInfoChanged.

using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>Keeps a calendar's appointments, notes, holidays and owners, and its days.</summary>
    public class UltraCalendarInfo : Component
    {
        private readonly AppointmentsCollection appointments;
        private readonly NotesCollection notes;
        private readonly HolidaysCollection holidays;
        private readonly OwnersCollection owners;
        private readonly DaysOfWeekCollection daysOfWeek;
        private readonly Hashtable days = new Hashtable();
        private readonly Hashtable weeks = new Hashtable();
        private readonly SelectedAppointmentsCollection selectedAppointments;
        private readonly SelectedNotesCollection selectedNotes;
        private readonly SelectedHolidaysCollection selectedHolidays;
        private readonly ArrayList selectedDays = new ArrayList();
        private AppointmentsDataBinding dataBindingsForAppointments;
        private NotesDataBinding dataBindingsForNotes;
        private OwnersDataBinding dataBindingsForOwners;
        private FirstDayOfWeek firstDayOfWeek = FirstDayOfWeek.Default;
        private DateTime minDate = new DateTime(1900, 1, 1);
        private DateTime maxDate = new DateTime(2100, 12, 31);
        private TimeSpan logicalDayOffset = TimeSpan.Zero;
        private TimeSpan logicalDayDuration = TimeSpan.FromDays(1);
        private Day activeDay;
        private bool allowRecurringAppointments = true;
        private CalendarInfoCategories saveSettingsCategories = CalendarInfoCategories.All;

        /// <summary>Raised with the change whenever something the calendar keeps changes.</summary>
        public event CalendarInfoChangedEventHandler CalendarInfoChanged;

        public UltraCalendarInfo()
        {
            appointments = new AppointmentsCollection(this);
            notes = new NotesCollection(this);
            holidays = new HolidaysCollection(this);
            owners = new OwnersCollection(this);
            daysOfWeek = new DaysOfWeekCollection(this);
            selectedAppointments = new SelectedAppointmentsCollection(this);
            selectedNotes = new SelectedNotesCollection(this);
            selectedHolidays = new SelectedHolidaysCollection(this);
        }

        public AppointmentsCollection Appointments
        {
            get { return appointments; }
        }

        public NotesCollection Notes
        {
            get { return notes; }
        }

        public HolidaysCollection Holidays
        {
            get { return holidays; }
        }

        public OwnersCollection Owners
        {
            get { return owners; }
        }

        // The owners shown by the controls: the unassigned owner and the visible owners added, in order.
        public VisibleOwnersCollection VisibleOwners
        {
            get { return new VisibleOwnersCollection(owners); }
        }

        public DaysOfWeekCollection DaysOfWeek
        {
            get { return daysOfWeek; }
        }

        public SelectedAppointmentsCollection SelectedAppointments
        {
            get { return selectedAppointments; }
        }

        public SelectedNotesCollection SelectedNotes
        {
            get { return selectedNotes; }
        }

        public SelectedHolidaysCollection SelectedHolidays
        {
            get { return selectedHolidays; }
        }

        // The selected days, in the order they were selected.
        public Day[] SelectedDays
        {
            get { return (Day[])selectedDays.ToArray(typeof(Day)); }
        }

        public AppointmentsDataBinding DataBindingsForAppointments
        {
            get
            {
                if (dataBindingsForAppointments == null)
                    dataBindingsForAppointments = new AppointmentsDataBinding(this);
                return dataBindingsForAppointments;
            }
        }

        public NotesDataBinding DataBindingsForNotes
        {
            get
            {
                if (dataBindingsForNotes == null)
                    dataBindingsForNotes = new NotesDataBinding(this);
                return dataBindingsForNotes;
            }
        }

        public OwnersDataBinding DataBindingsForOwners
        {
            get
            {
                if (dataBindingsForOwners == null)
                    dataBindingsForOwners = new OwnersDataBinding(this);
                return dataBindingsForOwners;
            }
        }

        public bool AllowRecurringAppointments
        {
            get { return allowRecurringAppointments; }
            set { allowRecurringAppointments = value; }
        }

        public CalendarInfoCategories SaveSettingsCategories
        {
            get { return saveSettingsCategories; }
            set { saveSettingsCategories = value; }
        }

        public FirstDayOfWeek FirstDayOfWeek
        {
            get { return firstDayOfWeek; }
            set
            {
                if (firstDayOfWeek == value)
                    return;
                firstDayOfWeek = value;
                weeks.Clear();
                NotifyPropChange(PropertyIds.FirstDayOfWeek, null);
            }
        }

        // The first day of the week as a System.DayOfWeek; Default takes the current culture's.
        public System.DayOfWeek FirstDayOfWeekResolved
        {
            get
            {
                if (firstDayOfWeek == FirstDayOfWeek.Default)
                    return CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek;
                return (System.DayOfWeek)((int)firstDayOfWeek - 1);
            }
        }

        public DateTime MinDate
        {
            get { return minDate; }
            set { minDate = value.Date; }
        }

        public DateTime MaxDate
        {
            get { return maxDate; }
            set { maxDate = value.Date; }
        }

        // How far a logical day starts after midnight, and how long it lasts.
        public TimeSpan LogicalDayOffset
        {
            get { return logicalDayOffset; }
            set { logicalDayOffset = value; }
        }

        public TimeSpan LogicalDayDuration
        {
            get { return logicalDayDuration; }
            set { logicalDayDuration = value; }
        }

        // The day that has the focus in the controls; today until one is activated.
        public Day ActiveDay
        {
            get
            {
                if (activeDay == null)
                    activeDay = GetDay(DateTime.Today, true);
                return activeDay;
            }
            set
            {
                if (value == null || value == activeDay)
                    return;
                activeDay = value;
                NotifyPropChange(PropertyIds.ActiveDay, null);
            }
        }

        public bool NextDayIsInMinMaxRange
        {
            get { return ActiveDay.Date.AddDays(1) <= maxDate; }
        }

        public bool PreviousDayIsInMinMaxRange
        {
            get { return ActiveDay.Date.AddDays(-1) >= minDate; }
        }

        public static DateTime RemoveTime(DateTime date)
        {
            return date.Date;
        }

        // True when the date is within MinDate..MaxDate and its day of the week is enabled.
        public bool IsDateEnabled(DateTime date)
        {
            date = date.Date;
            return date >= minDate && date <= maxDate && daysOfWeek[date.DayOfWeek].Enabled;
        }

        // The day object of the date; made (and kept) when create is set or an activity falls on the
        // date, else null when there is none yet.
        public Day GetDay(DateTime date, bool create)
        {
            date = date.Date;
            Day day = (Day)days[date];
            if (day == null && (create || HasActivity(date)))
            {
                day = new Day(this, date);
                days[date] = day;
            }
            return day;
        }

        private bool HasActivity(DateTime date)
        {
            DateTime start, end;
            GetLogicalDayExtent(date, out start, out end);
            if (GetAppointmentsInRange(start, end).Count > 0)
                return true;
            return GetNotesInRange(date, date).Count > 0 || GetHolidaysInRange(date, date).Count > 0;
        }

        // The week that holds the date, numbered by the culture's rule from the first day of the week.
        public Week GetWeek(DateTime date)
        {
            date = date.Date;
            System.DayOfWeek first = FirstDayOfWeekResolved;
            int back = ((int)date.DayOfWeek - (int)first + 7) % 7;
            DateTime start = date.AddDays(-back);
            Week week = (Week)weeks[start];
            if (week == null)
            {
                int number = CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(date,
                    CultureInfo.CurrentCulture.DateTimeFormat.CalendarWeekRule, first);
                week = new Week(this, start, number);
                weeks[start] = week;
            }
            return week;
        }

        // The logical day that the date falls in, from its start to its end.
        public void GetLogicalDayExtent(DateTime date, out DateTime logicalDayStart, out DateTime logicalDayEnd)
        {
            logicalDayStart = date.Date.Add(logicalDayOffset);
            if (logicalDayStart > date)
                logicalDayStart = logicalDayStart.AddDays(-1);
            logicalDayEnd = logicalDayStart.Add(logicalDayDuration);
        }

        // Moves a date to the start of its logical day.
        public void ApplyLogicalDayOffset(ref DateTime date)
        {
            date = date.Date.Add(logicalDayOffset);
        }

        public bool DoesDateRangeIntersectWithAnyLogicalDay(DateTime start, DateTime end)
        {
            return end >= start;
        }

        // True when a visible appointment, note or holiday falls on the day of the date.
        public bool DoesDateRangeHaveVisibleActivity(DateTime date)
        {
            DateTime start, end;
            GetLogicalDayExtent(date.Date, out start, out end);
            return DoesDateRangeHaveVisibleActivity(start, end, true);
        }

        // True when a visible appointment (or, with includeHolidaysAndNotes, note or holiday) falls within start..end.
        public bool DoesDateRangeHaveVisibleActivity(DateTime start, DateTime end, bool includeHolidaysAndNotes)
        {
            foreach (Appointment appointment in appointments)
            {
                if (appointment.VisibleResolved && appointment.Overlaps(start, end))
                    return true;
            }
            if (!includeHolidaysAndNotes)
                return false;
            foreach (Note note in notes)
            {
                if (note.VisibleResolved && note.Date.Date >= start.Date && note.Date.Date < end)
                    return true;
            }
            foreach (Holiday holiday in holidays)
            {
                if (holiday.Visible && holiday.StartDate <= end.Date && holiday.EndDate >= start.Date)
                    return true;
            }
            return false;
        }

        public AppointmentsSubsetCollection GetAppointmentsInRange(DateTime start, DateTime end)
        {
            AppointmentsSubsetCollection result = new AppointmentsSubsetCollection();
            foreach (Appointment appointment in appointments)
            {
                if (appointment.Overlaps(start, end))
                    result.Add(appointment);
            }
            return result;
        }

        public NotesSubsetCollection GetNotesInRange(DateTime start, DateTime end)
        {
            NotesSubsetCollection result = new NotesSubsetCollection();
            foreach (Note note in notes)
            {
                if (note.Date.Date >= start.Date && note.Date.Date <= end.Date)
                    result.Add(note);
            }
            return result;
        }

        public HolidaysSubsetCollection GetHolidaysInRange(DateTime start, DateTime end)
        {
            HolidaysSubsetCollection result = new HolidaysSubsetCollection();
            foreach (Holiday holiday in holidays)
            {
                if (holiday.StartDate <= end.Date && holiday.EndDate >= start.Date)
                    result.Add(holiday);
            }
            return result;
        }

        // Selects or unselects a day; the order of selection is kept.
        internal void SetDaySelected(Day day, bool selected)
        {
            if (selected == selectedDays.Contains(day))
                return;
            if (selected)
                selectedDays.Add(day);
            else
                selectedDays.Remove(day);
            NotifyPropChange(PropertyIds.SelectedDays, null);
        }

        internal bool IsDaySelected(Day day)
        {
            return selectedDays.Contains(day);
        }

        // Tells the bound controls of a change: the id and the object that changed.
        internal void NotifyPropChange(PropertyIds id, object source)
        {
            CalendarInfoChangedEventHandler handler = CalendarInfoChanged;
            if (handler != null)
                handler(this, new CalendarInfoChangedEventArgs(new PropChangeInfo(source ?? this, id, null)));
        }
    }

    public delegate void CalendarInfoChangedEventHandler(object sender, CalendarInfoChangedEventArgs e);

    /// <summary>What changed in a calendar information component.</summary>
    public class CalendarInfoChangedEventArgs : EventArgs
    {
        private readonly PropChangeInfo propChangeInfo;

        public CalendarInfoChangedEventArgs(PropChangeInfo propChangeInfo)
        {
            this.propChangeInfo = propChangeInfo;
        }

        public PropChangeInfo PropChangeInfo
        {
            get { return propChangeInfo; }
        }
    }
}
