// Plain stand-in for part of the Infragistics.Win library, which can't be had: the element at the top
// of a control's element tree, and the control base that paints through it and hands it the mouse
// (enter and leave of the elements under the mouse, press, release, click, capture). Written from the
// callers' use.

using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win
{
    public interface IUIElementDrawFilter
    {
    }

    public interface IUIElementCreationFilter
    {
    }

    public interface IUIElementCursorFilter
    {
    }

    public partial interface ISelectionManager
    {
    }

    // What an element tree asks of the control it belongs to.
    public interface IUltraControl
    {
        void FireMouseEnterElement(UIElementEventArgs e);
        void FireMouseLeaveElement(UIElementEventArgs e);
        bool IsFlatMode { get; }
        bool SupportThemes { get; }
        IUIElementDrawFilter DrawFilter { get; }
        IUIElementCreationFilter CreationFilter { get; }
        IUIElementCursorFilter CursorFilter { get; }
        ISelectionManager SelectionManager { get; }
        Cursor DefaultCursor { get; }
        ComponentRole ComponentRole { get; }
    }

    public interface IUltraControlElement
    {
        ControlUIElementBase MainUIElement { get; }
    }

    public class ControlUIElementBase : UIElement
    {
        private readonly Control control;
        private readonly IUltraControl ultraControl;
        private UIElement elementWithMouseCapture;
        private UIElement mouseDownElement;
        private readonly ArrayList elementsUnderMouse = new ArrayList();

        public ControlUIElementBase(Control control, IUltraControl ultraControl) : base(null)
        {
            this.control = control;
            this.ultraControl = ultraControl;
        }

        public override Control Control
        {
            get { return control; }
        }

        public IUltraControl UltraControl
        {
            get { return ultraControl; }
        }

        public ComponentRole ComponentRole
        {
            get { return ultraControl != null ? ultraControl.ComponentRole : null; }
        }

        public UIElement ElementWithMouseCapture
        {
            get { return elementWithMouseCapture; }
        }

        // The control's own colours and font stand behind whatever the elements do not resolve.
        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (control == null)
                return;
            if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appData.BackColor = control.BackColor;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appData.ForeColor = control.ForeColor;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
        }

        // Draws the element tree on graphics, clipped to invalidRect.
        public void Draw(Graphics graphics, Rectangle invalidRect)
        {
            DrawElement(graphics, invalidRect);
        }

        public void TerminateCapture()
        {
            UIElement captured = elementWithMouseCapture;
            elementWithMouseCapture = null;
            if (captured != null)
                captured.OnCaptureAborted();
        }

        // Raises leave for the elements no longer under the point and enter for the new ones, outermost first.
        internal void ProcessMouseMove(MouseEventArgs e)
        {
            if (elementWithMouseCapture != null)
            {
                elementWithMouseCapture.OnMouseMove(e);
                return;
            }
            ArrayList chain = new ArrayList();
            for (UIElement el = ElementFromPoint(new Point(e.X, e.Y)); el != null; el = el.Parent)
                chain.Insert(0, el);
            UpdateElementsUnderMouse(chain);
            for (int i = chain.Count - 1; i >= 0; i--)
                ((UIElement)chain[i]).OnMouseMove(e);
        }

        internal void ProcessMouseLeave()
        {
            if (elementWithMouseCapture == null)
                UpdateElementsUnderMouse(new ArrayList());
        }

        private void UpdateElementsUnderMouse(ArrayList chain)
        {
            for (int i = elementsUnderMouse.Count - 1; i >= 0; i--)
            {
                UIElement old = (UIElement)elementsUnderMouse[i];
                if (!chain.Contains(old))
                {
                    elementsUnderMouse.RemoveAt(i);
                    old.OnMouseLeave();
                    if (ultraControl != null)
                        ultraControl.FireMouseLeaveElement(new UIElementEventArgs(old));
                }
            }
            foreach (UIElement el in chain)
            {
                if (!elementsUnderMouse.Contains(el))
                {
                    elementsUnderMouse.Add(el);
                    el.OnMouseEnter();
                    if (ultraControl != null)
                        ultraControl.FireMouseEnterElement(new UIElementEventArgs(el));
                }
            }
        }

        // Offers the press to the element under the mouse, then to its ancestors, until one handles it.
        internal bool ProcessMouseDown(MouseEventArgs e)
        {
            mouseDownElement = null;
            for (UIElement el = ElementFromPoint(new Point(e.X, e.Y), UIElementInputType.MouseDownUp); el != null; el = el.Parent)
            {
                UIElement capture = null;
                if (el.OnMouseDown(e, false, ref capture))
                {
                    mouseDownElement = el;
                    elementWithMouseCapture = capture;
                    if (capture != null && control != null)
                        control.Capture = true;
                    return true;
                }
            }
            return false;
        }

        internal bool ProcessMouseUp(MouseEventArgs e)
        {
            UIElement captured = elementWithMouseCapture;
            elementWithMouseCapture = null;
            if (captured != null)
                return captured.OnMouseUp(e);
            for (UIElement el = ElementFromPoint(new Point(e.X, e.Y), UIElementInputType.MouseDownUp); el != null; el = el.Parent)
            {
                if (el.OnMouseUp(e))
                    return true;
            }
            return false;
        }

        // The click goes to the element that handled the press.
        internal void ProcessClick()
        {
            UIElement target = mouseDownElement;
            mouseDownElement = null;
            if (target != null && !target.Disposed)
                target.OnClick();
        }

        internal void ProcessDoubleClick(Point point)
        {
            UIElement el = ElementFromPoint(point, UIElementInputType.MouseDoubleClick);
            if (el != null)
                el.OnDoubleClick(false);
        }
    }

    // A control drawn by its element tree; mouse input goes to the elements.
    public abstract partial class UltraControlBase : Control, IUltraControl, IUltraControlElement
    {
        protected UltraControlBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
        }

        protected abstract ControlUIElementBase ControlUIElement { get; }

        public ControlUIElementBase MainUIElement
        {
            get { return ControlUIElement; }
        }

        public virtual ComponentRole ComponentRole
        {
            get { return null; }
        }

        protected virtual void OnMouseEnterElement(UIElementEventArgs e)
        {
        }

        protected virtual void OnMouseLeaveElement(UIElementEventArgs e)
        {
        }

        private void SyncElementRect()
        {
            ControlUIElementBase element = ControlUIElement;
            if (element != null)
                element.Rect = ClientRectangle;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            SyncElementRect();
            ControlUIElementBase element = ControlUIElement;
            if (element != null)
                element.Draw(e.Graphics, e.ClipRectangle);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            SyncElementRect();
            Invalidate();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            SyncElementRect();
            ControlUIElement.ProcessMouseMove(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            ControlUIElement.ProcessMouseLeave();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            SyncElementRect();
            ControlUIElement.ProcessMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            ControlUIElement.ProcessMouseUp(e);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            ControlUIElement.ProcessClick();
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            ControlUIElement.ProcessDoubleClick(PointToClient(MousePosition));
        }

        void IUltraControl.FireMouseEnterElement(UIElementEventArgs e)
        {
            OnMouseEnterElement(e);
        }

        void IUltraControl.FireMouseLeaveElement(UIElementEventArgs e)
        {
            OnMouseLeaveElement(e);
        }

        bool IUltraControl.IsFlatMode
        {
            get { return false; }
        }

        /// <summary>
        /// This stub always gives false, so the elements never draw with operating-system themes;
        /// in the library SupportThemes is a property set on the control, and it defaults to true.
        /// </summary>
        bool IUltraControl.SupportThemes
        {
            get { return false; }
        }

        /// <summary>
        /// This stub gives no draw filter, and no creation filter below, because none can be set on
        /// the control here; in the library both are properties of the control that can be assigned
        /// to change how its elements are drawn and built.
        /// </summary>
        IUIElementDrawFilter IUltraControl.DrawFilter
        {
            get { return null; }
        }

        IUIElementCreationFilter IUltraControl.CreationFilter
        {
            get { return null; }
        }

        IUIElementCursorFilter IUltraControl.CursorFilter
        {
            get { return null; }
        }

        ISelectionManager IUltraControl.SelectionManager
        {
            get { return null; }
        }

        Cursor IUltraControl.DefaultCursor
        {
            get { return DefaultCursor; }
        }
    }
}
