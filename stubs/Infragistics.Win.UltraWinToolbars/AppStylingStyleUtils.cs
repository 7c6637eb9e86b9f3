// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had: the
// manager's code (UltraToolbarsManager.AppearanceResolution.cs) names the part's style helpers as AppStyling.StyleUtils;
// they are the part's own StyleUtils (StyleUtils.cs), which this passes on to.

using System;
using Infragistics.Win.UltraWinToolbars;

namespace Infragistics.Win.AppStyling
{
    internal static class StyleUtils
    {
        // The roles the manager's code names this way.
        internal enum Role
        {
            ToolbarBase,
            MenuSideStrip
        }

        internal static ResolutionOrderInfo GetResolutionOrder(UltraToolbarsManager manager)
        {
            return UltraWinToolbars.StyleUtils.GetResolutionOrder(manager);
        }

        internal static UIRole GetRole(UltraToolbarsManager manager, Role role)
        {
            return UltraWinToolbars.StyleUtils.GetRole(manager,
                (UltraWinToolbars.StyleUtils.Role)Enum.Parse(typeof(UltraWinToolbars.StyleUtils.Role), role.ToString()));
        }
    }
}
