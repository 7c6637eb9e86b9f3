// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the component role
// (see StyleUtilities.cs), as a component with many roles and custom properties asks it: its roles by
// number (the names a derived role gives), where the style stands against the component's own settings,
// its view style, its custom properties as the style library gives them, and the values it resolved
// from them, kept by number until the style changes. Written from the callers' use.

using System.Collections;

namespace Infragistics.Win.AppStyling
{
    public partial class ComponentRole
    {
        private readonly Hashtable cachedPropertyValues = new Hashtable();

        // The names of the roles the component asks for by number; none unless a derived role gives them.
        protected virtual string[] GetCachedRoleNames()
        {
            return null;
        }

        public UIRole GetRole(int roleIndex)
        {
            string[] names = this.GetCachedRoleNames();
            if (names == null || roleIndex < 0 || roleIndex >= names.Length || names[roleIndex] == null)
                return null;
            return StyleManager.FromComponentRole(this).GetRole(this, names[roleIndex]);
        }

        private ComponentStyleInfo StyleInfo
        {
            get { return StyleManager.FromComponentRole(this).CreateComponentStyleInfo(this); }
        }

        public ResolutionOrder ResolutionOrder
        {
            get { return this.StyleInfo.ResolutionOrder; }
        }

        public ResolutionOrderInfo GetResolutionOrderInfo()
        {
            return new ResolutionOrderInfo(this.ResolutionOrder);
        }

        public ViewStyle ViewStyle
        {
            get { return this.StyleInfo.ViewStyle; }
        }

        public bool HasProperty(string name)
        {
            string value;
            return this.StyleInfo.TryGetProperty(name, out value);
        }

        // The custom property's value as the style library keeps it (text); null when it has none.
        public object GetProperty(string name)
        {
            string value;
            return this.StyleInfo.TryGetProperty(name, out value) ? value : null;
        }

        public bool GetCachedProperty(int propertyIndex, out object value)
        {
            value = this.cachedPropertyValues[propertyIndex];
            return this.cachedPropertyValues.ContainsKey(propertyIndex);
        }

        // Resolves a property from the style's value and the control's own value by the resolution order
        // (a value equal to notSetValue counts as not set; fallbackValue when neither is set) and keeps it.
        public object CachePropertyValue(object styleValue, object controlValue, object notSetValue, object fallbackValue, int propertyIndex)
        {
            if (styleValue is string && controlValue != null && !(controlValue is string))
                styleValue = StyleUtilities.FromXmlString(controlValue.GetType(), (string)styleValue);
            bool styleSet = styleValue != null && !Equals(styleValue, notSetValue);
            bool controlSet = controlValue != null && !Equals(controlValue, notSetValue);
            ResolutionOrderInfo order = this.GetResolutionOrderInfo();
            object value;
            if (styleSet && order.UseStyleBefore)
                value = styleValue;
            else if (controlSet && order.UseControlInfo)
                value = controlValue;
            else if (styleSet && order.UseStyleAfter)
                value = styleValue;
            else
                value = fallbackValue;
            this.cachedPropertyValues[propertyIndex] = value;
            return value;
        }

        public void ClearCachedPropertyValues()
        {
            this.cachedPropertyValues.Clear();
        }
    }
}
