// Plain stand-in for part of the Infragistics.Win library, which can't be had: the accessible object
// of one UI element. Written from the callers' use.

using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    // Answers for a UI element: its bounds on the screen, a role and a name, its parent element's object.
    public class UIElementAccessibleObject : AccessibleObjectWrapper
    {
        private readonly UIElement element;
        private readonly AccessibleRole role;
        private string name;

        public UIElementAccessibleObject(UIElement element, AccessibleRole role, string name)
        {
            this.element = element;
            this.role = role;
            this.name = name;
        }

        public override string Name
        {
            get { return name; }
            set { name = value; }
        }

        public override Rectangle Bounds
        {
            get
            {
                Control control = element != null ? element.Control : null;
                if (control == null || !control.IsHandleCreated)
                    return Rectangle.Empty;
                return control.RectangleToScreen(element.ClipRect);
            }
        }

        public override AccessibleObject Parent
        {
            get { return element != null && element.Parent != null ? element.Parent.AccessibilityInstance : null; }
        }

        public override AccessibleRole Role
        {
            get { return role; }
        }

        public override AccessibleStates State
        {
            get
            {
                AccessibleStates states = AccessibleStates.None;
                if (element != null && !element.Enabled)
                    states |= AccessibleStates.Unavailable;
                if (Bounds.IsEmpty)
                    states |= AccessibleStates.Offscreen;
                return states;
            }
        }

        protected override Control GetMarshallingControl()
        {
            return element != null ? element.Control : null;
        }
    }
}
