// Plain stand-in for part of the Infragistics.Win library, which can't be had: the embeddable editor
// framework. An editor (EmbeddableEditorBase) shows a value inside some host element; the host's
// owner (EmbeddableEditorOwnerBase) tells it the value, appearance, control and settings for a given
// owner context; EmbeddableUIElementBase is the element the editor shows it in, and passes the mouse
// on to the editor's events. Written from the callers' use.

using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    // The host of an embeddable editor: answers for one owner context (a cell, a tool, ...).
    public abstract partial class EmbeddableEditorOwnerBase
    {
        public enum ActionableArea
        {
            Link
        }

        public abstract object GetValue(object ownerContext);

        public virtual bool DesignMode
        {
            get { return false; }
        }

        // Resolves the requested properties for the area; true when anything was resolved.
        public virtual bool ResolveAppearance(object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps,
            EmbeddableEditorArea area, bool hotTracking, string customArea)
        {
            return false;
        }

        public virtual Control GetControl(object ownerContext)
        {
            return null;
        }

        public virtual EmbeddableEditorBase GetEditor(object ownerContext)
        {
            return null;
        }

        public virtual EmbeddableUIElementBase GetEditorElement(object ownerContext)
        {
            return null;
        }

        // The component role whose style the editor's elements take: the control's, when it has one.
        public virtual AppStyling.ComponentRole GetComponentRole(object ownerContext)
        {
            AppStyling.ISupportAppStyling styled = GetControl(ownerContext) as AppStyling.ISupportAppStyling;
            return styled != null ? styled.ComponentRole : null;
        }

        public virtual object GetExternalContext(object ownerContext)
        {
            return ownerContext;
        }

        public virtual EmbeddableElementDisplayStyle GetDisplayStyle(object ownerContext)
        {
            return EmbeddableElementDisplayStyle.Standard;
        }

        public virtual DefaultableBoolean DrawAsActive(object ownerContext)
        {
            return DefaultableBoolean.Default;
        }

        public virtual bool IsHotTrackingEnabled(object ownerContext)
        {
            return false;
        }

        public virtual bool IsActionableAreaSupported(object ownerContext, ActionableArea area)
        {
            return true;
        }

        public virtual bool ShouldDrawFocus(object ownerContext)
        {
            return false;
        }

        // The border the owner wants; false when it has none to give.
        public virtual bool GetBorderStyle(object ownerContext, out UIElementBorderStyle borderStyle)
        {
            borderStyle = UIElementBorderStyle.Default;
            return false;
        }

        public virtual bool IsEnabled(object ownerContext)
        {
            Control control = GetControl(ownerContext);
            return control == null || control.Enabled;
        }

        public virtual bool IsReadOnly(object ownerContext)
        {
            return true;
        }

        public virtual bool WrapText(object ownerContext)
        {
            return true;
        }
    }

    public class EmbeddableClickEventArgs : EventArgs
    {
        public enum EmbeddableElementType
        {
            Text,
            Button,
            Link,
            GlyphArea,
            DropDownButton
        }

        private readonly EmbeddableElementType elementType;

        public EmbeddableClickEventArgs(EmbeddableUIElementBase element, EmbeddableElementType elementType)
        {
            this.elementType = elementType;
        }

        public EmbeddableElementType ElementType
        {
            get { return elementType; }
        }
    }

    // A press on an embedded element; the handler decides whether the element still takes it (EatMessage)
    // and whether the element's parent hears of it (NotifyParentElement).
    public class EmbeddableMouseDownEventArgs : EmbeddableClickEventArgs
    {
        private readonly MouseEventArgs mouseArgs;

        public EmbeddableMouseDownEventArgs(EmbeddableUIElementBase element, EmbeddableElementType elementType, MouseEventArgs mouseArgs)
            : base(element, elementType)
        {
            this.mouseArgs = mouseArgs;
            NotifyParentElement = true;
        }

        public MouseEventArgs MouseArgs
        {
            get { return mouseArgs; }
        }

        public bool EatMessage { get; set; }
        public bool NotifyParentElement { get; set; }
    }

    // An editor that shows values inside elements of other controls.
    public abstract partial class EmbeddableEditorBase : IDisposable
    {
        private bool disposed;

        public event EventHandler ValueChanged;

        // The type of the element the editor shows its value in.
        public abstract Type GetEmbeddableElementType();

        public virtual bool IsInEditMode
        {
            get { return false; }
        }

        // The element showing the owner's value in the context, under parent; previousElement is reused when it fits.
        public virtual EmbeddableUIElementBase GetEmbeddableElement(UIElement parent, EmbeddableEditorOwnerBase owner, object ownerContext, EmbeddableUIElementBase previousElement)
        {
            return null;
        }

        // The size the owner's value takes when shown, at most maxWidth wide (0: no limit).
        public virtual Size GetSize(EmbeddableEditorOwnerBase owner, object ownerContext, int maxWidth)
        {
            return Size.Empty;
        }

        public void Dispose()
        {
            if (disposed)
                return;
            disposed = true;
            OnDispose();
        }

        protected virtual void OnDispose()
        {
        }

        public void RaiseValueChangedEvent()
        {
            EventHandler handler = ValueChanged;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        // The tool tip look (info colours) for what the tool tip has not resolved yet.
        public static void ApplyToolTipAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps, UIElement element)
        {
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = SystemColors.Info;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.ForeColor) != 0)
            {
                appData.ForeColor = SystemColors.InfoText;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
        }

        // The display styles add nothing to the appearance here: they only decide the borders.
        public static void MergeDisplayStyleAppearance(EmbeddableElementDisplayStyle displayStyle, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
        }

        // No operating-system theme is used, so the edit area is the window colours.
        public static void MergeThemedEditAreaAppearance(UIElement element, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = SystemColors.Window;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.ForeColor) != 0)
            {
                appData.ForeColor = SystemColors.WindowText;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
        }
    }

    // The element an editor shows its value in, for one owner context.
    public abstract class EmbeddableUIElementBase : UIElement
    {
        private EmbeddableEditorOwnerBase owner;
        private EmbeddableEditorBase editor;
        private object ownerContext;
        private bool includeEditElements;
        private bool reserveSpaceForEditElements;
        private bool drawOuterBorders;
        private bool isToolTip;
        private bool isMouseOverElement;

        protected EmbeddableUIElementBase(UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext,
            bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip)
            : base(parentElement)
        {
            Initialize(owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
        }

        public virtual void Initialize(EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext,
            bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip)
        {
            this.owner = owner;
            this.editor = editor;
            this.ownerContext = ownerContext;
            this.includeEditElements = includeEditElements;
            this.reserveSpaceForEditElements = reserveSpaceForEditElements;
            this.drawOuterBorders = drawOuterBorders;
            this.isToolTip = isToolTip;
            DirtyChildElements(false);
        }

        public EmbeddableEditorOwnerBase Owner
        {
            get { return owner; }
        }

        public EmbeddableEditorBase Editor
        {
            get { return editor; }
        }

        public object OwnerContext
        {
            get { return ownerContext; }
        }

        public bool IncludeEditElements
        {
            get { return includeEditElements; }
        }

        public bool ReserveSpaceForEditElements
        {
            get { return reserveSpaceForEditElements; }
        }

        public bool DrawOuterBorders
        {
            get { return drawOuterBorders; }
        }

        public bool IsToolTip
        {
            get { return isToolTip; }
        }

        public bool IsInEditMode
        {
            get { return editor != null && editor.IsInEditMode; }
        }

        public bool IsMouseOverElement
        {
            get { return isMouseOverElement; }
        }

        // True when the whole value can be seen in the element.
        public virtual bool IsDataFullyVisible
        {
            get { return true; }
        }

        public override Control Control
        {
            get
            {
                Control control = owner != null ? owner.GetControl(ownerContext) : null;
                return control ?? base.Control;
            }
        }

        protected internal override void OnMouseEnter()
        {
            isMouseOverElement = true;
        }

        protected internal override void OnMouseLeave()
        {
            isMouseOverElement = false;
        }

        // True when the press is taken.
        public bool RaiseMouseDownEvent(EmbeddableMouseDownEventArgs e)
        {
            return e.EatMessage;
        }

        public bool RaiseMouseDownEvent(EmbeddableUIElementBase element, MouseEventArgs e, bool overButton)
        {
            EmbeddableMouseDownEventArgs args = new EmbeddableMouseDownEventArgs(element,
                overButton ? EmbeddableClickEventArgs.EmbeddableElementType.Button : EmbeddableClickEventArgs.EmbeddableElementType.Text, e);
            return RaiseMouseDownEvent(args);
        }

        public void RaiseDoubleClickEvent(EmbeddableUIElementBase element, bool overButton)
        {
        }
    }
}

namespace Infragistics.Win.UltraWinEditors
{
    // An embeddable element that can carry edit buttons; the editors here have none, so none are made.
    public abstract class EmbeddableEditorButtonUIElementBase : EmbeddableUIElementBase
    {
        protected EmbeddableEditorButtonUIElementBase(UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext,
            bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip)
            : base(parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip)
        {
        }

        // The button elements, placed at the edges of rect (which shrinks by their room); none here.
        protected ICollection CreateButtonElements(ref Rectangle rect, bool includeEditElements, EmbeddableElementDisplayStyle displayStyle,
            Rectangle rectNoOuterBorders, UIElementsCollection oldElements)
        {
            return new UIElement[0];
        }
    }
}
