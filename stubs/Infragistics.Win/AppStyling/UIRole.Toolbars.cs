// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the role (see
// StyleUtilities.cs): whether its style has settings for a state, and the border style it gives.

namespace Infragistics.Win.AppStyling
{
    public partial class UIRole
    {
        public bool HasAppearance(RoleState state)
        {
            if (this.IsEmpty)
                return false;
            StyleInfo info = this.StyleInfo;
            return info != null && !info.IsEmpty && info.GetState(state) != null && info.GetState(state).AppearanceFlags != 0;
        }

        public UIElementBorderStyle BorderStyle
        {
            get
            {
                StyleInfo info = this.IsEmpty ? null : this.StyleInfo;
                object value = info != null ? info.GetPropertyValue(StyleProperty.BorderStyle, false) : null;
                return value is UIElementBorderStyle ? (UIElementBorderStyle)value : UIElementBorderStyle.Default;
            }
        }
    }
}
