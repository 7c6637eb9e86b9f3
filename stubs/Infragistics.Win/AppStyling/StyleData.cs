// Plain stand-in for part of the Infragistics.Win library, which can't be had: the data of a style
// library that the styling pieces (StyleLibraryInfo, StyleManager and the runtime settings) work on.
// A style set holds role styles, component styles, shared objects and its target components; a role
// style holds, for each state it has (one bit each), an appearance, and the names of shared resources
// it uses; appearances are kept as the flags of the properties set and their values in flag order.
// Each part writes itself to the library's XML and is read back from it. Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;

namespace Infragistics.Win.AppStyling
{
    /// <summary>
    /// Keeps a style library's data in memory and writes it to and reads it from XML.
    /// StyleParseInfo turns attributes into values and raises on a bad value only when the load
    /// option is not None; StyleSaveInfo skips an attribute equal to its default unless empty
    /// elements are saved. Appearances, role states and role properties are each kept as a flag set
    /// plus an array in bit order, so adding or removing a bit inserts or removes at the index
    /// IndexOfBit gives. Style sets hold role styles, component styles and shared objects in
    /// hashtables, write each group sorted by name, and register target components with their
    /// library.
    /// </summary>
    internal class StyleParseInfo
    {
        internal StyleParseInfo(StyleLoadOption loadOption, StyleLibraryInfo library)
            : this(loadOption, library, StyleLibraryCategories.All)
        {
        }

        internal StyleParseInfo(StyleLoadOption loadOption, StyleLibraryInfo library, StyleLibraryCategories categories)
        {
            LoadOption = loadOption;
            Library = library;
            Categories = categories;
        }

        internal StyleLoadOption LoadOption { get; private set; }
        internal StyleLibraryInfo Library { get; private set; }
        internal StyleLibraryCategories Categories { get; private set; }

        // A library loaded with validation reports what is wrong in it; otherwise the wrong parts are left out.
        internal bool CanThrowExceptions
        {
            get { return LoadOption != StyleLoadOption.None; }
        }

        // The name of the resource read last.
        internal string ResourceName { get; set; }

        // The attribute's value as type T; a value that does not convert counts as missing (or is reported, when validating).
        internal T GetAttribute<T>(XElement element, string name, T defaultValue)
        {
            XAttribute attribute = element.Attribute(name);
            if (attribute == null)
                return defaultValue;
            try
            {
                return (T)StyleUtilities.FromXmlString(typeof(T), attribute.Value);
            }
            catch (Exception e)
            {
                if (CanThrowExceptions)
                    throw new InvalidOperationException("Invalid value '" + attribute.Value + "' of " + name + ".", e);
                return defaultValue;
            }
        }
    }

    internal class StyleSaveInfo
    {
        private readonly XmlWriter writer;
        private readonly bool saveEmptyElements;
        private readonly StyleLibraryCategories options;

        internal StyleSaveInfo(XmlWriter writer, bool saveEmptyElements, StyleLibraryCategories options)
        {
            this.writer = writer;
            this.saveEmptyElements = saveEmptyElements;
            this.options = options;
        }

        internal XmlWriter Writer
        {
            get { return writer; }
        }

        internal bool SaveEmptyElements
        {
            get { return saveEmptyElements; }
        }

        internal bool ShouldSave(StyleLibraryCategories category)
        {
            return (options & category) != 0;
        }

        // Writes the attribute when the value differs from its default (or empty elements are saved).
        internal void WriteAttribute(string name, object value, object defaultValue)
        {
            if (value == null || (Equals(value, defaultValue) && !saveEmptyElements))
                return;
            string text = StyleUtilities.ToXmlString(value);
            if (text != null)
                writer.WriteAttributeString(name, text);
        }
    }

    // An appearance kept as the flags of the properties set and their values, in flag order.
    internal abstract class AppearanceInfo : StyleInfoBase
    {
        // The properties an appearance keeps, in flag order.
        private static readonly AppearancePropFlags[] KeptProperties =
        {
            AppearancePropFlags.BackColor, AppearancePropFlags.BackColor2, AppearancePropFlags.BackGradientAlignment,
            AppearancePropFlags.BackGradientStyle, AppearancePropFlags.BorderColor, AppearancePropFlags.FontBold,
            AppearancePropFlags.FontItalic, AppearancePropFlags.FontName, AppearancePropFlags.FontSize,
            AppearancePropFlags.FontStrikeout, AppearancePropFlags.FontUnderline, AppearancePropFlags.ForeColor,
            AppearancePropFlags.Image, AppearancePropFlags.ImageHAlign, AppearancePropFlags.ImageVAlign,
            AppearancePropFlags.TextHAlign, AppearancePropFlags.TextTrimming, AppearancePropFlags.TextVAlign,
            AppearancePropFlags.ThemedElementAlpha, AppearancePropFlags.Cursor
        };

        private AppearancePropFlags flags;
        private object[] values = new object[0];

        protected AppearanceInfo()
        {
        }

        protected AppearanceInfo(AppearancePropFlags flags, object[] values)
        {
            this.flags = flags;
            this.values = values ?? new object[StyleUtilities.GetBitCount(flags)];
        }

        internal AppearancePropFlags AppearanceFlags
        {
            get { return flags; }
        }

        internal object[] AppearanceValues
        {
            get { return values; }
        }

        // The kept settings as an AppearanceData (values left null by a merge count as not set).
        internal AppearanceData ToData()
        {
            AppearanceData data = new AppearanceData();
            foreach (AppearancePropFlags flag in KeptProperties)
            {
                if ((flags & flag) == 0)
                    continue;
                object value = values[StyleUtilities.IndexOfBit((long)flag, (long)flags)];
                if (value != null)
                    SetValue(ref data, flag, value);
            }
            return data;
        }

        // Keeps the settings that data has set.
        internal void SetData(AppearanceData data)
        {
            AppearancePropFlags set = data.NonDefaultSettings;
            ArrayList kept = new ArrayList();
            AppearancePropFlags keptFlags = 0;
            foreach (AppearancePropFlags flag in KeptProperties)
            {
                if ((set & flag) == 0)
                    continue;
                keptFlags |= flag;
                kept.Add(GetValue(ref data, flag));
            }
            flags = keptFlags;
            values = kept.ToArray();
        }

        // Puts the kept settings into the appearance.
        internal void Initialize(AppearanceBase appearance)
        {
            Appearance target = appearance as Appearance;
            if (target != null)
                target.ApplyData(ToData(), false);
        }

        internal void InitializeFrom(Appearance appearance)
        {
            SetData(appearance.ToData());
        }

        // Takes the given properties of source's settings.
        internal void InitializeFrom(AppearanceInfo source, AppearancePropFlags properties)
        {
            AppearanceData sourceData = source.ToData();
            AppearanceData data = new AppearanceData();
            AppearanceData.Merge(ref data, ref sourceData, ref properties);
            SetData(data);
        }

        protected internal override bool ShouldSerialize(StyleLibraryCategories categories)
        {
            return flags != 0;
        }

        protected void WriteAppearance(StyleSaveInfo saveInfo)
        {
            AppearanceData data = ToData();
            foreach (AppearancePropFlags flag in KeptProperties)
            {
                if ((flags & flag) != 0 && flag != AppearancePropFlags.Image)
                    saveInfo.WriteAttribute(AttributeName(flag), GetValue(ref data, flag), null);
            }
        }

        protected void ReadAppearance(XElement element, StyleParseInfo parseInfo)
        {
            AppearanceData data = new AppearanceData();
            foreach (AppearancePropFlags flag in KeptProperties)
            {
                if (flag == AppearancePropFlags.Image)
                    continue;
                XAttribute attribute = element.Attribute(AttributeName(flag));
                if (attribute == null)
                    continue;
                try
                {
                    SetValue(ref data, flag, StyleUtilities.FromXmlString(ValueType(flag), attribute.Value));
                }
                catch (Exception e)
                {
                    if (parseInfo.CanThrowExceptions)
                        throw new InvalidOperationException("Invalid value '" + attribute.Value + "' of " + AttributeName(flag) + ".", e);
                }
            }
            SetData(data);
        }

        private static string AttributeName(AppearancePropFlags flag)
        {
            string name = flag.ToString();
            return char.ToLowerInvariant(name[0]) + name.Substring(1);
        }

        private static Type ValueType(AppearancePropFlags flag)
        {
            switch (flag)
            {
                case AppearancePropFlags.BackColor:
                case AppearancePropFlags.BackColor2:
                case AppearancePropFlags.BorderColor:
                case AppearancePropFlags.ForeColor: return typeof(Color);
                case AppearancePropFlags.BackGradientAlignment: return typeof(GradientAlignment);
                case AppearancePropFlags.BackGradientStyle: return typeof(GradientStyle);
                case AppearancePropFlags.FontName: return typeof(string);
                case AppearancePropFlags.FontSize: return typeof(float);
                case AppearancePropFlags.ImageHAlign:
                case AppearancePropFlags.TextHAlign: return typeof(HAlign);
                case AppearancePropFlags.ImageVAlign:
                case AppearancePropFlags.TextVAlign: return typeof(VAlign);
                case AppearancePropFlags.TextTrimming: return typeof(TextTrimming);
                case AppearancePropFlags.ThemedElementAlpha: return typeof(Alpha);
                case AppearancePropFlags.Cursor: return typeof(Cursor);
                case AppearancePropFlags.Image: return typeof(object);
                default: return typeof(DefaultableBoolean);
            }
        }

        private static object GetValue(ref AppearanceData data, AppearancePropFlags flag)
        {
            switch (flag)
            {
                case AppearancePropFlags.BackColor: return data.BackColor;
                case AppearancePropFlags.BackColor2: return data.BackColor2;
                case AppearancePropFlags.BorderColor: return data.BorderColor;
                case AppearancePropFlags.ForeColor: return data.ForeColor;
                case AppearancePropFlags.BackGradientAlignment: return data.BackGradientAlignment;
                case AppearancePropFlags.BackGradientStyle: return data.BackGradientStyle;
                case AppearancePropFlags.FontBold: return data.FontData.Bold;
                case AppearancePropFlags.FontItalic: return data.FontData.Italic;
                case AppearancePropFlags.FontName: return data.FontData.Name;
                case AppearancePropFlags.FontSize: return data.FontData.SizeInPoints;
                case AppearancePropFlags.FontStrikeout: return data.FontData.Strikeout;
                case AppearancePropFlags.FontUnderline: return data.FontData.Underline;
                case AppearancePropFlags.Image: return data.Image;
                case AppearancePropFlags.ImageHAlign: return data.ImageHAlign;
                case AppearancePropFlags.ImageVAlign: return data.ImageVAlign;
                case AppearancePropFlags.TextHAlign: return data.TextHAlign;
                case AppearancePropFlags.TextTrimming: return data.TextTrimming;
                case AppearancePropFlags.TextVAlign: return data.TextVAlign;
                case AppearancePropFlags.ThemedElementAlpha: return data.ThemedElementAlpha;
                case AppearancePropFlags.Cursor: return data.Cursor;
                default: return null;
            }
        }

        private static void SetValue(ref AppearanceData data, AppearancePropFlags flag, object value)
        {
            switch (flag)
            {
                case AppearancePropFlags.BackColor: data.BackColor = (Color)value; break;
                case AppearancePropFlags.BackColor2: data.BackColor2 = (Color)value; break;
                case AppearancePropFlags.BorderColor: data.BorderColor = (Color)value; break;
                case AppearancePropFlags.ForeColor: data.ForeColor = (Color)value; break;
                case AppearancePropFlags.BackGradientAlignment: data.BackGradientAlignment = (GradientAlignment)value; break;
                case AppearancePropFlags.BackGradientStyle: data.BackGradientStyle = (GradientStyle)value; break;
                case AppearancePropFlags.FontBold: data.FontData.Bold = (DefaultableBoolean)value; break;
                case AppearancePropFlags.FontItalic: data.FontData.Italic = (DefaultableBoolean)value; break;
                case AppearancePropFlags.FontName: data.FontData.Name = (string)value; break;
                case AppearancePropFlags.FontSize: data.FontData.SizeInPoints = Convert.ToSingle(value, CultureInfo.InvariantCulture); break;
                case AppearancePropFlags.FontStrikeout: data.FontData.Strikeout = (DefaultableBoolean)value; break;
                case AppearancePropFlags.FontUnderline: data.FontData.Underline = (DefaultableBoolean)value; break;
                case AppearancePropFlags.Image: data.Image = value; break;
                case AppearancePropFlags.ImageHAlign: data.ImageHAlign = (HAlign)value; break;
                case AppearancePropFlags.ImageVAlign: data.ImageVAlign = (VAlign)value; break;
                case AppearancePropFlags.TextHAlign: data.TextHAlign = (HAlign)value; break;
                case AppearancePropFlags.TextTrimming: data.TextTrimming = (TextTrimming)value; break;
                case AppearancePropFlags.TextVAlign: data.TextVAlign = (VAlign)value; break;
                case AppearancePropFlags.ThemedElementAlpha: data.ThemedElementAlpha = (Alpha)value; break;
                case AppearancePropFlags.Cursor: data.Cursor = (Cursor)value; break;
            }
        }
    }

    // The appearance of a role in one state, and the shared resources it uses (by name, in order).
    internal class StateInfo : AppearanceInfo
    {
        private readonly List<string> resources = new List<string>();

        internal StateInfo()
        {
        }

        internal StateInfo(AppearancePropFlags flags, object[] values) : base(flags, values)
        {
        }

        internal List<string> Resources
        {
            get { return resources; }
        }

        internal bool HasResources
        {
            get { return resources.Count > 0; }
        }

        // A library resource made of the given properties of this state; with useResource the state
        // uses it and no longer keeps those properties itself.
        internal ResourceInfo CreateResource(StyleLibraryInfo library, string resourceName, AppearancePropFlags properties, bool useResource)
        {
            ResourceInfo resource = library.AddResource(resourceName);
            resource.InitializeFrom(this, properties);
            if (useResource)
            {
                resources.Add(resourceName);
                InitializeFrom(this, AppearancePropFlags.AllRenderAndCursor & ~properties);
            }
            return resource;
        }

        internal StateInfo Clone()
        {
            StateInfo copy = new StateInfo(AppearanceFlags, (object[])AppearanceValues.Clone());
            copy.resources.AddRange(resources);
            return copy;
        }

        protected internal override bool ShouldSerialize(StyleLibraryCategories categories)
        {
            return base.ShouldSerialize(categories) || HasResources;
        }

        protected internal override void Save(StyleSaveInfo saveInfo, string name)
        {
            XmlWriter writer = saveInfo.Writer;
            writer.WriteStartElement("state");
            writer.WriteAttributeString("name", name);
            WriteAppearance(saveInfo);
            foreach (string resource in resources)
            {
                writer.WriteStartElement("resourceRef");
                writer.WriteAttributeString("name", resource);
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }

        internal static StateInfo Create(XElement element, StyleParseInfo parseInfo)
        {
            StateInfo state = new StateInfo();
            state.ReadAppearance(element, parseInfo);
            foreach (XElement reference in element.Elements("resourceRef"))
            {
                string name = (string)reference.Attribute("name");
                if (!string.IsNullOrEmpty(name))
                    state.resources.Add(name);
            }
            return state;
        }
    }

    // An appearance kept in the library under a name, which role states can use.
    internal class ResourceInfo : AppearanceInfo
    {
        private readonly StyleLibraryInfo owner;

        internal ResourceInfo(StyleLibraryInfo owner)
        {
            this.owner = owner;
        }

        // A resource is read whole when its library is read.
        internal void EnsureParsed(string name)
        {
        }

        internal ResourceInfo Clone(StyleLibraryInfo newOwner)
        {
            ResourceInfo copy = new ResourceInfo(newOwner);
            copy.InitializeFrom(this, AppearancePropFlags.AllRenderAndCursor);
            return copy;
        }

        // Puts the resource on the clipboard, in the form PasteResource reads back.
        internal void CopyToClipboard()
        {
            StringWriter text = new StringWriter(CultureInfo.InvariantCulture);
            using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
                Save(new StyleSaveInfo(writer, false, StyleLibraryCategories.Resources), owner != null ? owner.GetResourceName(this) : string.Empty);
            DataObject data = new DataObject();
            data.SetData(DataFormats.GetFormat("AppStyling Resource").Name, text.ToString());
            Clipboard.SetDataObject(data, true);
        }

        protected internal override void Save(StyleSaveInfo saveInfo, string name)
        {
            XmlWriter writer = saveInfo.Writer;
            writer.WriteStartElement("resource");
            writer.WriteAttributeString("name", name);
            WriteAppearance(saveInfo);
            writer.WriteEndElement();
        }

        // Reads the resource element the reader is on (the reader moves past it); its name goes to parseInfo.ResourceName.
        internal static ResourceInfo Create(XmlReader reader, StyleParseInfo parseInfo)
        {
            XElement element = (XElement)XNode.ReadFrom(reader);
            parseInfo.ResourceName = (string)element.Attribute("name");
            ResourceInfo resource = new ResourceInfo(parseInfo.Library);
            resource.ReadAppearance(element, parseInfo);
            return resource;
        }
    }

    // The style of a role: its states (one bit each, their appearances in bit order) and its other properties.
    internal class StyleInfo : StyleInfoBase
    {
        internal static readonly StyleInfo Empty = new StyleInfo();

        private RoleState stateFlags;
        private StateInfo[] states = new StateInfo[0];
        private StyleProperty propertyFlags;
        private object[] propertyValues = new object[0];

        internal StyleInfo()
        {
        }

        internal StyleInfo(RoleState stateFlags, StateInfo[] states, StyleProperty propertyFlags, object[] propertyValues)
        {
            this.stateFlags = stateFlags;
            this.states = states ?? new StateInfo[0];
            this.propertyFlags = propertyFlags;
            this.propertyValues = propertyValues ?? new object[0];
        }

        internal bool IsEmpty
        {
            get { return stateFlags == 0 && propertyFlags == StyleProperty.None; }
        }

        internal RoleState StateFlags
        {
            get { return stateFlags; }
        }

        internal StateInfo[] States
        {
            get { return states; }
        }

        internal StyleProperty PropertyFlags
        {
            get { return propertyFlags; }
        }

        internal object[] PropertyValues
        {
            get { return propertyValues; }
        }

        internal StateInfo GetState(RoleState state)
        {
            if ((stateFlags & state) != state || state == 0)
                return null;
            return states[StyleUtilities.IndexOfBit((long)state, (long)stateFlags)];
        }

        // Adds an empty state (unless the style has it already) and returns its index among the states.
        internal int Add(RoleState state)
        {
            if ((stateFlags & state) == 0)
            {
                RoleState newFlags = stateFlags | state;
                List<StateInfo> list = new List<StateInfo>(states);
                list.Insert(StyleUtilities.IndexOfBit((long)state, (long)newFlags), new StateInfo());
                states = list.ToArray();
                stateFlags = newFlags;
            }
            return StyleUtilities.IndexOfBit((long)state, (long)stateFlags);
        }

        internal void Remove(RoleState state)
        {
            if ((stateFlags & state) == 0)
                return;
            List<StateInfo> list = new List<StateInfo>(states);
            list.RemoveAt(StyleUtilities.IndexOfBit((long)state, (long)stateFlags));
            states = list.ToArray();
            stateFlags &= ~state;
        }

        internal void Add(StyleProperty property, object value)
        {
            if ((propertyFlags & property) == 0)
            {
                StyleProperty newFlags = propertyFlags | property;
                ArrayList list = new ArrayList(propertyValues);
                list.Insert(StyleUtilities.IndexOfBit((long)property, (long)newFlags), value);
                propertyValues = list.ToArray();
                propertyFlags = newFlags;
            }
            else
                propertyValues[StyleUtilities.IndexOfBit((long)property, (long)propertyFlags)] = value;
        }

        internal void Remove(StyleProperty property)
        {
            if ((propertyFlags & property) == 0)
                return;
            ArrayList list = new ArrayList(propertyValues);
            list.RemoveAt(StyleUtilities.IndexOfBit((long)property, (long)propertyFlags));
            propertyValues = list.ToArray();
            propertyFlags &= ~property;
        }

        // The property's value; when it is not set, its default (with useDefault) or null.
        internal object GetPropertyValue(StyleProperty property, bool useDefault)
        {
            if ((propertyFlags & property) != 0)
            {
                object value = propertyValues[StyleUtilities.IndexOfBit((long)property, (long)propertyFlags)];
                if (value != null)
                    return value;
            }
            return useDefault ? StyleUtilities.GetDefaultValue(property) : null;
        }

        internal StyleInfo Clone()
        {
            StateInfo[] copies = new StateInfo[states.Length];
            for (int i = 0; i < states.Length; i++)
                copies[i] = states[i].Clone();
            return new StyleInfo(stateFlags, copies, propertyFlags, (object[])propertyValues.Clone());
        }

        internal void OnResourceRemoved(string name)
        {
            foreach (StateInfo state in states)
            {
                if (name == null)
                    state.Resources.Clear();
                else
                    state.Resources.RemoveAll(delegate(string r) { return r == name; });
            }
        }

        internal void OnResourceRenamed(string oldName, string newName)
        {
            foreach (StateInfo state in states)
            {
                for (int i = 0; i < state.Resources.Count; i++)
                {
                    if (state.Resources[i] == oldName)
                        state.Resources[i] = newName;
                }
            }
        }

        protected internal override bool ShouldSerialize(StyleLibraryCategories categories)
        {
            if (propertyFlags != StyleProperty.None)
                return true;
            foreach (StateInfo state in states)
            {
                if (state.ShouldSerialize(categories))
                    return true;
            }
            return false;
        }

        protected internal override void Save(StyleSaveInfo saveInfo, string name)
        {
            XmlWriter writer = saveInfo.Writer;
            writer.WriteStartElement("style");
            writer.WriteAttributeString("role", name);
            saveInfo.WriteAttribute("borderStyle", GetPropertyValue(StyleProperty.BorderStyle, false), null);
            saveInfo.WriteAttribute("buttonStyle", GetPropertyValue(StyleProperty.ButtonStyle, false), null);
            long bit = 1;
            for (int i = 0; i < states.Length; bit <<= 1)
            {
                if (((long)stateFlags & bit) != 0)
                    states[i++].Save(saveInfo, ((RoleState)bit).ToString());
            }
            writer.WriteEndElement();
        }

        internal static StyleInfo Create(XElement element, StyleParseInfo parseInfo)
        {
            StyleInfo style = new StyleInfo();
            UIElementBorderStyle borderStyle = parseInfo.GetAttribute(element, "borderStyle", UIElementBorderStyle.Default);
            if (borderStyle != UIElementBorderStyle.Default)
                style.Add(StyleProperty.BorderStyle, borderStyle);
            UIElementButtonStyle buttonStyle = parseInfo.GetAttribute(element, "buttonStyle", UIElementButtonStyle.Default);
            if (buttonStyle != UIElementButtonStyle.Default)
                style.Add(StyleProperty.ButtonStyle, buttonStyle);
            foreach (XElement stateElement in element.Elements("state"))
            {
                RoleState state = parseInfo.GetAttribute(stateElement, "name", (RoleState)0);
                if (state == 0 || (style.stateFlags & state) != 0)
                    continue;
                int index = style.Add(state);
                style.states[index] = StateInfo.Create(stateElement, parseInfo);
            }
            return style;
        }
    }

    // Named custom property values (as text) of a component or shared object.
    internal abstract class CustomPropertyInfo : StyleInfoBase
    {
        private readonly Dictionary<string, string> properties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        internal bool HasCustomProperties
        {
            get { return properties.Count > 0; }
        }

        internal bool TryGetProperty(string name, out string value)
        {
            return properties.TryGetValue(name, out value);
        }

        internal void SetProperty(string name, string value)
        {
            properties[name] = value;
        }

        internal void RemoveProperty(string name)
        {
            properties.Remove(name);
        }

        // Takes the properties of other that this one does not have.
        internal void Merge(CustomPropertyInfo other)
        {
            if (other == null)
                return;
            foreach (KeyValuePair<string, string> pair in other.properties)
            {
                if (!properties.ContainsKey(pair.Key))
                    properties[pair.Key] = pair.Value;
            }
        }

        protected void CopyPropertiesTo(CustomPropertyInfo copy)
        {
            foreach (KeyValuePair<string, string> pair in properties)
                copy.properties[pair.Key] = pair.Value;
        }

        protected internal override bool ShouldSerialize(StyleLibraryCategories categories)
        {
            return HasCustomProperties;
        }

        protected void WriteProperties(StyleSaveInfo saveInfo)
        {
            foreach (KeyValuePair<string, string> pair in properties)
            {
                saveInfo.Writer.WriteStartElement("property");
                saveInfo.Writer.WriteAttributeString("name", pair.Key);
                saveInfo.Writer.WriteString(pair.Value ?? string.Empty);
                saveInfo.Writer.WriteEndElement();
            }
        }

        protected void ReadProperties(XElement element)
        {
            foreach (XElement property in element.Elements("property"))
            {
                string name = (string)property.Attribute("name");
                if (!string.IsNullOrEmpty(name))
                    properties[name] = property.Value;
            }
        }
    }

    internal class ComponentStyleInfo : CustomPropertyInfo
    {
        internal static readonly ComponentStyleInfo Empty = new ComponentStyleInfo();

        internal UIElementButtonStyle ButtonStyle { get; set; }
        internal HeaderStyle HeaderStyle { get; set; }
        internal ResolutionOrder ResolutionOrder { get; set; }
        internal ViewStyle ViewStyle { get; set; }
        internal DefaultableBoolean UseFlatMode { get; set; }
        internal DefaultableBoolean UseOsThemes { get; set; }

        // Takes the style set's settings for what this component style leaves at its default.
        internal void Merge(StyleSetInfo styleSet)
        {
            if (styleSet == null)
                return;
            if (ButtonStyle == UIElementButtonStyle.Default) ButtonStyle = styleSet.ButtonStyle;
            if (HeaderStyle == HeaderStyle.Default) HeaderStyle = styleSet.HeaderStyle;
            if (ResolutionOrder == ResolutionOrder.Default) ResolutionOrder = styleSet.ResolutionOrder;
            if (ViewStyle == ViewStyle.Default) ViewStyle = styleSet.ViewStyle;
            if (UseFlatMode == DefaultableBoolean.Default) UseFlatMode = styleSet.UseFlatMode;
            if (UseOsThemes == DefaultableBoolean.Default) UseOsThemes = styleSet.UseOsThemes;
        }

        internal ComponentStyleInfo DeepClone()
        {
            ComponentStyleInfo copy = new ComponentStyleInfo();
            copy.ButtonStyle = ButtonStyle;
            copy.HeaderStyle = HeaderStyle;
            copy.ResolutionOrder = ResolutionOrder;
            copy.ViewStyle = ViewStyle;
            copy.UseFlatMode = UseFlatMode;
            copy.UseOsThemes = UseOsThemes;
            CopyPropertiesTo(copy);
            return copy;
        }

        protected internal override bool ShouldSerialize(StyleLibraryCategories categories)
        {
            return base.ShouldSerialize(categories) || ButtonStyle != UIElementButtonStyle.Default || HeaderStyle != HeaderStyle.Default
                || ResolutionOrder != ResolutionOrder.Default || ViewStyle != ViewStyle.Default
                || UseFlatMode != DefaultableBoolean.Default || UseOsThemes != DefaultableBoolean.Default;
        }

        protected internal override void Save(StyleSaveInfo saveInfo, string name)
        {
            saveInfo.Writer.WriteStartElement("componentStyle");
            saveInfo.Writer.WriteAttributeString("name", name);
            saveInfo.WriteAttribute("buttonStyle", ButtonStyle, UIElementButtonStyle.Default);
            saveInfo.WriteAttribute("headerStyle", HeaderStyle, HeaderStyle.Default);
            saveInfo.WriteAttribute("resolutionOrder", ResolutionOrder, ResolutionOrder.Default);
            saveInfo.WriteAttribute("viewStyle", ViewStyle, ViewStyle.Default);
            saveInfo.WriteAttribute("useFlatMode", UseFlatMode, DefaultableBoolean.Default);
            saveInfo.WriteAttribute("useOsThemes", UseOsThemes, DefaultableBoolean.Default);
            WriteProperties(saveInfo);
            saveInfo.Writer.WriteEndElement();
        }

        internal static ComponentStyleInfo Create(XElement element, StyleParseInfo parseInfo)
        {
            ComponentStyleInfo info = new ComponentStyleInfo();
            info.ButtonStyle = parseInfo.GetAttribute(element, "buttonStyle", UIElementButtonStyle.Default);
            info.HeaderStyle = parseInfo.GetAttribute(element, "headerStyle", HeaderStyle.Default);
            info.ResolutionOrder = parseInfo.GetAttribute(element, "resolutionOrder", ResolutionOrder.Default);
            info.ViewStyle = parseInfo.GetAttribute(element, "viewStyle", ViewStyle.Default);
            info.UseFlatMode = parseInfo.GetAttribute(element, "useFlatMode", DefaultableBoolean.Default);
            info.UseOsThemes = parseInfo.GetAttribute(element, "useOsThemes", DefaultableBoolean.Default);
            info.ReadProperties(element);
            return info;
        }
    }

    internal class SharedObjectStyleInfo : CustomPropertyInfo
    {
        internal static readonly SharedObjectStyleInfo Empty = new SharedObjectStyleInfo();

        internal SharedObjectStyleInfo Clone()
        {
            SharedObjectStyleInfo copy = new SharedObjectStyleInfo();
            CopyPropertiesTo(copy);
            return copy;
        }

        protected internal override void Save(StyleSaveInfo saveInfo, string name)
        {
            saveInfo.Writer.WriteStartElement("sharedObject");
            saveInfo.Writer.WriteAttributeString("name", name);
            WriteProperties(saveInfo);
            saveInfo.Writer.WriteEndElement();
        }

        internal static SharedObjectStyleInfo Create(XElement element, StyleParseInfo parseInfo)
        {
            SharedObjectStyleInfo info = new SharedObjectStyleInfo();
            info.ReadProperties(element);
            return info;
        }
    }

    // A style set: settings for the components it targets, a role style per role, component styles
    // and shared objects; what it leaves out comes from the style set it is based on.
    internal class StyleSetInfo : StyleInfoBase
    {
        internal static readonly StyleSetInfo Empty = new StyleSetInfo(null, null);

        private readonly StyleLibraryInfo owner;
        private string name;
        private string basedOn;
        private readonly Hashtable styles = StyleUtilities.CreateHashtable();
        private readonly Hashtable componentStyles = StyleUtilities.CreateHashtable();
        private readonly Hashtable sharedObjects = StyleUtilities.CreateHashtable();
        private readonly List<string> targetComponents = new List<string>();

        internal StyleSetInfo(StyleLibraryInfo owner, string name)
        {
            this.owner = owner;
            this.name = name;
        }

        internal StyleLibraryInfo Owner
        {
            get { return owner; }
        }

        internal bool IsEmpty
        {
            get { return ReferenceEquals(this, Empty) || (styles.Count == 0 && componentStyles.Count == 0 && sharedObjects.Count == 0); }
        }

        internal string Name
        {
            get { return name; }
            set
            {
                if (owner != null)
                    owner.ValidateNameChange(this, value);
                name = value;
            }
        }

        internal string BasedOn
        {
            get { return basedOn; }
            set
            {
                if (owner != null && value != null)
                    owner.ValidateBasedOnChange(this, value);
                basedOn = value;
            }
        }

        internal DefaultableBoolean UseFlatMode { get; set; }
        internal DefaultableBoolean UseOsThemes { get; set; }
        internal ViewStyle ViewStyle { get; set; }
        internal HeaderStyle HeaderStyle { get; set; }
        internal UIElementButtonStyle ButtonStyle { get; set; }
        internal ResolutionOrder ResolutionOrder { get; set; }

        internal StyleSetInfo GetBasedOnStyleSet()
        {
            return owner != null ? owner.GetStyleSet(basedOn) : null;
        }

        internal StyleInfo GetStyle(string roleName)
        {
            return roleName == null ? null : (StyleInfo)styles[roleName];
        }

        // The role's style; with createIfNull, an empty one is made when there is none.
        internal StyleInfo GetStyle(string roleName, bool createIfNull, bool notifyChange)
        {
            StyleInfo style = GetStyle(roleName);
            if (style == null && createIfNull)
            {
                style = new StyleInfo();
                styles[roleName] = style;
            }
            return style;
        }

        internal int GetStyleCount() { return styles.Count; }
        internal IDictionaryEnumerator GetStyleEnumerator() { return styles.GetEnumerator(); }
        internal void RemoveStyle(string roleName) { styles.Remove(roleName); }

        internal ComponentStyleInfo GetComponentStyle(string componentName)
        {
            return componentName == null ? null : (ComponentStyleInfo)componentStyles[componentName];
        }

        internal ComponentStyleInfo GetComponentStyle(string componentName, bool createIfNull, bool notifyChange)
        {
            ComponentStyleInfo info = GetComponentStyle(componentName);
            if (info == null && createIfNull)
            {
                info = new ComponentStyleInfo();
                componentStyles[componentName] = info;
            }
            return info;
        }

        internal int GetComponentStyleCount() { return componentStyles.Count; }
        internal IDictionaryEnumerator GetComponentStyleEnumerator() { return componentStyles.GetEnumerator(); }
        internal void RemoveComponentStyle(string componentName) { componentStyles.Remove(componentName); }

        internal SharedObjectStyleInfo GetSharedObject(string sharedObjectName)
        {
            return sharedObjectName == null ? null : (SharedObjectStyleInfo)sharedObjects[sharedObjectName];
        }

        internal SharedObjectStyleInfo GetSharedObject(string sharedObjectName, bool createIfNull, bool notifyChange)
        {
            SharedObjectStyleInfo info = GetSharedObject(sharedObjectName);
            if (info == null && createIfNull)
            {
                info = new SharedObjectStyleInfo();
                sharedObjects[sharedObjectName] = info;
            }
            return info;
        }

        internal int GetSharedObjectCount() { return sharedObjects.Count; }
        internal IDictionaryEnumerator GetSharedObjectEnumerator() { return sharedObjects.GetEnumerator(); }
        internal void RemoveSharedObject(string sharedObjectName) { sharedObjects.Remove(sharedObjectName); }

        internal string[] GetTargetComponents()
        {
            return targetComponents.ToArray();
        }

        // The component takes this style set (the library refuses a component another set already targets).
        internal void AddTargetComponent(string componentName)
        {
            if (owner != null)
                owner.AddTargetComponent(name, componentName);
            if (!targetComponents.Contains(componentName))
                targetComponents.Add(componentName);
        }

        internal void RemoveTargetComponent(string componentName)
        {
            if (owner != null)
                owner.RemoveTargetComponent(componentName);
            targetComponents.Remove(componentName);
        }

        internal void RemoveAllTargetComponents()
        {
            foreach (string componentName in targetComponents.ToArray())
                RemoveTargetComponent(componentName);
        }

        internal void OnResourceRemoved(string resourceName)
        {
            foreach (StyleInfo style in styles.Values)
                style.OnResourceRemoved(resourceName);
        }

        internal void OnResourceRenamed(string oldName, string newName)
        {
            foreach (StyleInfo style in styles.Values)
                style.OnResourceRenamed(oldName, newName);
        }

        internal StyleSetInfo Clone(StyleLibraryInfo newOwner)
        {
            StyleSetInfo copy = new StyleSetInfo(newOwner, name);
            copy.basedOn = basedOn;
            copy.UseFlatMode = UseFlatMode;
            copy.UseOsThemes = UseOsThemes;
            copy.ViewStyle = ViewStyle;
            copy.HeaderStyle = HeaderStyle;
            copy.ButtonStyle = ButtonStyle;
            copy.ResolutionOrder = ResolutionOrder;
            foreach (DictionaryEntry entry in styles)
                copy.styles[entry.Key] = ((StyleInfo)entry.Value).Clone();
            foreach (DictionaryEntry entry in componentStyles)
                copy.componentStyles[entry.Key] = ((ComponentStyleInfo)entry.Value).DeepClone();
            foreach (DictionaryEntry entry in sharedObjects)
                copy.sharedObjects[entry.Key] = ((SharedObjectStyleInfo)entry.Value).Clone();
            copy.targetComponents.AddRange(targetComponents);
            return copy;
        }

        protected internal override bool ShouldSerialize(StyleLibraryCategories categories)
        {
            return !IsEmpty || basedOn != null || targetComponents.Count > 0 || UseFlatMode != DefaultableBoolean.Default
                || UseOsThemes != DefaultableBoolean.Default || ViewStyle != ViewStyle.Default || HeaderStyle != HeaderStyle.Default
                || ButtonStyle != UIElementButtonStyle.Default || ResolutionOrder != ResolutionOrder.Default;
        }

        protected internal override void Save(StyleSaveInfo saveInfo, string styleSetName)
        {
            XmlWriter writer = saveInfo.Writer;
            writer.WriteStartElement("styleSet");
            writer.WriteAttributeString("name", styleSetName);
            saveInfo.WriteAttribute("basedOn", basedOn, null);
            saveInfo.WriteAttribute("useFlatMode", UseFlatMode, DefaultableBoolean.Default);
            saveInfo.WriteAttribute("useOsThemes", UseOsThemes, DefaultableBoolean.Default);
            saveInfo.WriteAttribute("viewStyle", ViewStyle, ViewStyle.Default);
            saveInfo.WriteAttribute("headerStyle", HeaderStyle, HeaderStyle.Default);
            saveInfo.WriteAttribute("buttonStyle", ButtonStyle, UIElementButtonStyle.Default);
            saveInfo.WriteAttribute("resolutionOrder", ResolutionOrder, ResolutionOrder.Default);
            WriteGroup(saveInfo, "componentStyles", componentStyles);
            WriteGroup(saveInfo, "sharedObjects", sharedObjects);
            WriteGroup(saveInfo, "styles", styles);
            if (targetComponents.Count > 0)
            {
                writer.WriteStartElement("targetComponents");
                foreach (string componentName in targetComponents)
                {
                    writer.WriteStartElement("component");
                    writer.WriteAttributeString("name", componentName);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }

        private static void WriteGroup(StyleSaveInfo saveInfo, string elementName, Hashtable items)
        {
            ArrayList names = new ArrayList(items.Keys);
            names.Sort(StyleUtilities.StringComparer);
            bool started = false;
            foreach (string itemName in names)
            {
                StyleInfoBase item = (StyleInfoBase)items[itemName];
                if (!item.ShouldSerialize(StyleLibraryCategories.All) && !saveInfo.SaveEmptyElements)
                    continue;
                if (!started)
                {
                    saveInfo.Writer.WriteStartElement(elementName);
                    started = true;
                }
                item.Save(saveInfo, itemName);
            }
            if (started)
                saveInfo.Writer.WriteEndElement();
        }

        // Reads the styleSet element the reader is on; the reader is left on the node after it.
        internal static StyleSetInfo Create(XmlReader reader, StyleParseInfo parseInfo)
        {
            XElement element = (XElement)XNode.ReadFrom(reader);
            StyleSetInfo set = new StyleSetInfo(parseInfo.Library, (string)element.Attribute("name"));
            set.basedOn = (string)element.Attribute("basedOn");
            set.UseFlatMode = parseInfo.GetAttribute(element, "useFlatMode", DefaultableBoolean.Default);
            set.UseOsThemes = parseInfo.GetAttribute(element, "useOsThemes", DefaultableBoolean.Default);
            set.ViewStyle = parseInfo.GetAttribute(element, "viewStyle", ViewStyle.Default);
            set.HeaderStyle = parseInfo.GetAttribute(element, "headerStyle", HeaderStyle.Default);
            set.ButtonStyle = parseInfo.GetAttribute(element, "buttonStyle", UIElementButtonStyle.Default);
            set.ResolutionOrder = parseInfo.GetAttribute(element, "resolutionOrder", ResolutionOrder.Default);
            foreach (XElement e in Children(element, "componentStyles", "componentStyle"))
                set.componentStyles[(string)e.Attribute("name") ?? string.Empty] = ComponentStyleInfo.Create(e, parseInfo);
            foreach (XElement e in Children(element, "sharedObjects", "sharedObject"))
                set.sharedObjects[(string)e.Attribute("name") ?? string.Empty] = SharedObjectStyleInfo.Create(e, parseInfo);
            foreach (XElement e in Children(element, "styles", "style"))
                set.styles[(string)e.Attribute("role") ?? string.Empty] = StyleInfo.Create(e, parseInfo);
            foreach (XElement e in Children(element, "targetComponents", "component"))
            {
                string componentName = (string)e.Attribute("name");
                if (string.IsNullOrEmpty(componentName) || set.targetComponents.Contains(componentName))
                    continue;
                try
                {
                    if (parseInfo.Library != null && set.name != null)
                        parseInfo.Library.AddTargetComponent(set.name, componentName);
                    set.targetComponents.Add(componentName);
                }
                catch (InvalidOperationException)
                {
                    if (parseInfo.CanThrowExceptions)
                        throw;
                }
            }
            return set;
        }

        private static IEnumerable<XElement> Children(XElement element, string groupName, string itemName)
        {
            foreach (XElement group in element.Elements(groupName))
            {
                foreach (XElement item in group.Elements(itemName))
                    yield return item;
            }
        }
    }
}
