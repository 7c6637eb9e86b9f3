// Plain stand-in for part of the Infragistics.Win library, which can't be had: the owner an editor is
// made with, which it asks for what the owner of the moment leaves unsaid (limits, format, border).

namespace Infragistics.Win.UltraWinEditors
{
    public class DefaultEditorOwner : EmbeddableEditorOwnerBase
    {
        // The default owner holds no value of its own.
        public override object GetValue(object ownerContext)
        {
            return null;
        }
    }
}
