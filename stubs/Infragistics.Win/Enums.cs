// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// the enumerations of namespace Infragistics.Win that the program and the control pieces use.
// Each has a Default member, the "not set" value; the other values are the ones the callers name.

namespace Infragistics.Win
{
    public enum DefaultableBoolean
    {
        Default,
        True,
        False
    }

    public enum DropDownStyle
    {
        Default,
        DropDown,
        DropDownList
    }

    public enum GradientStyle
    {
        Default,
        None,
        Vertical,
        Horizontal,
        ForwardDiagonal,
        Rectangular
    }

    public enum GradientAlignment
    {
        Default,
        Container
    }

    public enum HAlign
    {
        Default,
        Left,
        Center,
        Right
    }

    public enum VAlign
    {
        Default,
        Top,
        Middle,
        Bottom
    }

    public enum ImageBackgroundStyle
    {
        Default,
        Stretched
    }

    public enum ToolTipDisplayStyle
    {
        Default,
        BalloonTip
    }

    public enum ToolTipImage
    {
        Default
    }

    public enum UIElementBorderStyle
    {
        Default,
        None,
        Solid
    }

    public enum Alpha
    {
        Default,
        Opaque
    }
}
