// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the embeddable
// editor owner (see Embeddable.cs), as the toolbar manager's editor owner overrides it. Each member
// gives what an owner that has nothing to add gives. Written from the callers' use.

using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public abstract partial class EmbeddableEditorOwnerBase
    {
        public virtual void AccessibilityNotifyClients(object ownerContext, AccessibleEvents eventId)
        {
        }

        public virtual bool GetAutoEdit(object ownerContext)
        {
            return false;
        }

        public virtual CharacterCasing GetCharacterCasing(object ownerContext)
        {
            return CharacterCasing.Normal;
        }

        // What the editor keeps for the context between uses; the owner may keep nothing.
        public virtual object GetEditorContext(object ownerContext)
        {
            return null;
        }

        public virtual void SetEditorContext(object ownerContext, object editorContext)
        {
        }

        public virtual bool GetMaxLength(object ownerContext, out int maxLength)
        {
            maxLength = 0;
            return false;
        }

        public virtual bool GetPasswordChar(object ownerContext, out char passwordChar)
        {
            passwordChar = '\0';
            return false;
        }

        public virtual bool GetPromptChar(object ownerContext, out char promptChar)
        {
            promptChar = '_';
            return false;
        }

        public virtual bool GetSizeOfImages(object ownerContext, out Size sizeOfImages)
        {
            sizeOfImages = Size.Empty;
            return false;
        }

        public virtual TextRenderingMode GetTextRenderingMode(object ownerContext)
        {
            return TextRenderingMode.Default;
        }

        // The smallest and largest value the context allows; null for no limit.
        public virtual object GetMinValue(object ownerContext)
        {
            return null;
        }

        public virtual object GetMaxValue(object ownerContext)
        {
            return null;
        }

        public virtual bool IsNullable(object ownerContext)
        {
            return true;
        }

        public virtual bool IsVertical(object ownerContext)
        {
            return false;
        }

        public virtual bool MustSelectFromList(object ownerContext)
        {
            return false;
        }

        public virtual bool ShowHotkeyPrefix(object ownerContext)
        {
            return false;
        }

        public virtual void OnEditorDoubleClick(EmbeddableUIElementBase embeddableElem, EmbeddableClickEventArgs e)
        {
        }

        // The editor has lost the focus while in edit mode.
        public virtual void OnLeaveEditor(EmbeddableEditorBase editor)
        {
        }
    }
}
