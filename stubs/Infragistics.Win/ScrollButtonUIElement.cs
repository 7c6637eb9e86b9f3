// Plain stand-in for part of the Infragistics.Win library, which can't be had: a button element with a
// scroll arrow. It is pressed while the left button is down over it; a click while pressed calls
// OnClick. It draws its arrow in the resolved fore colour. Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public class ScrollButtonUIElement : UIElement
    {
        private readonly ScrollButton scrollButtonType;
        private UIElementButtonState buttonState = UIElementButtonState.Normal;
        private bool mouseDown;

        // initialDelay and repeatInterval are the auto-repeat times in milliseconds; the button here does not repeat.
        public ScrollButtonUIElement(UIElement parent, ScrollButton scrollButtonType, int initialDelay, int repeatInterval) : base(parent)
        {
            this.scrollButtonType = scrollButtonType;
        }

        public ScrollButton ScrollButtonType
        {
            get { return scrollButtonType; }
        }

        public virtual UIElementButtonStyle ButtonStyle
        {
            get { return UIElementButtonStyle.Button; }
        }

        // True when the arrow takes the system's scroll arrow size rather than the element's.
        protected virtual bool BaseArrowSizeOnSystemSize
        {
            get { return true; }
        }

        public UIElementButtonState ButtonState
        {
            get { return buttonState; }
        }

        public bool CanClickButton
        {
            get { return Enabled; }
        }

        // Lets go of the press, as when the button becomes disabled.
        public void ResetCaptureFlags()
        {
            mouseDown = false;
            buttonState = UIElementButtonState.Normal;
        }

        protected internal override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            if (e.Button != MouseButtons.Left || !CanClickButton)
                return false;
            mouseDown = true;
            buttonState = UIElementButtonState.MouseDownAndOver;
            Invalidate();
            return true;
        }

        protected internal override bool OnMouseUp(MouseEventArgs e)
        {
            if (!mouseDown)
                return false;
            mouseDown = false;
            if (Rect.Contains(e.X, e.Y))
                OnClick();
            buttonState = UIElementButtonState.Normal;
            Invalidate();
            return true;
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            Rectangle rect = RectInsideBorders;
            if (rect.Width <= 2 || rect.Height <= 2)
                return;
            int size = Math.Min(rect.Width, rect.Height) / 3;
            Point center = new Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2);
            Point[] arrow;
            switch (scrollButtonType)
            {
                case ScrollButton.Left:
                    arrow = new Point[] { new Point(center.X - size / 2, center.Y), new Point(center.X + size / 2, center.Y - size), new Point(center.X + size / 2, center.Y + size) };
                    break;
                case ScrollButton.Right:
                    arrow = new Point[] { new Point(center.X + size / 2, center.Y), new Point(center.X - size / 2, center.Y - size), new Point(center.X - size / 2, center.Y + size) };
                    break;
                case ScrollButton.Up:
                    arrow = new Point[] { new Point(center.X, center.Y - size / 2), new Point(center.X - size, center.Y + size / 2), new Point(center.X + size, center.Y + size / 2) };
                    break;
                default:
                    arrow = new Point[] { new Point(center.X, center.Y + size / 2), new Point(center.X - size, center.Y - size / 2), new Point(center.X + size, center.Y - size / 2) };
                    break;
            }
            using (SolidBrush brush = new SolidBrush(drawParams.AppearanceData.GetForeColor(Enabled)))
                drawParams.Graphics.FillPolygon(brush, arrow);
        }
    }
}
