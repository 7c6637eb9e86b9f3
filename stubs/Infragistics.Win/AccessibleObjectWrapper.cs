// Plain stand-in for part of the Infragistics.Win library, which can't be had: an accessible object of
// something that is no control, which answers through the control that hosts it.

using System.Windows.Forms;

namespace Infragistics.Win
{
    public abstract class AccessibleObjectWrapper : AccessibleObject
    {
        // The object itself, as accessibility clients are given it.
        public AccessibleObject AccessibleObject
        {
            get { return this; }
        }

        // The control whose thread the object is used on.
        protected virtual Control GetMarshallingControl()
        {
            return null;
        }
    }
}
