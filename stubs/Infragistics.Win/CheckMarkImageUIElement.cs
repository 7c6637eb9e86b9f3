// Plain stand-in for part of the Infragistics.Win library, which can't be had: the image of a check mark.

using System.Drawing;

namespace Infragistics.Win
{
    public class CheckMarkImageUIElement : ImageUIElement
    {
        public CheckMarkImageUIElement(UIElement parent, Image image) : base(parent, image)
        {
        }
    }
}
