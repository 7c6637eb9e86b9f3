// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraLabel, a label built on the Windows Forms Label that paints its Appearance: back and fore colours,
// a solid border, and text aligned by TextHAlign and TextVAlign. Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public class UltraLabel : Label
    {
        private Appearance appearance;
        private UIElementBorderStyle borderStyleOuter = UIElementBorderStyle.Default;
        private bool wrapText = true;

        public UltraLabel()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Appearance = new Appearance();
        }

        // Changing the appearance, or a property of it, repaints the label.
        public Appearance Appearance
        {
            get { return appearance; }
            set
            {
                if (appearance != null)
                    appearance.Changed -= OnAppearanceChanged;
                appearance = value ?? new Appearance();
                appearance.Changed += OnAppearanceChanged;
                Invalidate();
            }
        }

        public UIElementBorderStyle BorderStyleOuter
        {
            get { return borderStyleOuter; }
            set { borderStyleOuter = value; Invalidate(); }
        }

        // False breaks lines only where the text holds line breaks.
        public bool WrapText
        {
            get { return wrapText; }
            set { wrapText = value; Invalidate(); }
        }

        private void OnAppearanceChanged(object sender, EventArgs e)
        {
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle bounds = ClientRectangle;
            appearance.DrawBackground(e.Graphics, bounds, Color.Empty);
            if (borderStyleOuter == UIElementBorderStyle.Solid)
            {
                appearance.DrawBorder(e.Graphics, bounds, SystemColors.ControlDark);
                bounds.Inflate(-1, -1);
            }
            bounds.Inflate(-1, -1);
            appearance.DrawText(e.Graphics, Text, Font, Enabled ? ForeColor : SystemColors.GrayText, bounds,
                HAlign.Left, VAlign.Top, wrapText);
        }
    }
}
