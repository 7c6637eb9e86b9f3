// Plain stand-in for part of the Infragistics.Win library, which can't be had: the accessible object
// of a control drawn by its element tree. Written from the callers' use.

using System.Windows.Forms;

namespace Infragistics.Win
{
    public abstract partial class UltraControlBase
    {
        public class UltraControlAccessibleObject : Control.ControlAccessibleObject
        {
            private readonly UltraControlBase control;

            public UltraControlAccessibleObject(UltraControlBase control) : base(control)
            {
                this.control = control;
            }

            // The accessible object of the child control that has the focus; null when none has.
            protected AccessibleObject GetFocusedChildControl()
            {
                foreach (Control child in control.Controls)
                {
                    if (child.ContainsFocus)
                        return child.AccessibilityObject;
                }
                return null;
            }

            // The accessible object of the child control at the screen point; null when none is there.
            protected AccessibleObject GetChildControlAccessibleObject(int x, int y)
            {
                foreach (Control child in control.Controls)
                {
                    if (child.Visible && child.RectangleToScreen(child.ClientRectangle).Contains(x, y))
                        return child.AccessibilityObject;
                }
                return null;
            }
        }
    }
}
