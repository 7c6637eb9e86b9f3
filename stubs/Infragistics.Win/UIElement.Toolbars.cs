// Plain stand-in for part of the Infragistics.Win library, which can't be had: what the toolbar pieces
// add to the UI element: the adjustable (resizing) area, the hover notification and the room kept for
// child elements. Written from the callers' use.

using System.Drawing;

namespace Infragistics.Win
{
    public partial class UIElement
    {
        // True when the point is where a drag resizes the element; a plain element has no such area.
        public virtual bool PointInAdjustableArea(Point point)
        {
            return false;
        }

        // Whether the element is told when the mouse rests over it (OnMouseHover).
        protected virtual bool WantsMouseHoverNotification
        {
            get { return false; }
        }

        protected internal virtual void OnMouseHover()
        {
        }

        // The number of child elements the element expects, to size its collection.
        protected virtual int ChildElementArrayCapacity
        {
            get { return 4; }
        }

        // As the one of UIElementsCollection, for a plain list of elements.
        public static UIElement ExtractExistingElement(System.Collections.ArrayList elements, System.Type type, bool remove)
        {
            UIElementsCollection collection = elements as UIElementsCollection;
            if (collection != null)
                return ExtractExistingElement(collection, type, remove);
            if (elements == null)
                return null;
            for (int i = 0; i < elements.Count; i++)
            {
                UIElement element = elements[i] as UIElement;
                if (element != null && element.GetType() == type)
                {
                    if (remove)
                        elements.RemoveAt(i);
                    return element;
                }
            }
            return null;
        }
    }
}
