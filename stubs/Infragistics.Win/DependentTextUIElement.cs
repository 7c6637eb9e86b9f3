// Plain stand-in for part of the Infragistics.Win library, which can't be had: text elements whose
// text comes from somewhere else. TextUIElementBase draws a text in its text area; a
// DependentTextUIElement asks its provider for the text and lets it adjust the appearance.

using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    // Gives a dependent text element its text and appearance.
    public interface IUIElementTextProvider
    {
        string GetText(DependentTextUIElement element);

        void AdjustAppearance(DependentTextUIElement element, ref AppearanceData appData, ref AppearancePropFlags requestedProps);
    }

    public abstract class TextUIElementBase : UIElement
    {
        protected TextUIElementBase(UIElement parent) : base(parent)
        {
        }

        public abstract string Text { get; }

        // Where the text is drawn: inside the borders.
        public virtual Rectangle TextArea
        {
            get { return RectInsideBorders; }
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            string text = Text;
            if (string.IsNullOrEmpty(text))
                return;
            HAlign hAlign = drawParams.AppearanceData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign) ? drawParams.AppearanceData.TextHAlign : HAlign.Left;
            TextFormatFlags flags = TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis
                | (hAlign == HAlign.Center ? TextFormatFlags.HorizontalCenter : hAlign == HAlign.Right ? TextFormatFlags.Right : TextFormatFlags.Left);
            TextRenderer.DrawText(drawParams.Graphics, text, drawParams.Font, TextArea, drawParams.AppearanceData.GetForeColor(Enabled), flags);
        }
    }

    public class DependentTextUIElement : TextUIElementBase
    {
        private readonly IUIElementTextProvider provider;

        public DependentTextUIElement(UIElement parent, IUIElementTextProvider provider) : base(parent)
        {
            this.provider = provider;
        }

        public IUIElementTextProvider Provider
        {
            get { return provider; }
        }

        public override string Text
        {
            get { return provider != null ? provider.GetText(this) : null; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (provider != null)
                provider.AdjustAppearance(this, ref appData, ref requestedProps);
            base.InitAppearance(ref appData, ref requestedProps);
        }
    }
}
