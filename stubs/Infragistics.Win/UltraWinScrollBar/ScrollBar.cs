// Plain stand-in for part of the Infragistics.Win library, which can't be had: the scroll bar that
// elements embed. ScrollBarInfo holds the range and position and raises Scroll; ScrollBarUIElement draws
// the arrows, track and thumb and scrolls by a line (arrows), a page (track) or by dragging the thumb.
// Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinScrollBar
{
    // How a scroll bar looks; only the plain look is drawn here.
    public class ScrollBarLook
    {
    }

    public class ScrollBarInfo : IDisposable
    {
        private readonly Orientation orientation;
        private int minimum;
        private int maximum = 100;
        private int value;
        private int smallChange = 1;
        private int largeChange = 10;

        public event ScrollEventHandler Scroll;

        /// <summary>
        /// This stub drops the control and look arguments and keeps only the orientation.
        /// Infragistics uses them to tie the scroll bar to its owning control and to its
        /// appearance.
        /// </summary>
        public ScrollBarInfo(Control control, Orientation orientation, ScrollBarLook scrollBarLook)
        {
            this.orientation = orientation;
        }

        public Orientation Orientation { get { return orientation; } }
        public int Minimum { get { return minimum; } set { minimum = value; } }
        public int Maximum { get { return maximum; } set { maximum = value; } }
        public int SmallChange { get { return smallChange; } set { smallChange = Math.Max(0, value); } }
        public int LargeChange { get { return largeChange; } set { largeChange = Math.Max(0, value); } }

        public int Value
        {
            get { return value; }
            set { this.value = value; }
        }

        // The highest value the user can scroll to: a full page before Maximum (which is exclusive).
        public int MaximumUserValue
        {
            get { return Math.Max(minimum, maximum - Math.Max(1, largeChange) + 1); }
        }

        // Moves to newValue (kept within the user range) and raises Scroll.
        public void ScrollTo(int newValue, ScrollEventType type)
        {
            newValue = Math.Max(minimum, Math.Min(MaximumUserValue, newValue));
            int old = value;
            value = newValue;
            ScrollEventHandler handler = Scroll;
            if (handler != null)
                handler(this, new ScrollEventArgs(type, old, newValue,
                    orientation == Orientation.Vertical ? ScrollOrientation.VerticalScroll : ScrollOrientation.HorizontalScroll));
        }

        public void Dispose()
        {
            Scroll = null;
        }
    }

    public class ScrollBarUIElement : UIElement
    {
        private readonly ScrollBarInfo info;
        private int dragOffset = -1;

        public ScrollBarUIElement(UIElement parent, ScrollBarInfo info) : base(parent)
        {
            this.info = info;
            PrimaryContext = info;
        }

        private bool Vertical
        {
            get { return info.Orientation == Orientation.Vertical; }
        }

        private int ArrowSize
        {
            get { return Math.Min(Vertical ? Rect.Width : Rect.Height, (Vertical ? Rect.Height : Rect.Width) / 2); }
        }

        private Rectangle TrackRect
        {
            get
            {
                int a = ArrowSize;
                Rectangle r = Rect;
                return Vertical ? new Rectangle(r.X, r.Y + a, r.Width, Math.Max(0, r.Height - 2 * a))
                                : new Rectangle(r.X + a, r.Y, Math.Max(0, r.Width - 2 * a), r.Height);
            }
        }

        private Rectangle ThumbRect
        {
            get
            {
                Rectangle track = TrackRect;
                int length = Vertical ? track.Height : track.Width;
                int range = Math.Max(1, info.Maximum - info.Minimum + 1);
                int thumb = Math.Max(8, Math.Min(length, length * Math.Max(1, info.LargeChange) / range));
                int span = Math.Max(1, info.MaximumUserValue - info.Minimum);
                int pos = (length - thumb) * (info.Value - info.Minimum) / span;
                pos = Math.Max(0, Math.Min(length - thumb, pos));
                return Vertical ? new Rectangle(track.X, track.Y + pos, track.Width, thumb)
                                : new Rectangle(track.X + pos, track.Y, thumb, track.Height);
            }
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
            using (SolidBrush brush = new SolidBrush(SystemColors.ScrollBar))
                drawParams.Graphics.FillRectangle(brush, Rect);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            Graphics g = drawParams.Graphics;
            Rectangle r = Rect;
            int a = ArrowSize;
            if (a <= 0)
                return;
            if (Vertical)
            {
                // The arrows and thumb are always drawn in the normal state here. The Infragistics
                // scroll bar also draws pressed and hot states.
                ControlPaint.DrawScrollButton(g, new Rectangle(r.X, r.Y, r.Width, a), ScrollButton.Up, ButtonState.Normal);
                ControlPaint.DrawScrollButton(g, new Rectangle(r.X, r.Bottom - a, r.Width, a), ScrollButton.Down, ButtonState.Normal);
            }
            else
            {
                ControlPaint.DrawScrollButton(g, new Rectangle(r.X, r.Y, a, r.Height), ScrollButton.Left, ButtonState.Normal);
                ControlPaint.DrawScrollButton(g, new Rectangle(r.Right - a, r.Y, a, r.Height), ScrollButton.Right, ButtonState.Normal);
            }
            Rectangle thumb = ThumbRect;
            if (thumb.Width > 0 && thumb.Height > 0)
                ControlPaint.DrawButton(g, thumb, ButtonState.Normal);
        }

        protected internal override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            if (e.Button != MouseButtons.Left)
                return false;
            int at = Vertical ? e.Y : e.X;
            Rectangle track = TrackRect;
            Rectangle thumb = ThumbRect;
            int trackStart = Vertical ? track.Top : track.Left;
            int trackEnd = Vertical ? track.Bottom : track.Right;
            // A press on an arrow or on the track scrolls only once, and the arrows never capture
            // the mouse. A Windows or Infragistics scroll bar keeps scrolling while the button is
            // held down.
            if (at < trackStart)
                info.ScrollTo(info.Value - info.SmallChange, ScrollEventType.SmallDecrement);
            else if (at >= trackEnd)
                info.ScrollTo(info.Value + info.SmallChange, ScrollEventType.SmallIncrement);
            else if (thumb.Contains(e.X, e.Y))
            {
                dragOffset = at - (Vertical ? thumb.Top : thumb.Left);
                captureMouseForElement = this;
            }
            else if (at < (Vertical ? thumb.Top : thumb.Left))
                info.ScrollTo(info.Value - info.LargeChange, ScrollEventType.LargeDecrement);
            else
                info.ScrollTo(info.Value + info.LargeChange, ScrollEventType.LargeIncrement);
            Invalidate();
            return true;
        }

        protected internal override void OnMouseMove(MouseEventArgs e)
        {
            if (dragOffset < 0)
                return;
            Rectangle track = TrackRect;
            Rectangle thumb = ThumbRect;
            int length = (Vertical ? track.Height - thumb.Height : track.Width - thumb.Width);
            if (length <= 0)
                return;
            int pos = (Vertical ? e.Y - track.Top : e.X - track.Left) - dragOffset;
            int span = info.MaximumUserValue - info.Minimum;
            info.ScrollTo(info.Minimum + span * Math.Max(0, Math.Min(length, pos)) / length, ScrollEventType.ThumbTrack);
            Invalidate();
        }

        protected internal override bool OnMouseUp(MouseEventArgs e)
        {
            if (dragOffset < 0)
                return false;
            dragOffset = -1;
            info.ScrollTo(info.Value, ScrollEventType.EndScroll);
            return true;
        }

        protected internal override void OnCaptureAborted()
        {
            dragOffset = -1;
        }
    }
}
