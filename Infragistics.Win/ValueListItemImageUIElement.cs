using System.Drawing;

namespace Infragistics.Win
{
	/// <summary>
	/// UI element that renders an Image. This class is sub classed from <see cref="Infragistics.Win.ImageUIElement"/>
	/// so the element can support a drop down as well. This is typically not used for editors
	/// because they often have specific images in mind. Instead this element gets used
	/// for list items and cell displays.
	/// </summary>
	public class ValueListItemImageUIElement : ImageUIElement
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">The parent element</param>
		/// <param name="image">The image to associated with this element</param>
		public ValueListItemImageUIElement( ValueListItemUIElement parent, Image image ) : base( parent, image )
		{
			// The base constructor already stores the image; Initialize runs again so the scaling
			// check is applied.
			this.Initialize( image );
		}

		/// <summary>
		/// Initializes an existing element to hold a value specified.
		/// </summary>
		/// <param name="image">The image to associated with this element</param>
		public void Initialize( Image image )
		{
			this.Image = image;

			// scale image if it's larger than available display rect
			Size size = image.Size;
			// On a new element the rect may still be empty, so any image with a non-zero size is
			// marked as scaled.
			Size sizeFinal = this.Rect.Size;

			if ( size.Width  > sizeFinal.Width ||
				size.Height > sizeFinal.Height )
			{
				// Scaled is set here and cleared otherwise, so a reused element only stays scaled
				// when the new image is too large.
				this.Scaled = true;
			}
			else
				this.Scaled = false;
		}
	}
}
