// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraDateTimeEditor, a date and time editor built on the Windows Forms DateTimePicker.
// Written from the callers' use.

using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraDateTimeEditor : DateTimePicker, ISupportInitialize
    {
        public UltraDateTimeEditor()
        {
            DateTimeFormatInfo format = CultureInfo.CurrentCulture.DateTimeFormat;
            Format = DateTimePickerFormat.Custom;
            CustomFormat = format.ShortDatePattern + " " + format.LongTimePattern;
        }

        // The date shown; Nothing leaves the shown date as it is.
        public new object Value
        {
            get { return base.Value; }
            set
            {
                if (value != null)
                    base.Value = Convert.ToDateTime(value);
            }
        }

        public bool Nullable { get; set; }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }
}
