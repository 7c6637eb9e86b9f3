namespace Infragistics.Win.UltraWinToolbars
{
	using System.Drawing;
	using System.Drawing.Imaging;
	/// <summary>
	/// <b>UIElement</b> for the overflow indicator (chevron).
	/// </summary>
	public class ChevronUIElement : ImageUIElement
	{	
		/// <summary>
		/// Initializes a <b>ChevronUIElement</b>
		/// </summary>
		/// <param name="parentElement">Tool's parent element</param>
		/// <param name="image">Image to be used as the chevron</param>
		internal ChevronUIElement( UIElement parentElement, Image image ) : base( parentElement, image )
		{
		}

		/// <summary>
		/// Invoked to get the <see cref="ImageAttributes"/> that should be used when drawing the element
		/// </summary>
		/// <param name="drawParams">Parameters object containing information about the <see cref="AppearanceData"/> that will be used</param>
		/// <returns>The <see cref="ImageAttributes"/> that should be used when drawing</returns>
		protected override ImageAttributes GetImageAttributes( ref UIElementDrawParams drawParams )
		{
			// The base attributes are changed in place, so any settings the base already made are
			// kept beside the remap table.
			ImageAttributes imageAttributes = base.GetImageAttributes( ref drawParams );

			Color color = drawParams.AppearanceData.ForeColor;
			// Magenta is the key colour in the chevron image. Each magenta pixel is redrawn in the
			// resolved fore colour, so the arrow follows the text colour. When the fore colour is
			// magenta itself no remap is needed.
			if ( color != Color.Magenta )
			{	
				ColorMap[] cmap = new ColorMap[1];
				cmap[0] = new ColorMap();
				cmap[0].NewColor = color;
				cmap[0].OldColor = Color.Magenta;
				
				imageAttributes.SetRemapTable(cmap);
			}

			return imageAttributes;
		}
	}
}
