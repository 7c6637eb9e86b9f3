// Plain stand-in for part of the Infragistics.Win library, which can't be had: the element of an arrow,
// whose sizes the toolbar tools name.

namespace Infragistics.Win
{
    public class ArrowUIElement : UIElement
    {
        public enum ArrowSize
        {
            Small,
            Medium,
            Large,
            ExtraLarge
        }

        public ArrowUIElement(UIElement parent) : base(parent)
        {
        }
    }
}
