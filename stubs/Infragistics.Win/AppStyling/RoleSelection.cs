// Plain stand-in for part of the Infragistics.Win library, which can't be had: what the role selection
// piece needs around it: its event arguments, and the balloon tool tip it shows formatted text in (a
// small pop-up window below the pointed element that shows the text through the given editor).
// Written from the callers' use.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.AppStyling.Runtime
{
    public class RoleSelectedEventArgs : EventArgs
    {
        public RoleSelectedEventArgs(string roleName, string componentRoleName, ComponentRole componentRole, RoleSelectionAction action)
        {
            RoleName = roleName;
            ComponentRoleName = componentRoleName;
            ComponentRole = componentRole;
            Action = action;
        }

        public string RoleName { get; private set; }
        public string ComponentRoleName { get; private set; }
        public ComponentRole ComponentRole { get; private set; }
        public RoleSelectionAction Action { get; private set; }
    }

    public delegate void RoleSelectedEventHandler(object sender, RoleSelectedEventArgs e);

    // Asks which component role a control that exposes none has; a handler sets ComponentRole.
    public class QueryComponentRoleEventArgs : EventArgs
    {
        public QueryComponentRoleEventArgs(Control control)
        {
            Control = control;
        }

        public Control Control { get; private set; }
        public ComponentRole ComponentRole { get; set; }
    }

    public delegate void QueryComponentRoleEventHandler(object sender, QueryComponentRoleEventArgs e);

    // Asks whether the selection UI may show for a control and role, and how the component stands to the current style set.
    public class QueryDisplayRoleUIEventArgs : EventArgs
    {
        public QueryDisplayRoleUIEventArgs(Control control, ComponentRole componentRole)
        {
            Control = control;
            ComponentRole = componentRole;
            CanDisplaySelectionUI = true;
        }

        public Control Control { get; private set; }
        public ComponentRole ComponentRole { get; private set; }
        public bool CanDisplaySelectionUI { get; set; }
        public ComponentRoleFilterState FilterState { get; set; }
    }

    public delegate void QueryDisplayRoleUIEventHandler(object sender, QueryDisplayRoleUIEventArgs e);

    internal delegate void ResolveToolTipAppearanceCallback(ref AppearanceData appearanceData, ref AppearancePropFlags requestedProperties, Control control);

    // A tool tip that shows a value through an embeddable editor in a pop-up window.
    internal class ToolTip : IDisposable
    {
        private readonly Control owningControl;
        private Form popup;
        private HostControl host;

        internal ToolTip(Control owningControl)
        {
            this.owningControl = owningControl;
            StringFormat = new StringFormat();
        }

        /// <summary>
        /// The stub stores the style but never reads it, so the tip is always the same plain
        /// bordered pop-up window; the library's tool tip draws itself by this style, a balloon
        /// among them.
        /// </summary>
        internal ToolTipDisplayStyle DisplayStyle { get; set; }
        /// <summary>
        /// The stub stores this delay but starts no timer, so the pop-up stays up until Hide or
        /// Dispose; the library's tool tip hides itself once this delay has run out.
        /// </summary>
        internal int AutoPopDelay { get; set; }
        internal int BottomMargin { get; set; }
        internal int TopMargin { get; set; }
        internal int LeftMargin { get; set; }
        internal int RightMargin { get; set; }
        internal bool UseAppStyling { get; set; }
        internal StringFormat StringFormat { get; private set; }
        internal ResolveToolTipAppearanceCallback AppearanceResolutionCallback { get; set; }

        internal Control OwningControl
        {
            get { return owningControl; }
        }

        // The control the tip's content is drawn in (the owning control until the tip is first shown).
        internal Control Control
        {
            get { return host != null ? (Control)host : owningControl; }
        }

        internal bool IsVisible
        {
            get { return popup != null && popup.Visible; }
        }

        internal void Hide()
        {
            if (popup != null)
                popup.Hide();
        }

        // Shows the editor's view of the owner's value with its top-left corner at rect's location.
        internal void Show(Rectangle rect, bool a, bool b, bool c, Rectangle excludeRect, bool d, bool e,
            EmbeddableEditorBase editor, EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            if (popup == null)
            {
                popup = new Form();
                popup.FormBorderStyle = FormBorderStyle.None;
                popup.ShowInTaskbar = false;
                popup.StartPosition = FormStartPosition.Manual;
                popup.TopMost = true;
                host = new HostControl(this);
                host.Dock = DockStyle.Fill;
                host.Font = owningControl.Font;
                popup.Controls.Add(host);
            }
            host.Show(editor, owner, ownerContext);
            Size content = editor.GetSize(owner, ownerContext, Screen.FromControl(owningControl).WorkingArea.Width / 2);
            Size size = new Size(content.Width + LeftMargin + RightMargin + 2, content.Height + TopMargin + BottomMargin + 2);
            popup.Bounds = new Rectangle(rect.Location, size);
            popup.Show();
            popup.Bounds = new Rectangle(rect.Location, size);
        }

        public void Dispose()
        {
            if (popup != null)
            {
                popup.Dispose();
                popup = null;
                host = null;
            }
        }

        private class HostControl : UltraControlBase
        {
            private readonly HostElement element;

            internal HostControl(ToolTip toolTip)
            {
                element = new HostElement(this, toolTip);
            }

            protected override ControlUIElementBase ControlUIElement
            {
                get { return element; }
            }

            internal void Show(EmbeddableEditorBase editor, EmbeddableEditorOwnerBase owner, object ownerContext)
            {
                element.Show(editor, owner, ownerContext);
                Invalidate();
            }
        }

        private class HostElement : ControlUIElementBase
        {
            private readonly ToolTip toolTip;
            private EmbeddableEditorBase editor;
            private EmbeddableEditorOwnerBase owner;
            private object ownerContext;
            private EmbeddableUIElementBase editorElement;

            internal HostElement(Control control, ToolTip toolTip) : base(control, null)
            {
                this.toolTip = toolTip;
            }

            internal void Show(EmbeddableEditorBase editor, EmbeddableEditorOwnerBase owner, object ownerContext)
            {
                this.editor = editor;
                this.owner = owner;
                this.ownerContext = ownerContext;
                DirtyChildElements();
            }

            public override UIElementBorderStyle BorderStyle
            {
                get { return UIElementBorderStyle.Solid; }
            }

            protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
            {
                if (toolTip.AppearanceResolutionCallback != null)
                    toolTip.AppearanceResolutionCallback(ref appData, ref requestedProps, Control);
                base.InitAppearance(ref appData, ref requestedProps);
            }

            protected override void PositionChildElements()
            {
                ChildElements.Clear();
                if (editor == null)
                    return;
                editorElement = editor.GetEmbeddableElement(this, owner, ownerContext, editorElement);
                if (editorElement == null)
                    return;
                Rectangle inside = RectInsideBorders;
                editorElement.Rect = new Rectangle(inside.X + toolTip.LeftMargin, inside.Y + toolTip.TopMargin,
                    Math.Max(0, inside.Width - toolTip.LeftMargin - toolTip.RightMargin), Math.Max(0, inside.Height - toolTip.TopMargin - toolTip.BottomMargin));
                ChildElements.Add(editorElement);
            }
        }
    }
}

namespace Infragistics.Win
{
    // A control shown inside an element of another control.
    public interface IEmbeddedControl
    {
        UIElement OwningElement { get; }
    }
}
