// Plain stand-in for part of the Infragistics.Win library, which can't be had: the enumerations and
// small types of the application styling namespaces that the styling pieces use. Written from the
// callers' use; the flag enumerations have one bit a value.

using System;

namespace Infragistics.Win.AppStyling
{
    // The states a role can have settings for; a role's settings for several states combine.
    [Flags]
    public enum RoleState : long
    {
        Normal = 1 << 0,
        HotTracked = 1 << 1,
        Pressed = 1 << 2,
        Selected = 1 << 3,
        Disabled = 1 << 4,
        Active = 1 << 5,
        Checked = 1 << 6,
        EditMode = 1 << 7,
        Focused = 1 << 8,
        VisitedLink = 1 << 9
    }

    // The non-appearance properties a role can set.
    [Flags]
    public enum StyleProperty
    {
        None = 0,
        BorderStyle = 1,
        ButtonStyle = 2
    }

    [Flags]
    public enum SupportedRoleProperties
    {
        None = 0,
        BorderStyle = 1,
        ButtonStyle = 2,
        Appearance = 4,
        All = BorderStyle | ButtonStyle | Appearance
    }

    [Flags]
    public enum SupportedComponentProperties
    {
        None = 0,
        ButtonStyle = 1,
        HeaderStyle = 2,
        ResolutionOrder = 4,
        ViewStyle = 8,
        UseFlatMode = 16,
        UseOsThemes = 32,
        All = ButtonStyle | HeaderStyle | ResolutionOrder | ViewStyle | UseFlatMode | UseOsThemes
    }

    public enum ViewStyle
    {
        Default,
        Standard,
        Office2003,
        Office2007,
        VisualStudio2005,
        Office2000,
        OfficeXP
    }

    // Whether the style's settings or the control's own settings win, or only one of them counts.
    public enum ResolutionOrder
    {
        Default,
        ControlOnly,
        StyleOnly,
        ControlThenStyle,
        StyleThenControl,
        // The control's own settings only (where no component role says otherwise).
        ForcePropertyResolution
    }

    [Flags]
    public enum StyleLibraryCategories
    {
        StyleSets = 1,
        Resources = 2,
        All = StyleSets | Resources
    }

    public enum StyleLoadOption
    {
        None,
        Validate,
        ValidateAndStore,
        ValidateAndDiscard
    }

    [Flags]
    public enum StyleMergeCategories
    {
        None = 0,
        Resources = 1,
        Descendants = 2,
        BasedOnStyleSets = 4,
        All = Resources | Descendants | BasedOnStyleSets
    }

    public enum ComponentRoleFilterState
    {
        Default,
        AffectedByCurrentStyleSet,
        NotAffectedByCurrentStyleSet
    }

    public enum RoleSelectionAction
    {
        SelectRole,
        SelectComponentRole,
        FilterByComponentRole
    }

    public delegate void StyleChangedEventHandler(object sender, StyleChangedEventArgs e);

    internal delegate void AssemblyStyleInfoLoadedEventHandler(object sender, AssemblyStyleInfoLoadedEventArgs e);

    // Called for each set bit of a bit array.
    internal delegate void BitArrayIteratorCallback(long bit, object context);

    // Where the style stands against the control's own settings when an appearance is resolved.
    public struct ResolutionOrderInfo
    {
        public bool UseStyleBefore;
        public bool UseControlInfo;
        public bool UseStyleAfter;

        public ResolutionOrderInfo(ResolutionOrder order)
        {
            UseStyleBefore = order == ResolutionOrder.Default || order == ResolutionOrder.StyleOnly || order == ResolutionOrder.StyleThenControl;
            UseControlInfo = order != ResolutionOrder.StyleOnly;
            UseStyleAfter = order == ResolutionOrder.ControlThenStyle;
        }
    }
}
