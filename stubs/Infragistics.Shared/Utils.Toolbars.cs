// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// writing a property into serialization info and reading back a value whose type the entry itself carries.

using System.Runtime.Serialization;

namespace Infragistics.Shared.Serialization
{
    public static partial class Utils
    {
        public static void SerializeProperty(SerializationInfo info, string name, object value)
        {
            info.AddValue(name, value);
        }

        public static object DeserializeObjectProperty(SerializationEntry entry)
        {
            return entry.Value;
        }
    }
}
