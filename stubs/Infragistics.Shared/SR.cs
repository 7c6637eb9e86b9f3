// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// its localized strings. The string resources are not here, so a lookup returns its key (followed by
// the arguments, when there are any, so that names built from it stay distinct), and the localized
// description and category attributes show their keys.

using System;
using System.ComponentModel;
using System.Globalization;

namespace Infragistics.Shared
{
    public static class SR
    {
        public static string GetString(string name)
        {
            return name;
        }

        public static string GetString(string name, params object[] args)
        {
            if (args == null || args.Length == 0)
                return name;
            string[] parts = new string[args.Length];
            for (int i = 0; i < args.Length; i++)
                parts[i] = Convert.ToString(args[i], CultureInfo.CurrentCulture);
            return name + " " + string.Join(", ", parts);
        }

        public static string GetString(CultureInfo culture, string name, params object[] args)
        {
            return GetString(name, args);
        }
    }

    [AttributeUsage(AttributeTargets.All)]
    public class LocalizedDescriptionAttribute : DescriptionAttribute
    {
        public LocalizedDescriptionAttribute(string key) : base(SR.GetString(key))
        {
        }
    }

    [AttributeUsage(AttributeTargets.All)]
    public class LocalizedCategoryAttribute : CategoryAttribute
    {
        public LocalizedCategoryAttribute(string key) : base(key)
        {
        }

        protected override string GetLocalizedString(string value)
        {
            return SR.GetString(value);
        }
    }
}
