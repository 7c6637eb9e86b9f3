// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the embeddable
// editor (see Embeddable.cs), as the list view's item settings ask it. Written from the callers' use.

using System;

namespace Infragistics.Win
{
    public abstract partial class EmbeddableEditorBase
    {
        // True when the editor can edit values of the type; an editor edits its values as text.
        public virtual bool CanEditType(Type type)
        {
            return type == typeof(string);
        }
    }
}
