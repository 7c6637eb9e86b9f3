// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// property-grid support of the calendar's logical day (its offset from midnight and its length, shown
// as hours and minutes), and the print document of the schedule (pages of the calendar's days).

using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Printing;
using System.Globalization;

namespace Infragistics.Win.UltraWinSchedule
{
    // A time span as "h:mm" in the property grid.
    public class LogicalDayDurationTypeConverter : TimeSpanConverter
    {
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is TimeSpan)
            {
                TimeSpan span = (TimeSpan)value;
                return string.Format(CultureInfo.InvariantCulture, "{0}:{1:00}", (int)span.TotalHours, span.Minutes);
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }

    public class LogicalDayOffsetTypeConverter : LogicalDayDurationTypeConverter
    {
    }

    // The logical day's times are typed as text ("h:mm"), which the converters read.
    public class LogicalDayDurationTypeEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.None;
        }
    }

    public class LogicalDayOffsetTypeEditor : LogicalDayDurationTypeEditor
    {
    }

    /// <summary>Prints the calendar's days with their appointments and notes, a day to a block.</summary>
    public class UltraSchedulePrintDocument : PrintDocument
    {
        private UltraCalendarInfo calendarInfo;
        private SchedulePrintStyle printStyle = SchedulePrintStyle.Daily;
        private DateTime nextDate;

        public UltraCalendarInfo CalendarInfo
        {
            get { return calendarInfo; }
            set { calendarInfo = value; }
        }

        public SchedulePrintStyle PrintStyle
        {
            get { return printStyle; }
            set { printStyle = value; }
        }

        // The first day printed: the active day's.
        public DateTime PrintRangeStart { get; set; }

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            base.OnBeginPrint(e);
            nextDate = PrintRangeStart == DateTime.MinValue && calendarInfo != null ? calendarInfo.ActiveDay.Date : PrintRangeStart.Date;
        }

        // A page holds a day (Daily), a week (Weekly) or four weeks (Monthly), one line an activity.
        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            if (calendarInfo == null)
                return;
            int days = printStyle == SchedulePrintStyle.Daily ? 1 : printStyle == SchedulePrintStyle.Weekly ? 7 : 28;
            using (Font font = new Font(FontFamily.GenericSansSerif, 9f))
            {
                float y = e.MarginBounds.Top;
                float line = font.GetHeight(e.Graphics);
                for (int i = 0; i < days && y < e.MarginBounds.Bottom; i++, nextDate = nextDate.AddDays(1))
                {
                    e.Graphics.DrawString(nextDate.ToLongDateString(), font, Brushes.Black, e.MarginBounds.Left, y);
                    y += line;
                    Day day = calendarInfo.GetDay(nextDate, true);
                    foreach (Appointment appointment in day.Appointments)
                    {
                        e.Graphics.DrawString(appointment.StartDateTime.ToShortTimeString() + "  " + appointment.Subject, font, Brushes.Black, e.MarginBounds.Left + 20, y);
                        y += line;
                    }
                    foreach (Note note in day.Notes)
                    {
                        e.Graphics.DrawString(note.Description, font, Brushes.Black, e.MarginBounds.Left + 20, y);
                        y += line;
                    }
                }
            }
            e.HasMorePages = false;
        }
    }
}
