// Plain stand-in for part of the Infragistics.Win library, which can't be had: the base of the elements
// that draw an image, with the image attributes an element may change (a colour remapped, for one).

using System.Drawing.Imaging;

namespace Infragistics.Win
{
    public abstract class ImageUIElementBase : UIElement
    {
        protected ImageUIElementBase(UIElement parent) : base(parent)
        {
        }

        // The attributes the image is drawn with: none changed here.
        protected virtual ImageAttributes GetImageAttributes(ref UIElementDrawParams drawParams)
        {
            return new ImageAttributes();
        }
    }
}
