// Plain stand-in for part of the Infragistics.Win library, which can't be had:
// UltraButton, a push button built on the Windows Forms Button that also paints its Appearance
// (colours and a background image, stretched or aligned). Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public class UltraButton : Button
    {
        private Appearance appearance;
        private bool acceptsFocus = true;

        public UltraButton()
        {
            Appearance = new Appearance();
        }

        // Changing the appearance, or a property of it, repaints the button.
        public Appearance Appearance
        {
            get { return appearance; }
            set
            {
                if (appearance != null)
                    appearance.Changed -= OnAppearanceChanged;
                appearance = value ?? new Appearance();
                appearance.Changed += OnAppearanceChanged;
                OnAppearanceChanged(appearance, EventArgs.Empty);
            }
        }

        // False keeps the focus where it is when the button is clicked.
        public bool AcceptsFocus
        {
            get { return acceptsFocus; }
            set
            {
                acceptsFocus = value;
                SetStyle(ControlStyles.Selectable, value);
            }
        }

        public string StyleSetName { get; set; }

        public DefaultableBoolean UseOsThemes { get; set; }

        private void OnAppearanceChanged(object sender, EventArgs e)
        {
            if (!appearance.BackColor.IsEmpty)
                BackColor = appearance.BackColor;
            if (!appearance.ForeColor.IsEmpty)
                ForeColor = appearance.ForeColor;
            Invalidate();
        }

        // A button with a background image is drawn as that image with the text over it; others as usual.
        protected override void OnPaint(PaintEventArgs pevent)
        {
            if (appearance.ImageBackground == null)
            {
                base.OnPaint(pevent);
                return;
            }
            Rectangle bounds = ClientRectangle;
            pevent.Graphics.Clear(Parent != null ? Parent.BackColor : SystemColors.Control);
            appearance.DrawBackground(pevent.Graphics, bounds, Color.Empty);
            appearance.DrawText(pevent.Graphics, Text, Font, Enabled ? ForeColor : SystemColors.GrayText, bounds,
                HAlign.Center, VAlign.Middle, true);
        }
    }
}
