// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// the object streamer, a serializable bag of named values that the pieces save their settings in, and
// the helper that reads a value back as the type wanted. Written from the callers' use.

using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace Infragistics.Shared.Serialization
{
    [Serializable]
    public class ObjectStreamer : ISerializable
    {
        private readonly string assemblyName;
        private readonly int version;
        private readonly Hashtable dictionary = new Hashtable();

        public ObjectStreamer(string assemblyName, int version)
        {
            this.assemblyName = assemblyName;
            this.version = version;
        }

        // After deserializing, each value is a SerializationEntry under its name.
        protected ObjectStreamer(SerializationInfo info, StreamingContext context)
        {
            foreach (SerializationEntry entry in info)
            {
                if (entry.Name == "@assembly")
                    assemblyName = entry.Value as string;
                else if (entry.Name == "@version")
                    version = (int)entry.Value;
                else
                    dictionary[entry.Name] = entry;
            }
        }

        public IDictionary Dictionary
        {
            get { return dictionary; }
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("@assembly", assemblyName);
            info.AddValue("@version", version);
            foreach (DictionaryEntry entry in dictionary)
            {
                object value = entry.Value is SerializationEntry ? ((SerializationEntry)entry.Value).Value : entry.Value;
                info.AddValue((string)entry.Key, value);
            }
        }
    }

    public static partial class Utils
    {
        // The entry's value as type (converted when it is of another type); defaultValue when it can't be.
        public static object DeserializeProperty(SerializationEntry entry, Type type, object defaultValue)
        {
            object value = entry.Value;
            if (value == null || type.IsInstanceOfType(value))
                return value;
            try
            {
                TypeConverter converter = TypeDescriptor.GetConverter(type);
                if (converter.CanConvertFrom(value.GetType()))
                    return converter.ConvertFrom(value);
                return Convert.ChangeType(value, type);
            }
            catch (Exception)
            {
                return defaultValue;
            }
        }
    }
}
