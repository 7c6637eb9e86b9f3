// Plain stand-in for part of the Infragistics.Win library, which can't be had: resolving an element's
// appearance from its role in the application style, for a state.

namespace Infragistics.Win.AppStyling
{
    public static class ApplicationStylingUtilities
    {
        // Fills the requested properties that the role's style gives for the state; nothing without a role.
        public static void ResolveAppearance(UIRole role, RoleState state, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (role != null)
                role.ResolveAppearance(ref appData, ref requestedProps, state);
        }
    }
}
