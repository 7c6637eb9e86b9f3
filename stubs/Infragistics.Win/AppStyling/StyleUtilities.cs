// Plain stand-in for part of the Infragistics.Win library, which can't be had: the helpers of the
// styling pieces (bit arrays of states and properties and the value arrays packed by them, the tables
// of roles and component properties that assemblies register, the role an owner's element has), the
// role (UIRole) and component role (ComponentRole) themselves, and the registration types. Roles and
// components are registered by an assembly through AssemblyStyleInfoAttribute naming an
// AssemblyStyleInfo class. Written from the callers' use.

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.AppStyling.Definitions;

namespace Infragistics.Win.AppStyling
{
    public interface ISupportAppStyling
    {
        ComponentRole ComponentRole { get; }
    }

    // Names a component (a control of a kind) to the style library, which may give it a style set of its own.
    public partial class ComponentRole : IDisposable
    {
        private readonly string name;
        private bool enabled = true;
        private bool disposed;

        public ComponentRole(string name)
        {
            this.name = name;
        }

        public virtual string Name
        {
            get { return name; }
        }

        // A disabled component is drawn without any style.
        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; }
        }

        // The style set this component asks for; the library's target or default set when none or unknown.
        public string StyleSetName { get; set; }

        public bool Disposed
        {
            get { return disposed; }
        }

        public void Dispose()
        {
            disposed = true;
        }
    }

    // A role of the current style set: resolves the appearance its style gives for a state.
    public partial class UIRole
    {
        private readonly string name;
        private readonly StyleManager manager;
        private StyleInfo styleInfo;
        private int styleVersion = -1;

        internal UIRole(string name, StyleManager manager)
        {
            this.name = name;
            this.manager = manager;
        }

        public string Name
        {
            get { return name; }
        }

        public bool IsEmpty
        {
            get { return string.IsNullOrEmpty(name); }
        }

        // The merged style of the role (its own, its ancestors', the based-on sets' and resources), kept until the styles change.
        private StyleInfo StyleInfo
        {
            get
            {
                int version = manager.Version;
                if (styleInfo == null || styleVersion != version)
                {
                    styleInfo = manager.CreateStyleInfo(this);
                    styleVersion = version;
                }
                return styleInfo;
            }
        }

        // Fills the requested properties from the state's settings, then from the Normal state's.
        public void ResolveAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps, RoleState state)
        {
            if (IsEmpty || requestedProps == 0)
                return;
            StyleInfo info = StyleInfo;
            if (info == null || info.IsEmpty)
                return;
            for (long bit = 1; bit <= (long)state; bit <<= 1)
            {
                if ((bit & (long)state) != 0 && bit != (long)RoleState.Normal)
                    Merge(info.GetState((RoleState)bit), ref appData, ref requestedProps);
            }
            Merge(info.GetState(RoleState.Normal), ref appData, ref requestedProps);
        }

        private static void Merge(StateInfo stateInfo, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (stateInfo == null)
                return;
            AppearanceData stateData = stateInfo.ToData();
            AppearanceData.Merge(ref appData, ref stateData, ref requestedProps);
        }

        public override string ToString()
        {
            return name ?? string.Empty;
        }
    }

    public static partial class StyleUtilities
    {
        // Hashtable of the style library; keys compare as written.
        internal class StyleHashtable : Hashtable
        {
            internal StyleHashtable(int capacity, float loadFactor) : base(capacity, loadFactor)
            {
            }
        }

        private class NameComparer : IComparer
        {
            public int Compare(object x, object y)
            {
                return string.Compare(x as string, y as string, StringComparison.CurrentCultureIgnoreCase);
            }
        }

        private static readonly IComparer stringComparer = new NameComparer();
        private static readonly List<AssemblyStyleInfo> registeredInfos = new List<AssemblyStyleInfo>();

        // Sorts names without regard to case (null first).
        public static IComparer StringComparer
        {
            get { return stringComparer; }
        }

        public static bool AreEqual(string a, string b)
        {
            return string.Equals(a, b, StringComparison.Ordinal);
        }

        internal static Hashtable CreateHashtable()
        {
            return new Hashtable();
        }

        internal static Hashtable CreateHashtable(int capacity, float loadFactor)
        {
            return new Hashtable(capacity, Math.Max(0.1f, Math.Min(1f, loadFactor)));
        }

        #region Bit arrays

        public static int GetBitCount(long bits)
        {
            int count = 0;
            for (ulong v = (ulong)bits; v != 0; v &= v - 1)
                count++;
            return count;
        }

        public static int GetBitCount(RoleState bits) { return GetBitCount((long)bits); }
        public static int GetBitCount(StyleProperty bits) { return GetBitCount((long)bits); }
        public static int GetBitCount(AppearancePropFlags bits) { return GetBitCount((long)bits); }

        // The index of bit among the set bits of flags (how many set bits are below it).
        public static int IndexOfBit(long bit, long flags)
        {
            return GetBitCount(flags & (bit - 1));
        }

        // Calls back for each set bit, lowest first.
        internal static void IterateBitArrayHelper(long flags, object context, BitArrayIteratorCallback callback)
        {
            for (int i = 0; i < 64; i++)
            {
                long bit = 1L << i;
                if ((flags & bit) != 0)
                    callback(bit, context);
            }
        }

        // Copies each value of source (packed by sourceFlags) into its slot of target (packed by
        // targetFlags) when that slot is still empty, so the values merged first win.
        public static void MergeArrays(object[] source, long sourceFlags, object[] target, long targetFlags)
        {
            if (source == null || target == null)
                return;
            int index = 0;
            for (int i = 0; i < 64 && index < source.Length; i++)
            {
                long bit = 1L << i;
                if ((sourceFlags & bit) == 0)
                    continue;
                object value = source[index++];
                if ((targetFlags & bit) == 0 || value == null)
                    continue;
                int targetIndex = IndexOfBit(bit, targetFlags);
                if (targetIndex < target.Length && target[targetIndex] == null)
                    target[targetIndex] = value;
            }
        }

        public static void MergeArrays(object[] source, int sourceFlags, object[] target, int targetFlags)
        {
            MergeArrays(source, (long)sourceFlags, target, (long)targetFlags);
        }

        #endregion

        internal static object GetDefaultValue(StyleProperty property)
        {
            switch (property)
            {
                case StyleProperty.BorderStyle: return UIElementBorderStyle.Default;
                case StyleProperty.ButtonStyle: return UIElementButtonStyle.Default;
                default: return null;
            }
        }

        public static AppStyleProperty FindProperty(string propertyName, AppStyleProperty[] properties)
        {
            if (properties == null || propertyName == null)
                return null;
            foreach (AppStyleProperty property in properties)
            {
                if (property != null && string.Equals(property.PropertyName, propertyName, StringComparison.OrdinalIgnoreCase))
                    return property;
            }
            return null;
        }

        // The text a value is kept as in a style library (invariant culture).
        internal static string ToXmlString(object value)
        {
            if (value == null)
                return null;
            if (value is string)
                return (string)value;
            if (value is Color)
            {
                Color color = (Color)value;
                return color.IsNamedColor ? color.Name : "#" + color.ToArgb().ToString("X8", CultureInfo.InvariantCulture);
            }
            if (value is Enum)
                return value.ToString();
            TypeConverter converter = TypeDescriptor.GetConverter(value.GetType());
            return converter.ConvertToInvariantString(value);
        }

        internal static object FromXmlString(Type type, string text)
        {
            if (type == typeof(string) || type == typeof(object))
                return text;
            if (type == typeof(Color) && text.StartsWith("#") && text.Length == 9)
                return Color.FromArgb(int.Parse(text.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture));
            if (type.IsEnum)
                return Enum.Parse(type, text, true);
            return TypeDescriptor.GetConverter(type).ConvertFromInvariantString(text);
        }

        #region Registered roles and components

        // Adds to results the style information types that the assembly registers.
        internal static void GetAssemblyInfoTypes(ArrayList results, Assembly assembly)
        {
            try
            {
                foreach (AssemblyStyleInfoAttribute attribute in assembly.GetCustomAttributes(typeof(AssemblyStyleInfoAttribute), false))
                {
                    if (attribute.StyleInfoType != null && !results.Contains(attribute.StyleInfoType))
                        results.Add(attribute.StyleInfoType);
                }
            }
            catch (Exception)
            {
                // An assembly whose attributes can't be read registers nothing.
            }
        }

        internal static AssemblyStyleInfo[] CreateAssemblyStyleInfos(Type[] types)
        {
            List<AssemblyStyleInfo> infos = new List<AssemblyStyleInfo>();
            foreach (Type type in types)
            {
                try
                {
                    AssemblyStyleInfo info = Activator.CreateInstance(type, true) as AssemblyStyleInfo;
                    if (info != null)
                        infos.Add(info);
                }
                catch (Exception)
                {
                    // A registration that can't be made is left out.
                }
            }
            lock (registeredInfos)
                registeredInfos.AddRange(infos);
            return infos.ToArray();
        }

        internal static Hashtable CreateRoleHierarchy(AssemblyStyleInfo[] infos) { Hashtable t = new Hashtable(); UpdateRoleHierarchy(t, infos); return t; }
        internal static Hashtable CreateSupportedRoleProps(AssemblyStyleInfo[] infos) { Hashtable t = new Hashtable(); UpdateSupportedRoleProps(t, infos); return t; }
        internal static Hashtable CreateSupportedComponentProps(AssemblyStyleInfo[] infos) { Hashtable t = new Hashtable(); UpdateSupportedCompProps(t, infos); return t; }
        internal static Hashtable CreateCustomPropertyTable(AssemblyStyleInfo[] infos) { Hashtable t = new Hashtable(); UpdateCustomPropertyTable(t, infos); return t; }
        internal static Hashtable CreateSharedCustomPropertyTable(AssemblyStyleInfo[] infos) { Hashtable t = new Hashtable(); UpdateSharedCustomPropertyTable(t, infos); return t; }

        // Role name to the name of its base role.
        internal static void UpdateRoleHierarchy(Hashtable table, AssemblyStyleInfo[] infos)
        {
            foreach (AssemblyStyleInfo info in infos)
                foreach (UIRoleDefinition role in info.GetRoles())
                    table[role.Name] = string.IsNullOrEmpty(role.BaseRole) ? null : role.BaseRole;
        }

        internal static void UpdateSupportedRoleProps(Hashtable table, AssemblyStyleInfo[] infos)
        {
            foreach (AssemblyStyleInfo info in infos)
                foreach (UIRoleDefinition role in info.GetRoles())
                    table[role.Name] = role.SupportedProperties;
        }

        internal static void UpdateSupportedCompProps(Hashtable table, AssemblyStyleInfo[] infos)
        {
            foreach (AssemblyStyleInfo info in infos)
                foreach (ComponentRoleDefinition component in info.GetComponentRoles())
                    table[component.Name] = component.SupportedProperties;
        }

        internal static void UpdateCustomPropertyTable(Hashtable table, AssemblyStyleInfo[] infos)
        {
            foreach (AssemblyStyleInfo info in infos)
                foreach (ComponentRoleDefinition component in info.GetComponentRoles())
                    table[component.Name] = component.CustomProperties;
        }

        internal static void UpdateSharedCustomPropertyTable(Hashtable table, AssemblyStyleInfo[] infos)
        {
            foreach (AssemblyStyleInfo info in infos)
                foreach (SharedObjectDefinition sharedObject in info.GetSharedObjects())
                    table[sharedObject.Name] = sharedObject.CustomProperties;
        }

        // The roles (as a tree under their base roles), components and shared objects registered so far.
        internal static RegisteredStyleInfo CreateRegisteredStyleInfo()
        {
            // Asking the style manager makes it take in the assemblies loaded since it last looked.
            StyleManager.IsPropertySupported(string.Empty, SupportedComponentProperties.None);
            List<UIRoleDefinition> roles = new List<UIRoleDefinition>();
            List<ComponentRoleDefinition> components = new List<ComponentRoleDefinition>();
            List<SharedObjectDefinition> sharedObjects = new List<SharedObjectDefinition>();
            lock (registeredInfos)
            {
                foreach (AssemblyStyleInfo info in registeredInfos)
                {
                    roles.AddRange(info.GetRoles());
                    components.AddRange(info.GetComponentRoles());
                    sharedObjects.AddRange(info.GetSharedObjects());
                }
            }
            return new RegisteredStyleInfo(roles, components, sharedObjects);
        }

        #endregion

        // The role of the given name for the element an embeddable editor shows in the owner's context,
        // and where the style stands against the owner's own settings.
        public static UIRole GetRole(EmbeddableEditorOwnerBase owner, object ownerContext, string roleName, out ResolutionOrderInfo resolutionOrder)
        {
            return GetRole(owner != null ? owner.GetComponentRole(ownerContext) : null, roleName, out resolutionOrder);
        }

        public static UIRole GetRole(IValueListOwner owner, string roleName, out ResolutionOrderInfo resolutionOrder)
        {
            IUltraControl ultraControl = owner != null ? owner.UltraControl : null;
            return GetRole(ultraControl != null ? ultraControl.ComponentRole : null, roleName, out resolutionOrder);
        }

        public static UIRole GetRole(ComponentRole componentRole, string roleName, out ResolutionOrderInfo resolutionOrder)
        {
            if (componentRole == null || roleName == null)
            {
                resolutionOrder = new ResolutionOrderInfo(ResolutionOrder.ControlOnly);
                return null;
            }
            StyleManager manager = StyleManager.FromComponentRole(componentRole);
            resolutionOrder = new ResolutionOrderInfo(manager.CreateComponentStyleInfo(componentRole).ResolutionOrder);
            return manager.GetRole(componentRole, roleName);
        }
    }

    // What the loaded assemblies register: the roles as a tree, the components and the shared objects.
    public class RegisteredStyleInfo
    {
        private readonly RoleNodeCollection rootRoles;
        private readonly ComponentRoleInfoCollection componentRoles;
        private readonly SharedObjectInfoCollection sharedObjects;

        internal RegisteredStyleInfo(List<UIRoleDefinition> roles, List<ComponentRoleDefinition> components, List<SharedObjectDefinition> sharedObjectDefinitions)
        {
            Dictionary<string, RoleNode> nodes = new Dictionary<string, RoleNode>();
            foreach (UIRoleDefinition role in roles)
                nodes[role.Name] = new RoleNode(role);
            rootRoles = new RoleNodeCollection();
            foreach (RoleNode node in nodes.Values)
            {
                RoleNode parent;
                if (!string.IsNullOrEmpty(node.Definition.BaseRole) && nodes.TryGetValue(node.Definition.BaseRole, out parent) && parent != node)
                    parent.ChildRoles.Add(node);
                else
                    rootRoles.Add(node);
            }
            componentRoles = new ComponentRoleInfoCollection(components);
            sharedObjects = new SharedObjectInfoCollection(sharedObjectDefinitions);
        }

        public RoleNodeCollection RootRoles { get { return rootRoles; } }
        public ComponentRoleInfoCollection ComponentRoles { get { return componentRoles; } }
        public SharedObjectInfoCollection SharedObjects { get { return sharedObjects; } }
    }

    public class RoleNode
    {
        private readonly UIRoleDefinition definition;
        private readonly RoleNodeCollection childRoles = new RoleNodeCollection();

        internal RoleNode(UIRoleDefinition definition)
        {
            this.definition = definition;
        }

        public UIRoleDefinition Definition { get { return definition; } }
        public RoleNodeCollection ChildRoles { get { return childRoles; } }
    }

    public class RoleNodeCollection : ReadOnlyCollectionBase
    {
        internal void Add(RoleNode node) { InnerList.Add(node); }
    }

    public class ComponentRoleInfoCollection : ReadOnlyCollectionBase
    {
        internal ComponentRoleInfoCollection(IEnumerable<ComponentRoleDefinition> items) { foreach (ComponentRoleDefinition item in items) InnerList.Add(item); }
    }

    public class SharedObjectInfoCollection : ReadOnlyCollectionBase
    {
        internal SharedObjectInfoCollection(IEnumerable<SharedObjectDefinition> items) { foreach (SharedObjectDefinition item in items) InnerList.Add(item); }
    }
}

namespace Infragistics.Win.AppStyling.Definitions
{
    // Names the class (an AssemblyStyleInfo) through which an assembly registers its roles and components.
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public class AssemblyStyleInfoAttribute : Attribute
    {
        private readonly Type styleInfoType;

        public AssemblyStyleInfoAttribute(Type styleInfoType)
        {
            this.styleInfoType = styleInfoType;
        }

        public Type StyleInfoType
        {
            get { return styleInfoType; }
        }
    }

    // The roles, components and shared objects an assembly registers.
    public abstract class AssemblyStyleInfo
    {
        public virtual UIRoleDefinition[] GetRoles() { return new UIRoleDefinition[0]; }
        public virtual ComponentRoleDefinition[] GetComponentRoles() { return new ComponentRoleDefinition[0]; }
        public virtual SharedObjectDefinition[] GetSharedObjects() { return new SharedObjectDefinition[0]; }
    }

    public class ComponentRoleDefinition
    {
        public string Name { get; private set; }
        public SupportedComponentProperties SupportedProperties { get; private set; }
        public AppStyleProperty[] CustomProperties { get; private set; }
    }

    public class SharedObjectDefinition
    {
        public string Name { get; private set; }
        public AppStyleProperty[] CustomProperties { get; private set; }
    }

    // A custom property a component or shared object has in a style library: its name, type and default.
    public partial class AppStyleProperty
    {
        private readonly string propertyName;
        private readonly Type propertyType;
        private readonly AppStylePropertyConverter converter;

        public AppStyleProperty(string propertyName, Type propertyType, AppStylePropertyConverter converter)
        {
            this.propertyName = propertyName;
            this.propertyType = propertyType;
            this.converter = converter;
        }

        public string PropertyName { get { return propertyName; } }
        public Type PropertyType { get { return propertyType; } }
        public object DefaultValue { get; set; }
        public string Description { get; set; }

        // The property's converter, or the plain one when it has none.
        public AppStylePropertyConverter ConverterResolved
        {
            get { return converter ?? AppStylePropertyConverter.Default; }
        }
    }

    // Turns a custom property's value into the text kept in a style library and back.
    public class AppStylePropertyConverter
    {
        internal static readonly AppStylePropertyConverter Default = new AppStylePropertyConverter();

        public virtual object ConvertFromString(AppStyleProperty property, string value)
        {
            return StyleUtilities.FromXmlString(property.PropertyType, value);
        }

        public virtual string ConvertToString(AppStyleProperty property, object value)
        {
            return StyleUtilities.ToXmlString(value);
        }
    }
}
