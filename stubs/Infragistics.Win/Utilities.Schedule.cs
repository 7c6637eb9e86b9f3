// Plain stand-in for part of the Infragistics.Win library, which can't be had: the height a line of
// text takes in a control's font.

using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public static partial class Utilities
    {
        public static int GetTextHeight(Control control, ContentAlignment alignment, Font font)
        {
            return TextRenderer.MeasureText("Wj", font ?? control.Font).Height;
        }
    }
}
