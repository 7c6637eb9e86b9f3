// Plain stand-in for part of the Infragistics.Win library, which can't be had: the interfaces by which a
// component offers its image list, its pop-up items and the type of value it edits, and the enumerations
// of the editors (text rendering, spin buttons, value conversions, where a drop-down opens).

using System;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public interface IImageListProvider
    {
        ImageList ImageList { get; }
    }

    // An item (a pop-up menu, say) that a component can show for another control.
    public interface IPopupItem
    {
    }

    public interface IPopupItemProvider
    {
        string[] GetPopupList();
        IPopupItem GetPopupItem(string key);
        string VerifyPopupItemKey(string key);
    }

    public interface IEditType
    {
        Type EditType { get; }
    }

    public enum TextRenderingMode
    {
        Default,
        GDI,
        GDIPlus
    }

    public enum SpinButtonDisplayStyle
    {
        None,
        OnLeft,
        OnRight
    }

    // Which way a value is converted between the editor, the data and the text shown.
    public enum ConversionDirection
    {
        EditorValueToDataValue,
        DataValueToEditorValue,
        DataValueToDisplayText,
        DisplayTextToDataValue
    }

    // Where a drop-down opens against the rectangle it must not cover.
    public enum DropDownPosition
    {
        BelowExclusionRect,
        AboveExclusionRect,
        LeftOfExclusionRect,
        RightOfExclusionRect
    }

    public delegate void BeforeExitEditModeEventHandler(object sender, BeforeExitEditModeEventArgs e);

    public class BeforeExitEditModeEventArgs : System.ComponentModel.CancelEventArgs
    {
    }
}
