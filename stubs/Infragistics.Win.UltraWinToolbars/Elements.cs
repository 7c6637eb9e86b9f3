// Plain stand-in for part of the Infragistics.Win.UltraWinToolbars library, which can't be had:
// the elements of toolbars and menus that the part's own files name (a button tool, a toolbar, a menu
// item, the editor area of an editor tool, the quick-customize button). The toolbars here are shown
// by the dock areas' tool strips; these elements lay out what an element tree asks of them.

using System.Drawing;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>An element whose width or height the user may change by dragging its edge.</summary>
    public interface IProvideToolElementResizeInfo
    {
        bool CanResizeHeight { get; }
        bool CanResizeWidth { get; }
    }

    /// <summary>The element of a button tool: its caption.</summary>
    public class ButtonToolUIElement : UIElement
    {
        public ButtonToolUIElement(UIElement parent, ToolBase tool) : base(parent)
        {
            this.PrimaryContext = tool;
        }

        public ToolBase Tool
        {
            get { return this.PrimaryContext as ToolBase; }
        }

        protected override void PositionChildElements()
        {
            TextUIElement text = (TextUIElement)ExtractExistingElement(this.childElementsCollection, typeof(TextUIElement), true)
                ?? new TextUIElement(this, this.Tool.CaptionResolved);
            text.Text = this.Tool.CaptionResolved;
            text.Rect = this.RectInsideBorders;
            this.childElementsCollection = null;
            this.ChildElements.Add(text);
        }

        protected override void OnClick()
        {
            if (this.Tool != null && this.Tool.EnabledResolved)
                this.Tool.OnToolClick();
        }
    }

    /// <summary>The element of a toolbar.</summary>
    public class ToolbarUIElement : UIElement
    {
        public ToolbarUIElement(UIElement parent, UltraToolbar toolbar) : base(parent)
        {
            this.PrimaryContext = toolbar;
        }
    }

    /// <summary>The element of a menu entry.</summary>
    public class PopupMenuItemUIElement : UIElement
    {
        public PopupMenuItemUIElement(UIElement parent, MenuItemBase menuItem) : base(parent)
        {
            this.InitializeElement(menuItem);
        }

        internal MenuItemBase MenuItem
        {
            get { return this.PrimaryContext as MenuItemBase; }
        }

        internal void InitializeElement(MenuItemBase menuItem)
        {
            this.PrimaryContext = menuItem;
        }

        protected override void OnClick()
        {
            if (this.MenuItem != null && this.MenuItem.Enabled)
                this.MenuItem.OnClick();
        }
    }

    /// <summary>The area of an editor tool that shows its editor's element.</summary>
    public class ToolEditorAreaUIElement : UIElement
    {
        private readonly EditorToolBaseUIElement toolElement;

        public ToolEditorAreaUIElement(EditorToolBaseUIElement parent) : base(parent)
        {
            this.toolElement = parent;
        }

        internal bool Contains(Point point)
        {
            return this.Rect.Contains(point);
        }

        protected override void PositionChildElements()
        {
            ToolBase tool = this.toolElement.Tool;
            UltraToolbarsManager manager = tool != null ? tool.ToolbarsManager : null;
            EmbeddableUIElementBase previous = (EmbeddableUIElementBase)ExtractExistingElement(this.childElementsCollection, typeof(EmbeddableUIElementBase), true);
            this.childElementsCollection = null;
            if (tool == null || tool.Editor == null || manager == null)
                return;
            EmbeddableUIElementBase element = tool.Editor.GetEmbeddableElement(this, manager.EmbeddableEditorOwner, tool, previous);
            if (element == null)
                return;
            element.Rect = this.RectInsideBorders;
            this.ChildElements.Add(element);
        }
    }

    /// <summary>The quick-customize button at the end of a toolbar.</summary>
    public class QuickCustomizeToolUIElement : UIElement
    {
        public QuickCustomizeToolUIElement(UIElement parent, UltraToolbar toolbar) : base(parent)
        {
            this.InitializeElement(toolbar);
        }

        internal void InitializeElement(UltraToolbar toolbar)
        {
            this.PrimaryContext = toolbar;
        }

        protected override void OnClick()
        {
            UltraToolbar toolbar = this.PrimaryContext as UltraToolbar;
            if (toolbar == null || toolbar.QuickCustomizeTool == null)
                return;
            Rectangle rect = this.Control != null ? this.Control.RectangleToScreen(this.Rect) : this.Rect;
            toolbar.QuickCustomizeTool.MenuAgent.DropDown(this.Control, new Point(this.Rect.Left, this.Rect.Bottom), rect,
                DropDownPosition.BelowExclusionRect, false, true, false, true);
        }
    }
}
