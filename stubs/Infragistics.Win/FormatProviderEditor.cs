// Plain stand-in for part of the Infragistics.Win library, which can't be had: the property-grid
// support of format-provider and flags-enum properties: a format provider is shown as the name of its
// culture and can be picked from the cultures; a flags enum is edited as its comma-separated names.

using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Globalization;

namespace Infragistics.Win
{
    public class FormatProviderTypeConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        // A culture name gives that culture's format; an empty one gives none.
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            string text = value as string;
            if (text == null)
                return base.ConvertFrom(context, culture, value);
            return text.Trim().Length == 0 ? null : CultureInfo.GetCultureInfo(text.Trim());
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string))
            {
                CultureInfo provider = value as CultureInfo;
                return provider != null ? provider.Name : value == null ? string.Empty : value.ToString();
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            return new StandardValuesCollection(CultureInfo.GetCultures(CultureTypes.SpecificCultures));
        }
    }

    // The format provider is picked from the converter's list, so the editor adds no dialog.
    public class FormatProviderEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.None;
        }
    }

    // A flags enum is edited as text, "A, B"; the enum's own converter reads it.
    public class FlagsEnumUITypeEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.None;
        }
    }
}
