using System.Windows.Forms;
using Infragistics.Win;
using System.Drawing;

namespace Infragistics.Win
{
	/// <summary>
	/// UI element that represents an MRU seperator.
	/// </summary>
	public class ValueListDropDownMRUSeparatorUIElement : UIElement
	{
		/// <summary>
		/// A constant for the height that the separator should have.
		/// </summary>
		public static readonly int defaultHeight = 5;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">The <see cref="Infragistics.Win.ValueListItemContainerUIElement"/> that is the parent of the ValueListDropDownMRUSeparatorUIElement</param>
		public ValueListDropDownMRUSeparatorUIElement( ValueListItemContainerUIElement parent ) : base( parent )
		{
		}

		/// <summary>
		/// Draws the foreground of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			// Draw two lines to indicate a 3D border
			//
			Rectangle rect = this.RectInsideBorders;
			// This is a shared system pen, so it is not disposed here.
			Pen pen = SystemPens.ControlDark;
			Graphics g = drawParams.Graphics;
			// The two lines are inset by 1 px. With the 5 px default height they fall on rows 1
			// and 3 of the element, with a blank row between them.
			Point p1 = new Point( (int)rect.Left + 1, (int)rect.Top + 1 );
			Point p2 = new Point( (int)rect.Right - 2, (int)rect.Top + 1 );
			Point p3 = new Point( (int)rect.Left + 1, (int)rect.Bottom - 2 );
			Point p4 = new Point( (int)rect.Right - 2, (int)rect.Bottom - 2 );

			g.DrawLine( pen, p1, p2 );
			g.DrawLine( pen, p3, p4 );
		}

		/// <summary>
		/// Draws the background of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			// No background is painted, so the container's background shows behind the lines.
			return;			
		}


		/// <summary>
		/// Draws the background image of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
			// No background image is drawn, for the same reason.
			return;
		}		

	}
}
