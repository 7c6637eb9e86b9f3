// Plain stand-in for part of the Infragistics.Win library, which can't be had: the text element's
// direction and hotkey prefix, as the toolbar tools set them.

namespace Infragistics.Win
{
    public partial class TextUIElement
    {
        // Whether the text runs top to bottom.
        public bool Vertical { get; set; }

        public System.Drawing.Text.HotkeyPrefix HotkeyPrefix { get; set; }
    }
}
