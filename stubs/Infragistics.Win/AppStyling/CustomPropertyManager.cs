// Plain stand-in for part of the Infragistics.Win library, which can't be had: the custom properties of
// a component or shared object in a style library, with their values, defaults and change events.
// Written from the callers' use.

using System;
using System.Collections.Generic;
using Infragistics.Win.AppStyling.Definitions;

namespace Infragistics.Win.AppStyling
{
    public class CustomPropertyChangedEventArgs : EventArgs
    {
        public CustomPropertyChangedEventArgs(string propertyName)
        {
            PropertyName = propertyName;
        }

        public string PropertyName { get; private set; }
    }

    public delegate void CustomPropertyChangedEventHandler(object sender, CustomPropertyChangedEventArgs e);

    public class CustomPropertyManager
    {
        private readonly Dictionary<string, AppStyleProperty> definitions = new Dictionary<string, AppStyleProperty>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> names = new List<string>();

        public event CustomPropertyChangedEventHandler PropertyChanged;

        public int PropertyCount
        {
            get { return names.Count; }
        }

        // Defines the properties, each at its default value.
        public void Initialize(AppStyleProperty[] properties)
        {
            definitions.Clear();
            values.Clear();
            names.Clear();
            foreach (AppStyleProperty property in properties)
            {
                if (property == null || definitions.ContainsKey(property.PropertyName))
                    continue;
                definitions[property.PropertyName] = property;
                values[property.PropertyName] = property.DefaultValue;
                names.Add(property.PropertyName);
            }
        }

        public object this[string name]
        {
            get
            {
                object value;
                values.TryGetValue(name, out value);
                return value;
            }
            set
            {
                if (!definitions.ContainsKey(name))
                    throw new ArgumentException("No custom property " + name + ".", "name");
                values[name] = value;
                CustomPropertyChangedEventHandler handler = PropertyChanged;
                if (handler != null)
                    handler(this, new CustomPropertyChangedEventArgs(name));
            }
        }

        public string[] GetPropertyNames()
        {
            return names.ToArray();
        }

        // True when the property's value differs from its default.
        public bool ShouldSerialize(string name)
        {
            AppStyleProperty property;
            return definitions.TryGetValue(name, out property) && !Equals(this[name], property.DefaultValue);
        }

        public bool ShouldSerialize()
        {
            foreach (string name in names)
            {
                if (ShouldSerialize(name))
                    return true;
            }
            return false;
        }

        public string GetValueAsString(string name)
        {
            AppStyleProperty property = definitions[name];
            return property.ConverterResolved.ConvertToString(property, this[name]);
        }

        public void Reset()
        {
            foreach (string name in names)
                this[name] = definitions[name].DefaultValue;
        }
    }
}
