// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// days, weeks, months and years of a calendar information component, and its days of the week. A day
// answers which appointments, notes and holidays fall on it; it can be selected and activated.

using System;
using System.Collections;
using System.Globalization;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>A date of the calendar.</summary>
    public class Day : ISelectableItem
    {
        private readonly UltraCalendarInfo calendarInfo;
        private readonly DateTime date;
        private AlternateDay alternateSelectableItem;

        internal Day(UltraCalendarInfo calendarInfo, DateTime date)
        {
            this.calendarInfo = calendarInfo;
            this.date = date.Date;
        }

        public DateTime Date
        {
            get { return date; }
        }

        public DayOfWeek DayOfWeek
        {
            get { return calendarInfo.DaysOfWeek[date.DayOfWeek]; }
        }

        public bool Enabled
        {
            get { return calendarInfo.IsDateEnabled(date); }
        }

        // The appointments that take part of the day's logical day, earliest first.
        public AppointmentsSubsetCollection Appointments
        {
            get
            {
                DateTime start, end;
                calendarInfo.GetLogicalDayExtent(date, out start, out end);
                ArrayList sorted = new ArrayList(calendarInfo.GetAppointmentsInRange(start, end).List);
                sorted.Sort(new StartComparer());
                AppointmentsSubsetCollection result = new AppointmentsSubsetCollection();
                foreach (Appointment appointment in sorted)
                    result.Add(appointment);
                return result;
            }
        }

        public NotesSubsetCollection Notes
        {
            get { return calendarInfo.GetNotesInRange(date, date); }
        }

        public HolidaysSubsetCollection Holidays
        {
            get { return calendarInfo.GetHolidaysInRange(date, date); }
        }

        public bool Selected
        {
            get { return calendarInfo.IsDaySelected(this); }
            set { calendarInfo.SetDaySelected(this, value); }
        }

        public bool IsSelected
        {
            get { return Selected; }
        }

        // A day can be selected when it can be used.
        public bool IsSelectable
        {
            get { return Enabled; }
        }

        // True when the day is the calendar's active day.
        public bool Activated
        {
            get { return calendarInfo.ActiveDay == this; }
            set
            {
                if (value)
                    calendarInfo.ActiveDay = this;
            }
        }

        // The item that stands for the day in the alternate selection of date ranges.
        public ISelectableItem AlternateSelectableItem
        {
            get
            {
                if (alternateSelectableItem == null)
                    alternateSelectableItem = new AlternateDay(this);
                return alternateSelectableItem;
            }
        }

        public override string ToString()
        {
            return date.ToShortDateString();
        }

        private class StartComparer : IComparer
        {
            public int Compare(object x, object y)
            {
                return ((Appointment)x).StartDateTime.CompareTo(((Appointment)y).StartDateTime);
            }
        }

        private class AlternateDay : ISelectableItem
        {
            private readonly Day day;

            public AlternateDay(Day day)
            {
                this.day = day;
            }

            public bool IsSelected
            {
                get { return day.Selected; }
            }

            public bool IsSelectable
            {
                get { return day.Enabled; }
            }
        }
    }

    /// <summary>The seven days from a first day of the week.</summary>
    public class Week : ISelectableItem
    {
        private readonly UltraCalendarInfo calendarInfo;
        private readonly DateTime firstDate;
        private readonly int weekNumber;

        internal Week(UltraCalendarInfo calendarInfo, DateTime firstDate, int weekNumber)
        {
            this.calendarInfo = calendarInfo;
            this.firstDate = firstDate;
            this.weekNumber = weekNumber;
        }

        public int WeekNumber
        {
            get { return weekNumber; }
        }

        public DateTime FirstDate
        {
            get { return firstDate; }
        }

        public Day[] Days
        {
            get
            {
                Day[] days = new Day[7];
                for (int i = 0; i < 7; i++)
                    days[i] = calendarInfo.GetDay(firstDate.AddDays(i), true);
                return days;
            }
        }

        // A week counts as selected when all its days are.
        public bool IsSelected
        {
            get
            {
                foreach (Day day in Days)
                {
                    if (!day.Selected)
                        return false;
                }
                return true;
            }
        }

        public bool IsSelectable
        {
            get { return true; }
        }
    }

    public class Year
    {
        private readonly int yearNumber;

        internal Year(int yearNumber)
        {
            this.yearNumber = yearNumber;
        }

        public int YearNumber
        {
            get { return yearNumber; }
        }
    }

    /// <summary>A month of a year.</summary>
    public class Month : ISelectableItem
    {
        private readonly UltraCalendarInfo calendarInfo;
        private readonly Year year;
        private readonly int monthNumber;

        internal Month(UltraCalendarInfo calendarInfo, int year, int monthNumber)
        {
            this.calendarInfo = calendarInfo;
            this.year = new Year(year);
            this.monthNumber = monthNumber;
        }

        public Year Year
        {
            get { return year; }
        }

        public int MonthNumber
        {
            get { return monthNumber; }
        }

        public int DaysInMonth
        {
            get { return DateTime.DaysInMonth(year.YearNumber, monthNumber); }
        }

        // A month counts as selected when all its days are.
        public bool IsSelected
        {
            get
            {
                for (int i = 0; i < DaysInMonth; i++)
                {
                    if (!calendarInfo.GetDay(new DateTime(year.YearNumber, monthNumber, i + 1), true).Selected)
                        return false;
                }
                return true;
            }
        }

        public bool IsSelectable
        {
            get { return true; }
        }

        public override bool Equals(object obj)
        {
            Month other = obj as Month;
            return !ReferenceEquals(other, null) && other.calendarInfo == calendarInfo && other.year.YearNumber == year.YearNumber && other.monthNumber == monthNumber;
        }

        public override int GetHashCode()
        {
            return year.YearNumber * 12 + monthNumber;
        }

        public static bool operator ==(Month a, Month b)
        {
            return ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);
        }

        public static bool operator !=(Month a, Month b)
        {
            return !(a == b);
        }
    }

    /// <summary>A day of the week of the calendar: whether it is shown, and its names.</summary>
    public class DayOfWeek
    {
        // The pieces name these in this namespace, where DayOfWeek is this class: they mean the system's days.
        public const System.DayOfWeek Sunday = System.DayOfWeek.Sunday;
        public const System.DayOfWeek Saturday = System.DayOfWeek.Saturday;

        private readonly DaysOfWeekCollection owner;
        private readonly DayOfWeekEnum dayOfTheWeek;
        private bool visible = true;
        private bool enabled = true;

        internal DayOfWeek(DaysOfWeekCollection owner, DayOfWeekEnum dayOfTheWeek)
        {
            this.owner = owner;
            this.dayOfTheWeek = dayOfTheWeek;
        }

        public DayOfWeekEnum DayOfTheWeek
        {
            get { return dayOfTheWeek; }
        }

        public bool Visible
        {
            get { return visible; }
            set
            {
                if (visible == value)
                    return;
                visible = value;
                owner.Changed();
            }
        }

        public bool Enabled
        {
            get { return enabled; }
            set
            {
                if (enabled == value)
                    return;
                enabled = value;
                owner.Changed();
            }
        }

        // The culture's day name.
        public string LongDescriptionResolved
        {
            get { return CultureInfo.CurrentCulture.DateTimeFormat.GetDayName((System.DayOfWeek)dayOfTheWeek); }
        }

        public string ShortDescriptionResolved
        {
            get { return CultureInfo.CurrentCulture.DateTimeFormat.GetAbbreviatedDayName((System.DayOfWeek)dayOfTheWeek); }
        }

        public override string ToString()
        {
            return LongDescriptionResolved;
        }
    }

    /// <summary>The seven days of the week of a calendar, Sunday first.</summary>
    public class DaysOfWeekCollection : IEnumerable
    {
        private readonly UltraCalendarInfo calendarInfo;
        private readonly DayOfWeek[] days = new DayOfWeek[7];

        internal DaysOfWeekCollection(UltraCalendarInfo calendarInfo)
        {
            this.calendarInfo = calendarInfo;
            for (int i = 0; i < 7; i++)
                days[i] = new DayOfWeek(this, (DayOfWeekEnum)i);
        }

        public DayOfWeek this[DayOfWeekEnum day]
        {
            get { return days[(int)day]; }
        }

        public DayOfWeek this[System.DayOfWeek day]
        {
            get { return days[(int)day]; }
        }

        public IEnumerator GetEnumerator()
        {
            return days.GetEnumerator();
        }

        internal void Changed()
        {
            calendarInfo.NotifyPropChange(PropertyIds.DaysOfWeek, this);
        }
    }
}
