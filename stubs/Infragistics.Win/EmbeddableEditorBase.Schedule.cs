// Plain stand-in for part of the Infragistics.Win library, which can't be had: the form of
// GetEmbeddableElement that says how the element is to be shown (with edit elements, room kept for
// them, outer borders, as a tool tip). By default the editor shows the value the same way in each case.

namespace Infragistics.Win
{
    public abstract partial class EmbeddableEditorBase
    {
        public virtual EmbeddableUIElementBase GetEmbeddableElement(UIElement parent, EmbeddableEditorOwnerBase owner, object ownerContext,
            bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement)
        {
            return GetEmbeddableElement(parent, owner, ownerContext, previousElement);
        }
    }
}
