// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the embeddable
// editor owner (see Embeddable.cs), as the list view's item owner overrides it. Each member gives what
// an owner that has nothing to add gives: no format, image list, value list, mask, padding or key of its
// own; single-line text; the type of the value itself. Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win
{
    public abstract partial class EmbeddableEditorOwnerBase
    {
        // The type of the value shown in the context: the value's own type, or Object when there is none.
        public virtual Type GetDataType(object ownerContext)
        {
            object value = GetValue(ownerContext);
            return value != null ? value.GetType() : typeof(object);
        }

        public virtual void GetFormatInfo(object ownerContext, out string format, out IFormatProvider provider)
        {
            format = null;
            provider = null;
        }

        public virtual ImageList GetImageList(object ownerContext)
        {
            return null;
        }

        public virtual Color GetImageTransparentColor(object ownerContext)
        {
            return Color.Empty;
        }

        // The text shown for a null value; false when the owner gives none.
        public virtual bool GetNullText(object ownerContext, out string nullText)
        {
            nullText = string.Empty;
            return false;
        }

        public virtual IValueList GetValueList(object ownerContext)
        {
            return null;
        }

        // The mask and its modes; false when the owner gives no mask.
        public virtual bool GetMaskInfo(object ownerContext, out string mask, out MaskMode dataMode, out MaskMode displayMode, out MaskMode clipMode)
        {
            mask = null;
            dataMode = MaskMode.Raw;
            displayMode = MaskMode.Raw;
            clipMode = MaskMode.Raw;
            return false;
        }

        public virtual bool GetMaxLines(object ownerContext, out int maxLines)
        {
            maxLines = 0;
            return false;
        }

        public virtual bool GetPadding(object ownerContext, out Size padding)
        {
            padding = Size.Empty;
            return false;
        }

        public virtual ScrollBarLook GetScrollBarLook(object ownerContext)
        {
            return null;
        }

        public virtual bool IsMultiLine(object ownerContext)
        {
            return false;
        }

        public virtual bool IsKeyMapped(Keys keyData, EmbeddableUIElementBase element)
        {
            return false;
        }

        public virtual bool EnterEditModeOnClick(object ownerContext)
        {
            return false;
        }

        public virtual bool UseDefaultEditorCursor(object ownerContext)
        {
            return true;
        }

        // A press on the editor's element; the owner may take it (EatMessage) or pass it on.
        public virtual void OnEditorMouseDown(EmbeddableUIElementBase embeddableElem, EmbeddableMouseDownEventArgs e)
        {
        }

        // Asked before the editor enters edit mode in the element; false keeps it out.
        protected virtual bool OnEditorBeforeEnterEditMode(EmbeddableEditorBase editor, EmbeddableUIElementBase element)
        {
            return true;
        }
    }
}
