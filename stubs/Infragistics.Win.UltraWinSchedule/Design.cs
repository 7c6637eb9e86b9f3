// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// property-grid support of the calendar's logical day (its offset from midnight and its length, shown
// as hours and minutes), and the print document of the schedule (its print style).

using System;
using System.ComponentModel;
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

    /// <summary>The schedule's print document: its name (PrintDocument's) and print style, as 006's designer reads them.</summary>
    public class UltraSchedulePrintDocument : PrintDocument
    {
        private SchedulePrintStyle printStyle = SchedulePrintStyle.Daily;

        public SchedulePrintStyle PrintStyle
        {
            get { return printStyle; }
            set { printStyle = value; }
        }
    }
}
