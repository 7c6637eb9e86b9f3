// Plain stand-in for part of the Infragistics.Win library, which can't be had: the editor that edits a
// value through an input mask, the mask editor of a property grid and the converter of a mask.

using System;
using System.ComponentModel;
using System.Drawing.Design;

namespace Infragistics.Win.UltraWinMaskedEdit
{
    public class EditorWithMask : EmbeddableEditorBase
    {
        public SpinButtonDisplayStyle SpinButtonDisplayStyle { get; set; }

        // A prompt character must be one that can be seen or typed: no control character.
        public static bool IsValidPromptChar(char promptChar)
        {
            return !char.IsControl(promptChar);
        }

        public override Type GetEmbeddableElementType()
        {
            return typeof(EmbeddableUIElementBase);
        }

        public override bool CanEditType(Type type)
        {
            return type == typeof(string) || type.IsPrimitive || type == typeof(decimal) || type == typeof(DateTime);
        }
    }

    public class MaskUITypeEditor : UITypeEditor
    {
    }

    public class MaskTypeConverter : StringConverter
    {
    }
}
