// Plain stand-in for part of the Infragistics.Win library, which can't be had: more of the helpers
// (see NativeWindowMethods.cs), as the list view's item settings ask them. Written from the callers' use.

using System.Windows.Forms;

namespace Infragistics.Win
{
    public static partial class Utilities
    {
        // True when the control is on the application's active form, or on its active MDI child.
        public static bool IsControlOnActiveForm(Control control)
        {
            Form active = Form.ActiveForm;
            if (control == null || active == null)
                return false;
            Form form = control.FindForm();
            return form == active || form == active.ActiveMdiChild || control.TopLevelControl == active;
        }
    }
}
