// Plain stand-in for part of the Infragistics.Win library, which can't be had: the register of the
// controls that docking areas are placed in.

using System.Collections.Generic;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
    public static class DockingAreaManager
    {
        private static readonly List<Control> parents = new List<Control>();

        public static void RegisterDockingAreaParent(Control parent)
        {
            if (parent != null && !parents.Contains(parent))
            {
                parents.Add(parent);
                parent.Disposed += delegate { parents.Remove(parent); };
            }
        }
    }
}
