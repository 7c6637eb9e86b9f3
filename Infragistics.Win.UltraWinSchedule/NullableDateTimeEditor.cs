using System;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.ComponentModel;
using System.Globalization;


namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// A PropertyDescriptor editor to support entry for nullable DateTime fields.
    /// </summary>
    public class NullableDateTimeEditor : System.ComponentModel.Design.DateTimeEditor
    {
        #region Overriden Methods

        /// <summary>
        /// Displays a dialog box to edit the value of a <see cref="DateTime"/>.
        /// </summary>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // A null, empty-string or DBNull value counts as unset. The picker is seeded with the
            // current time, since the base editor needs a real date.
            if ( value == null || (value is string && ((string)value).Length == 0)
                || value == System.DBNull.Value )
            {
                DateTime temp = DateTime.Now;
                // The original empty value is kept so it can be restored if the user makes no
                // choice.
                object _v = value;

                // The base editor returns the seed unchanged when cancelled, so getting the seed
                // back means no date was picked.
                value = base.EditValue(context, provider, temp);

                // if the dialog was cancelled we'll just get back what we passed it. if it returns
                // what we passed in then ignore it since it should be null
                if ( value is string && temp == DateTime.Parse((string)value, CultureInfo.CurrentCulture.DateTimeFormat, DateTimeStyles.AllowWhiteSpaces) )
                    value = _v;
                else if (value is DateTime && ((DateTime)value) == temp)
                    value = _v;
            }
            else
                value = base.EditValue(context, provider, value);

            return value;
        }
        #endregion
    }
}
