// Plain stand-in for part of the Infragistics.Win library, which can't be had: the character a virtual
// key gives, worked out here without a Windows call (letters, digits and the space; '\0' for others).

using System;

namespace Infragistics.Win
{
    public static partial class NativeWindowMethods
    {
        public static char VKeyToAscii(IntPtr virtualKey)
        {
            int key = virtualKey.ToInt32();
            if ((key >= 'A' && key <= 'Z') || (key >= '0' && key <= '9') || key == ' ')
                return char.ToLowerInvariant((char)key);
            return '\0';
        }
    }
}
