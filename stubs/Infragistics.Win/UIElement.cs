// Plain stand-in for part of the Infragistics.Win library, which can't be had: the UI element framework
// the control pieces draw and lay out through. An element has a rectangle, a parent and child elements
// that it positions when they are dirty; it resolves its appearance (by default from its parent),
// draws background, borders, foreground and children, and is found under the mouse. Written from the
// callers' use.

using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win
{
    public partial class UIElement : IDisposable
    {
        protected UIElement parentElement;
        protected UIElementsCollection childElementsCollection;
        protected bool childElementsCollectionDirty = true;
        private Rectangle rect;
        private object primaryContext;
        private IToolTipItem toolTipItem;
        private bool positioning;
        private bool disposed;
        private bool disabled;

        public UIElement(UIElement parent)
        {
            this.parentElement = parent;
        }

        public UIElement Parent
        {
            get { return parentElement; }
        }

        // Setting a different rectangle makes the children be positioned again.
        public Rectangle Rect
        {
            get { return rect; }
            set
            {
                if (rect == value)
                    return;
                rect = value;
                childElementsCollectionDirty = true;
            }
        }

        public virtual Rectangle RectInsideBorders
        {
            get
            {
                UIElementBorderWidths widths = DrawUtility.CalculateBorderWidths(BorderStyle, BorderSides);
                return new Rectangle(rect.X + widths.Left, rect.Y + widths.Top,
                    Math.Max(0, rect.Width - widths.Left - widths.Right), Math.Max(0, rect.Height - widths.Top - widths.Bottom));
            }
        }

        // The part of the element that can be seen: its rectangle cut by every ancestor that clips its children.
        public Rectangle ClipRect
        {
            get
            {
                Rectangle clip = rect;
                for (UIElement p = parentElement; p != null; p = p.parentElement)
                {
                    if (p.ClipChildren)
                        clip.Intersect(p.rect);
                }
                return clip;
            }
        }

        public virtual Control Control
        {
            get { return parentElement != null ? parentElement.Control : null; }
        }

        public ControlUIElementBase ControlElement
        {
            get
            {
                UIElement e = this;
                while (e != null && !(e is ControlUIElementBase))
                    e = e.parentElement;
                return (ControlUIElementBase)e;
            }
        }

        // False once set to false; otherwise the parent's (or the control's) state.
        public virtual bool Enabled
        {
            get
            {
                if (disabled)
                    return false;
                if (parentElement != null)
                    return parentElement.Enabled;
                Control control = Control;
                return control == null || control.Enabled;
            }
            set { disabled = !value; }
        }

        public object PrimaryContext
        {
            get { return primaryContext; }
            set { primaryContext = value; }
        }

        public IToolTipItem ToolTipItem
        {
            get { return toolTipItem; }
            set { toolTipItem = value; }
        }

        public bool Disposed
        {
            get { return disposed; }
        }

        // The child elements; positioned first when they are dirty.
        public UIElementsCollection ChildElements
        {
            get
            {
                if (childElementsCollectionDirty && !positioning)
                    VerifyChildElements(ControlElement, false);
                if (childElementsCollection == null)
                    childElementsCollection = new UIElementsCollection(4);
                return childElementsCollection;
            }
        }

        public bool ChildElementsDirty
        {
            get { return childElementsCollectionDirty; }
        }

        public bool HasChildElements
        {
            get { return childElementsCollection != null && childElementsCollection.Count > 0; }
        }

        protected virtual bool ClipChildren
        {
            get { return false; }
        }

        public virtual UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        public virtual Border3DSide BorderSides
        {
            get { return Border3DSide.All; }
        }

        public virtual UIRole UIRole
        {
            get { return null; }
        }

        // The role of the given name in the style set that applies to this element's control.
        protected UIRole GetUIRole(string roleName)
        {
            ControlUIElementBase controlElement = ControlElement;
            ComponentRole componentRole = controlElement != null ? controlElement.ComponentRole : null;
            if (componentRole == null)
                return null;
            return StyleManager.FromComponentRole(componentRole).GetRole(componentRole, roleName);
        }

        protected virtual bool DrawsFocusRect
        {
            get { return false; }
        }

        protected virtual bool SupportsVerticalMousePanning
        {
            get { return false; }
        }

        #region Context and tree

        public static bool IsContextOfType(object context, Type type)
        {
            return context != null && type != null && type.IsInstanceOfType(context);
        }

        public object GetContext(Type type)
        {
            return GetContext(type, false);
        }

        // The primary context when it is of the type; otherwise, with checkParentElementContexts, the parent's.
        public virtual object GetContext(Type type, bool checkParentElementContexts)
        {
            if (type == null ? primaryContext != null : IsContextOfType(primaryContext, type))
                return primaryContext;
            if (checkParentElementContexts && parentElement != null)
                return parentElement.GetContext(type, true);
            return null;
        }

        // This element or the nearest ancestor of the given type.
        public UIElement GetAncestor(Type type)
        {
            for (UIElement e = this; e != null; e = e.parentElement)
            {
                if (type.IsInstanceOfType(e))
                    return e;
            }
            return null;
        }

        // The first descendant of the given type, depth first.
        public UIElement GetDescendant(Type type)
        {
            VerifyChildElements(ControlElement, false);
            if (childElementsCollection == null)
                return null;
            foreach (UIElement child in childElementsCollection.ToArray())
            {
                if (type.IsInstanceOfType(child))
                    return child;
                UIElement found = child.GetDescendant(type);
                if (found != null)
                    return found;
            }
            return null;
        }

        // Finds an element of the type in elements, taking it out of the collection when remove is set.
        public static UIElement ExtractExistingElement(UIElementsCollection elements, Type type, bool remove)
        {
            if (elements == null)
                return null;
            for (int i = 0; i < elements.Count; i++)
            {
                UIElement e = elements[i];
                if (e != null && e.GetType() == type)
                {
                    if (remove)
                        elements.RemoveAt(i);
                    return e;
                }
            }
            return null;
        }

        #endregion

        #region Positioning

        public void DirtyChildElements()
        {
            DirtyChildElements(true);
        }

        // Marks the children, and theirs, to be positioned again.
        public void DirtyChildElements(bool invalidate)
        {
            MarkDirty();
            if (invalidate)
                Invalidate();
        }

        private void MarkDirty()
        {
            childElementsCollectionDirty = true;
            if (childElementsCollection != null)
            {
                foreach (UIElement child in childElementsCollection)
                {
                    if (child != null && child != this)
                        child.MarkDirty();
                }
            }
        }

        public void VerifyChildElements()
        {
            VerifyChildElements(ControlElement, false);
        }

        // Positions the children when they are dirty; with recursive, the children's children too.
        protected virtual void VerifyChildElements(ControlUIElementBase controlElement, bool recursive)
        {
            if (childElementsCollectionDirty && !positioning)
            {
                childElementsCollectionDirty = false;
                positioning = true;
                try
                {
                    PositionChildElements();
                }
                finally
                {
                    positioning = false;
                }
            }
            if (recursive && childElementsCollection != null)
            {
                foreach (UIElement child in childElementsCollection.ToArray())
                {
                    if (child != null)
                        child.VerifyChildElements(controlElement, true);
                }
            }
        }

        protected virtual void PositionChildElements()
        {
        }

        public void Offset(int deltaX, int deltaY)
        {
            Offset(deltaX, deltaY, true);
        }

        // Moves the element, and with recursive its children, without positioning them again.
        public void Offset(int deltaX, int deltaY, bool recursive)
        {
            rect.Offset(deltaX, deltaY);
            if (recursive && childElementsCollection != null)
            {
                foreach (UIElement child in childElementsCollection)
                {
                    if (child != null)
                        child.Offset(deltaX, deltaY, true);
                }
            }
        }

        public void Invalidate()
        {
            Control control = Control;
            if (control != null && !control.IsDisposed)
                control.Invalidate(rect);
        }

        #endregion

        #region Hit testing

        public bool PointInElement(Point point, bool ignoreDisabled, bool ignoreClipping)
        {
            if (ignoreDisabled && !Enabled)
                return false;
            return (ignoreClipping ? rect : ClipRect).Contains(point);
        }

        protected virtual bool WantsInputNotification(UIElementInputType inputType, Point point)
        {
            return true;
        }

        public UIElement ElementFromPoint(Point point)
        {
            return ElementFromPoint(point, null);
        }

        public UIElement ElementFromPoint(Point point, UIElementInputType inputType)
        {
            return ElementFromPoint(point, (UIElementInputType?)inputType);
        }

        // The deepest element at the point (that wants the input, when a type is given), this one included.
        private UIElement ElementFromPoint(Point point, UIElementInputType? inputType)
        {
            if (!rect.Contains(point))
                return null;
            VerifyChildElements(ControlElement, false);
            if (childElementsCollection != null)
            {
                for (int i = childElementsCollection.Count - 1; i >= 0; i--)
                {
                    UIElement child = childElementsCollection[i];
                    UIElement found = child != null ? child.ElementFromPoint(point, inputType) : null;
                    if (found != null)
                        return found;
                }
            }
            if (inputType.HasValue && !WantsInputNotification(inputType.Value, point))
                return null;
            return this;
        }

        #endregion

        #region Mouse notifications (called by the control element)

        protected internal virtual void OnMouseEnter()
        {
        }

        protected internal virtual void OnMouseLeave()
        {
        }

        protected internal virtual void OnMouseMove(MouseEventArgs e)
        {
        }

        // True when the element has handled the press; captureMouseForElement receives the element that takes the mouse.
        protected internal virtual bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            return false;
        }

        protected internal virtual bool OnMouseUp(MouseEventArgs e)
        {
            return false;
        }

        protected internal virtual void OnClick()
        {
        }

        protected internal virtual void OnDoubleClick(bool adjustableArea)
        {
        }

        protected internal virtual void OnCaptureAborted()
        {
        }

        protected virtual void OnMousePanVertical(int delta)
        {
        }

        protected void StopPanning()
        {
        }

        #endregion

        #region Appearance and drawing

        // Resolves the requested properties; by default the parent element resolves them.
        protected virtual void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (parentElement != null)
                parentElement.InitAppearance(ref appData, ref requestedProps);
        }

        public void ResolveAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            InitAppearance(ref appData, ref requestedProps);
        }

        protected virtual void OnBeforeDraw()
        {
        }

        protected virtual void OnAfterDraw(ref UIElementDrawParams drawParams)
        {
        }

        protected virtual bool DrawTheme(ref UIElementDrawParams drawParams)
        {
            return false;
        }

        protected virtual void DrawBackColor(ref UIElementDrawParams drawParams)
        {
            drawParams.DrawBackColor(rect);
        }

        protected virtual void DrawImageBackground(ref UIElementDrawParams drawParams)
        {
        }

        protected virtual void DrawBorders(ref UIElementDrawParams drawParams)
        {
            drawParams.DrawBorders(BorderStyle, BorderSides, rect);
        }

        protected virtual void DrawForeground(ref UIElementDrawParams drawParams)
        {
        }

        protected virtual void DrawChildElements(ref UIElementDrawParams drawParams)
        {
            if (childElementsCollection == null)
                return;
            Graphics g = drawParams.Graphics;
            foreach (UIElement child in childElementsCollection.ToArray())
            {
                if (child == null || !child.rect.IntersectsWith(drawParams.InvalidRect))
                    continue;
                GraphicsState state = g.Save();
                try
                {
                    if (ClipChildren)
                        g.IntersectClip(rect);
                    child.DrawElement(g, drawParams.InvalidRect);
                }
                finally
                {
                    g.Restore(state);
                }
            }
        }

        // Positions, resolves the appearance and draws this element and its children.
        internal void DrawElement(Graphics graphics, Rectangle invalidRect)
        {
            OnBeforeDraw();
            VerifyChildElements(ControlElement, false);
            AppearanceData appData = new AppearanceData();
            AppearancePropFlags flags = AppearancePropFlags.AllRender;
            InitAppearance(ref appData, ref flags);
            UIElementDrawParams drawParams = new UIElementDrawParams(this, graphics, appData, invalidRect);
            try
            {
                if (!DrawTheme(ref drawParams))
                {
                    DrawBackColor(ref drawParams);
                    DrawImageBackground(ref drawParams);
                    DrawBorders(ref drawParams);
                }
                DrawForeground(ref drawParams);
                DrawChildElements(ref drawParams);
                OnAfterDraw(ref drawParams);
            }
            finally
            {
                drawParams.ReleaseResources();
            }
        }

        #endregion

        public void Dispose()
        {
            if (disposed)
                return;
            disposed = true;
            OnDispose();
        }

        protected virtual void OnDispose()
        {
            if (childElementsCollection != null)
                childElementsCollection.DisposeElements();
        }
    }

    public class UIElementsCollection : ArrayList
    {
        public UIElementsCollection()
        {
        }

        public UIElementsCollection(int capacity) : base(capacity)
        {
        }

        public new UIElement this[int index]
        {
            get { return (UIElement)base[index]; }
            set { base[index] = value; }
        }

        public new UIElement[] ToArray()
        {
            return (UIElement[])base.ToArray(typeof(UIElement));
        }

        // Disposes every element and empties the collection.
        public void DisposeElements()
        {
            foreach (object o in base.ToArray())
            {
                UIElement e = o as UIElement;
                if (e != null)
                    e.Dispose();
            }
            Clear();
        }
    }

    public struct UIElementBorderWidths
    {
        public int Left;
        public int Top;
        public int Right;
        public int Bottom;
    }

    public class UIElementEventArgs : EventArgs
    {
        private readonly UIElement element;

        public UIElementEventArgs(UIElement element)
        {
            this.element = element;
        }

        public UIElement Element
        {
            get { return element; }
        }
    }

    // What an element draws with: the graphics, its resolved appearance and the region to paint.
    public partial struct UIElementDrawParams
    {
        private readonly UIElement element;
        private readonly Graphics graphics;
        private readonly Rectangle invalidRect;
        private readonly ArrayList resources;
        public AppearanceData AppearanceData;

        public UIElementDrawParams(UIElement element, Graphics graphics, AppearanceData appearanceData, Rectangle invalidRect)
        {
            this.element = element;
            this.graphics = graphics;
            this.invalidRect = invalidRect;
            this.AppearanceData = appearanceData;
            this.resources = new ArrayList();
        }

        public Graphics Graphics
        {
            get { return graphics; }
        }

        public Rectangle InvalidRect
        {
            get { return invalidRect; }
        }

        // The control's font with the appearance's font settings applied.
        public Font Font
        {
            get
            {
                Control control = element != null ? element.Control : null;
                Font baseFont = control != null ? control.Font : Control.DefaultFont;
                Font font = AppearanceData.CreateFont(baseFont);
                if (font == null)
                    return baseFont;
                resources.Add(font);
                return font;
            }
        }

        public Brush TextBrush
        {
            get
            {
                Brush brush = new SolidBrush(GetAlphaBlendColor(AppearanceData.GetForeColor(element == null || element.Enabled)));
                resources.Add(brush);
                return brush;
            }
        }

        /// <summary>
        /// In this stub the colour comes back unchanged. Infragistics instead applies the
        /// appearance's alpha level to it, so any text or fill colour drawn through here stays
        /// fully opaque.
        /// </summary>
        public Color GetAlphaBlendColor(Color color)
        {
            return color;
        }

        // Fills the rectangle with the back colour, or the gradient to BackColor2.
        public void DrawBackColor(Rectangle rect)
        {
            Color color = AppearanceData.BackColor;
            if (color.IsEmpty || color.A == 0 || rect.Width <= 0 || rect.Height <= 0)
                return;
            Color color2 = AppearanceData.BackColor2;
            GradientStyle style = AppearanceData.BackGradientStyle;
            if (!color2.IsEmpty && style != GradientStyle.Default && style != GradientStyle.None)
            {
                // Every gradient style other than Horizontal and Vertical becomes a plain
                // 45-degree linear gradient in this stub. Infragistics draws each style as it is
                // named, such as its circular and elliptical gradients.
                float angle = style == GradientStyle.Horizontal ? 0f : style == GradientStyle.Vertical ? 90f : 45f;
                using (LinearGradientBrush brush = new LinearGradientBrush(rect, color, color2, angle))
                    graphics.FillRectangle(brush, rect);
                return;
            }
            using (SolidBrush brush = new SolidBrush(color))
                graphics.FillRectangle(brush, rect);
        }

        public void DrawBorders(UIElementBorderStyle borderStyle, Border3DSide sides, Rectangle rect)
        {
            if (rect.Width <= 0 || rect.Height <= 0)
                return;
            // Only Solid, Inset and Raised draw anything in this stub, and every other border
            // style leaves the rectangle without a border. Infragistics draws those other styles
            // too.
            switch (borderStyle)
            {
                case UIElementBorderStyle.Solid:
                    Color color = AppearanceData.BorderColor;
                    if (color.IsEmpty)
                        color = SystemColors.WindowFrame;
                    if (color.A == 0)
                        return;
                    using (Pen pen = new Pen(color))
                        graphics.DrawRectangle(pen, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
                    break;
                case UIElementBorderStyle.Inset:
                    ControlPaint.DrawBorder3D(graphics, rect, Border3DStyle.SunkenOuter, sides);
                    break;
                case UIElementBorderStyle.Raised:
                    ControlPaint.DrawBorder3D(graphics, rect, Border3DStyle.RaisedInner, sides);
                    break;
            }
        }

        public void DrawButtonBorders(UIElementButtonStyle buttonStyle, UIElementButtonState buttonState)
        {
            if (element == null)
                return;
            // The buttonStyle argument is ignored in this stub: the border is always a 3D edge,
            // sunken while pressed and raised otherwise. Infragistics draws the border to suit the
            // button style it is given.
            Border3DStyle style = buttonState == UIElementButtonState.MouseDownAndOver ? Border3DStyle.SunkenOuter : Border3DStyle.RaisedInner;
            ControlPaint.DrawBorder3D(graphics, element.Rect, style, element.BorderSides);
        }

        internal void ReleaseResources()
        {
            if (resources == null)
                return;
            foreach (IDisposable d in resources)
                d.Dispose();
            resources.Clear();
        }
    }
}
