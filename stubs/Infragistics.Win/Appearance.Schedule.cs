// Plain stand-in for part of the Infragistics.Win library, which can't be had: the font an appearance's
// font settings make from a base font.

using System.Drawing;

namespace Infragistics.Win
{
    public partial class Appearance
    {
        // baseFont with the font settings applied; null when none differs (the caller disposes a new font).
        public Font CreateFont(Font baseFont)
        {
            return ToData().CreateFont(baseFont);
        }
    }
}
