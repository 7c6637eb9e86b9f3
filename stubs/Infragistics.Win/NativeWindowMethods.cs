// Plain stand-in for part of the Infragistics.Win library, which can't be had: its Windows API calls
// and helpers. There is no Windows here: no window hook is installed (SetWindowsHookEx gives no
// handle, so callers go on without one), window-class queries find nothing, and the text metrics come
// from the font's own GDI+ metrics. Written from the callers' use.

using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public static partial class NativeWindowMethods
    {
        public const int WM_ENTERMENULOOP = 0x0211;
        public const int WM_EXITMENULOOP = 0x0212;

        public delegate int HookProc(int nCode, IntPtr wParam, IntPtr lParam);

        public enum HookType
        {
            WH_CALLWNDPROC = 4,
            WH_MOUSE = 7
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct CWPSTRUCT
        {
            public IntPtr lParam;
            public IntPtr wParam;
            public int message;
            public IntPtr hwnd;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct TextMetric
        {
            public int tmHeight;
            public int tmAscent;
            public int tmDescent;
            public int tmInternalLeading;
            public int tmExternalLeading;
            public int tmAveCharWidth;
            public int tmMaxCharWidth;
        }

        // No hook can be installed here; IntPtr.Zero says so.
        public static IntPtr SetWindowsHookEx(int hookType, HookProc callback, int module, int threadId)
        {
            return IntPtr.Zero;
        }

        public static bool UnhookWindowsHookEx(IntPtr hook)
        {
            return hook == IntPtr.Zero;
        }

        public static int CallNextHookEx(IntPtr hook, int nCode, IntPtr wParam, IntPtr lParam)
        {
            return 0;
        }

        public static int GetCurrentThreadIdApi()
        {
            return Thread.CurrentThread.ManagedThreadId;
        }

        // No window class is known here; the buffer is left empty.
        public static int GetClassName(IntPtr hwnd, StringBuilder className, int maxCount)
        {
            className.Length = 0;
            return 0;
        }

        // True for the handle of a control of this program.
        public static bool IsWindow(IntPtr hwnd)
        {
            return hwnd != IntPtr.Zero && Control.FromHandle(hwnd) != null;
        }
    }

    public static partial class Utilities
    {
        public static void AddPreFilterMessageFilter(IMessageFilter filter)
        {
            Application.AddMessageFilter(filter);
        }

        public static void RemovePreFilterMessageFilter(IMessageFilter filter)
        {
            Application.RemoveMessageFilter(filter);
        }

        public static System.Windows.Forms.Timer CreateTimer()
        {
            return new System.Windows.Forms.Timer();
        }

        // The font's metrics in pixels for the graphics, from its family's design metrics.
        public static NativeWindowMethods.TextMetric GetGDITextMetrics(Graphics graphics, Font font)
        {
            FontFamily family = font.FontFamily;
            float height = font.GetHeight(graphics);
            int em = family.GetEmHeight(font.Style);
            NativeWindowMethods.TextMetric tm = new NativeWindowMethods.TextMetric();
            tm.tmHeight = (int)Math.Ceiling(height);
            tm.tmAscent = (int)Math.Ceiling(height * family.GetCellAscent(font.Style) / em);
            tm.tmDescent = (int)Math.Ceiling(height * family.GetCellDescent(font.Style) / em);
            return tm;
        }
    }
}

namespace Infragistics.Win.Serialization
{
    // Finds the serialized types among the loaded assemblies, whatever version wrote them.
    public class Binder : System.Runtime.Serialization.SerializationBinder
    {
        public override Type BindToType(string assemblyName, string typeName)
        {
            string simpleName = new System.Reflection.AssemblyName(assemblyName).Name;
            foreach (System.Reflection.Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                if (assembly.GetName().Name == simpleName)
                {
                    Type type = assembly.GetType(typeName, false);
                    if (type != null)
                        return type;
                }
            }
            return Type.GetType(typeName + ", " + assemblyName, false);
        }
    }
}
