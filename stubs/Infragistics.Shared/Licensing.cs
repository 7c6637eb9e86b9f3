// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// its licence provider. It grants no licence and makes no key: it looks for the component's licence
// file beside its assembly, finds none, and says so with FileNotFoundException.

using System;
using System.ComponentModel;
using System.IO;

namespace Infragistics.Shared
{
    public interface IUltraLicensedComponent
    {
        UltraLicense License { get; }
    }

    // Names the product whose licence a component needs.
    [AttributeUsage(AttributeTargets.Class)]
    public class UltraLicenseAttribute : Attribute
    {
        private readonly string productName;

        public UltraLicenseAttribute(string productName)
        {
            this.productName = productName;
        }

        public string ProductName
        {
            get { return productName; }
        }
    }

    public abstract class UltraLicense : License
    {
    }

    public class UltraLicenseProvider : LicenseProvider
    {
        public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
        {
            string directory = Path.GetDirectoryName(type.Assembly.Location) ?? string.Empty;
            string file = Path.Combine(directory, type.FullName + ".lic");
            if (!File.Exists(file))
                throw new FileNotFoundException("No licence file for " + type.FullName + ".", file);
            // A licence file can't be checked here, so it grants nothing either.
            if (allowExceptions)
                throw new LicenseException(type, instance, "The licence file " + file + " can't be checked.");
            return null;
        }
    }
}
