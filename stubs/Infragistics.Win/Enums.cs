// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// the enumerations of namespace Infragistics.Win that the program and the control pieces use.
// Each has a Default member (or None), the "not set" value; the other values are the ones the callers name.

using System;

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
        Element,
        Container,
        Form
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
        Centered,
        Tiled,
        Stretched
    }

    public enum ImageBackgroundOrigin
    {
        Default,
        Container,
        Form
    }

    /// <summary>
    /// Only Default and None are defined in this stub, so no hatch pattern can be chosen; the
    /// library's BackHatchStyle also lists hatch patterns such as Horizontal and Vertical.
    /// </summary>
    public enum BackHatchStyle
    {
        Default,
        None
    }

    public enum TextTrimming
    {
        Default,
        None,
        Character,
        Word,
        EllipsisCharacter,
        EllipsisWord,
        EllipsisPath
    }

    public enum ToolTipDisplayStyle
    {
        Default,
        Standard,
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
        Solid,
        Inset,
        Raised,
        InsetSoft,
        RaisedSoft,
        Dashed,
        Dotted
    }

    public enum UIElementButtonStyle
    {
        Default,
        Button,
        Flat,
        WindowsXPCommandButton,
        PopupSoftBorderless
    }

    public enum UIElementButtonState
    {
        Normal,
        MouseOverButton,
        MouseDownAndOver
    }

    public enum UIElementInputType
    {
        MouseClick,
        MouseDoubleClick,
        MouseDownUp,
        MouseEnterLeave
    }

    public enum HeaderStyle
    {
        Default,
        Standard,
        WindowsXPCommand,
        XPThemed
    }

    public enum Alpha
    {
        Default,
        Opaque,
        Transparent,
        UseAlphaLevel
    }

    // The modifier keys a key mapping requires or excludes.
    [Flags]
    public enum SpecialKeys
    {
        None = 0,
        Shift = 1,
        Ctrl = 2,
        Alt = 4,
        ShiftCtrl = Shift | Ctrl,
        AltShift = Alt | Shift,
        AltCtrl = Alt | Ctrl,
        All = Shift | Ctrl | Alt
    }

    [Flags]
    public enum GdiDrawStringFlags
    {
        None = 0
    }

    public enum EmbeddableEditorArea
    {
        Default,
        Text,
        Button,
        Custom,
        Item,
        Header,
        UserEdit
    }

    public enum EmbeddableElementDisplayStyle
    {
        Default,
        Standard,
        Office2000,
        OfficeXP,
        Office2003,
        VisualStudio2005
    }

    public enum ValueListDisplayStyle
    {
        Default,
        DisplayText,
        Picture,
        DisplayTextAndPicture
    }

    public enum DropDownListAlignment
    {
        Default,
        Left,
        Center,
        Right
    }

    public enum ScaleImage
    {
        Default,
        Never,
        OnlyWhenNeeded,
        Always
    }

    public enum ValueListChangeType
    {
        ItemAdded,
        ItemRemoved,
        Reset
    }

    public enum ValueListPropIds
    {
        DataValue,
        DisplayText,
        DisplayStyle,
        ValueListItems
    }

    public enum ValueListDropDownAction
    {
        SelectFirstItem,
        SelectNextItem,
        SelectPreviousItem,
        PageUp,
        PageDown,
        CommitSelection,
        CloseDropDown
    }

    [Flags]
    public enum ValueListDropDownStates
    {
        None = 0,
        HasSelectedItem = 1,
        FirstItemIsSelected = 2,
        LastItemIsSelected = 4,
        IsDroppedDown = 8
    }
}
