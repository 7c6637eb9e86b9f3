// Plain stand-in for part of the Infragistics.Win library, which can't be had: what the context menu
// piece needs around it: the menu styles, its menu item (drawn plainly when the menu owner-draws it),
// the colour tables of the styles that draw
// their own colours, and the native pop-up menu window (never made here, as no hook is installed).
// Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.IGControls
{
    public enum MenuStyle
    {
        System,
        Standard,
        Office2000,
        OfficeXP,
        Office2003,
        VisualStudio2005
    }

    // A menu item of an IGContextMenu, owner-drawn in the menu's style.
    public class IGMenuItem : MenuItem
    {
        public IGMenuItem()
        {
        }

        // Owner-drawn items (as the menu makes them) measure and draw their text, or a separator line for "-".
        protected override void OnMeasureItem(MeasureItemEventArgs e)
        {
            base.OnMeasureItem(e);
            if (Text == "-")
            {
                e.ItemHeight = 5;
                return;
            }
            Size size = TextRenderer.MeasureText(e.Graphics, Text, SystemInformation.MenuFont);
            e.ItemWidth = size.Width + 28;
            e.ItemHeight = Math.Max(size.Height + 4, 18);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            base.OnDrawItem(e);
            bool selected = (e.State & DrawItemState.Selected) != 0 && Enabled;
            e.Graphics.FillRectangle(selected ? SystemBrushes.Highlight : SystemBrushes.Menu, e.Bounds);
            if (Text == "-")
            {
                int y = e.Bounds.Y + e.Bounds.Height / 2;
                e.Graphics.DrawLine(SystemPens.ControlDark, e.Bounds.X + 2, y, e.Bounds.Right - 2, y);
                return;
            }
            Color color = !Enabled ? SystemColors.GrayText : selected ? SystemColors.HighlightText : SystemColors.MenuText;
            if (Checked)
                TextRenderer.DrawText(e.Graphics, "\u2713", SystemInformation.MenuFont, new Rectangle(e.Bounds.X, e.Bounds.Y, 20, e.Bounds.Height), color,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            TextRenderer.DrawText(e.Graphics, Text, SystemInformation.MenuFont, new Rectangle(e.Bounds.X + 22, e.Bounds.Y, e.Bounds.Width - 22, e.Bounds.Height),
                color, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
        }
    }

    public class MicrosoftColorTable
    {
        public MicrosoftColorTable(Color menuDroppedBackColor, Color popupMenuBorder)
        {
            MenuDroppedBackColor = menuDroppedBackColor;
            PopupMenuBorder = popupMenuBorder;
        }

        public Color MenuDroppedBackColor { get; private set; }
        public Color PopupMenuBorder { get; private set; }
    }

    public static class Office2003ColorTable
    {
        public static readonly MicrosoftColorTable Colors = new MicrosoftColorTable(Color.FromArgb(246, 246, 246), Color.FromArgb(0, 45, 150));
    }

    public static class VisualStudio2005ColorTable
    {
        public static readonly MicrosoftColorTable Colors = new MicrosoftColorTable(Color.FromArgb(252, 252, 249), Color.FromArgb(138, 134, 122));
    }

    // The native window of a dropped-down context menu.
    internal class NativeContextMenu
    {
        private readonly IntPtr handle;

        public event EventHandler DestroyWindow;

        internal NativeContextMenu(IGContextMenu contextMenu, IntPtr handle)
        {
            this.handle = handle;
        }

        internal IntPtr Handle
        {
            get { return handle; }
        }

        // Raised when the menu window goes away.
        internal void OnDestroyWindow()
        {
            EventHandler handler = DestroyWindow;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
