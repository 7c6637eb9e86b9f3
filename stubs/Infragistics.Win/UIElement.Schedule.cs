// Plain stand-in for part of the Infragistics.Win library, which can't be had: what the schedule
// pieces add to the UI element: accessibility, the selectable item and cursor an element stands for,
// descendants and reused elements found by their contexts, and hit tests. Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
    public partial class UIElement
    {
        public virtual bool IsAccessibleElement
        {
            get { return false; }
        }

        // The accessible object of the element; none for a plain element.
        public virtual AccessibleObject AccessibilityInstance
        {
            get { return null; }
        }

        // The item that a click on the element selects; none for a plain element.
        public virtual ISelectableItem SelectableItem
        {
            get { return null; }
        }

        // The cursor shown over the element; null for the control's own.
        public virtual Cursor Cursor
        {
            get { return null; }
        }

        // False when no descendant of the element can match the contexts, so the search skips it.
        protected virtual bool ContinueDescendantSearch(Type type, object[] contexts)
        {
            return true;
        }

        public bool PointInElement(Point point)
        {
            return PointInElement(point, false, false);
        }

        public bool PointInElement(Point point, bool ignoreClipping)
        {
            return PointInElement(point, false, ignoreClipping);
        }

        public UIElement GetDescendant(Type type, object context)
        {
            return GetDescendant(type, context == null ? null : new object[] { context });
        }

        // The first descendant of the type that has every context (as its primary context or as the
        // context of the context's type), depth first.
        public UIElement GetDescendant(Type type, object[] contexts)
        {
            VerifyChildElements(ControlElement, false);
            if (childElementsCollection == null)
                return null;
            foreach (UIElement child in childElementsCollection.ToArray())
            {
                if (child == null)
                    continue;
                if (type.IsInstanceOfType(child) && child.HasContexts(contexts))
                    return child;
                if (!child.ContinueDescendantSearch(type, contexts))
                    continue;
                UIElement found = child.GetDescendant(type, contexts);
                if (found != null)
                    return found;
            }
            return null;
        }

        private bool HasContexts(object[] contexts)
        {
            if (contexts == null)
                return true;
            foreach (object context in contexts)
            {
                if (context == null || Equals(PrimaryContext, context))
                    continue;
                if (!Equals(GetContext(context.GetType(), false), context))
                    return false;
            }
            return true;
        }

        // Finds an element of the type whose primary context is context (any, when context is null).
        public static UIElement ExtractExistingElement(UIElementsCollection elements, Type type, bool remove, object context)
        {
            if (elements == null)
                return null;
            for (int i = 0; i < elements.Count; i++)
            {
                UIElement e = elements[i];
                if (e != null && e.GetType() == type && (context == null || Equals(e.PrimaryContext, context)))
                {
                    if (remove)
                        elements.RemoveAt(i);
                    return e;
                }
            }
            return null;
        }

        // The accessible object of the deepest accessible element at the screen point.
        public AccessibleObject HitTest(int x, int y)
        {
            Control control = Control;
            if (control == null || !control.IsHandleCreated)
                return null;
            for (UIElement e = ElementFromPoint(control.PointToClient(new Point(x, y))); e != null; e = e.Parent)
            {
                if (e.IsAccessibleElement && e.AccessibilityInstance != null)
                    return e.AccessibilityInstance;
            }
            return null;
        }
    }

    public partial class AdjustableUIElement
    {
        // True when the point is where a drag resizes the element.
        public override bool PointInAdjustableArea(Point point)
        {
            return false;
        }

        public virtual Cursor GetAdjustableCursor(Point point)
        {
            return null;
        }
    }
}

namespace Infragistics.Win
{
    public partial class UIElement
    {
        // Positions the children when they are dirty; with recursive, their children too.
        public void VerifyChildElements(bool recursive)
        {
            VerifyChildElements(ControlElement, recursive);
        }
    }
}
