using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
    /// <summary>
    /// A UIElement used to display adjustable multi-day activities.
    /// </summary>
	public class ResizableMultiDayActivityUIElement : AdjustableUIElement
	{
		/// <summary>
		/// These flags are set on mouse down and read while dragging, so they say which edge is
		/// moving.
		/// </summary>
		private bool isRightResize;
		private bool isLeftResize;

		/// <summary>
		/// Creates a new instance of ResizableMultiDayActivityUIElement.
		/// </summary>
		/// <param name="parent">The parent UIElement.</param>
		public ResizableMultiDayActivityUIElement( UIElement parent ) 
			: base( parent, true, false ) // Adjust left, and dont notrify
		{
		}
	
		/// <summary>
		/// Returns whether or not the point's is on the start or end date of the
		/// MultiDayActivityUIElement. 
		/// </summary>
		/// <param name="point">The point in question.</param>
		/// <returns>Returns whether or not the point's is on the start or end date of the
		/// MultiDayActivityUIElement.</returns>
		public override bool PointInAdjustableArea( Point point )
		{
			//Is the point in our margin?
			if( ( point.X >= this.Rect.Left - 3 && point.X <= this.Rect.Left + 3 )
				|| ( point.X >= this.Rect.Right  - 3 &&  point.X <= this.Rect.Right + 3 )
				&& point.Y >= this.Rect.Top && point.Y <= this.Rect.Bottom )
			{
				//It is - return true.
				return true;
			}
			else
			{
				//Not in our resizing area - return false.
				return false;
			}
		}

		/// <summary>
		/// Returns whether or not the point's is on the start or end date of the
		/// MultiDayActivityUIElement. 
		/// </summary>
		/// <param name="point">The point in question.</param>
		/// <returns>Returns whether or not the point's is on the start or end date of the
		/// MultiDayActivityUIElement.</returns>
		protected bool PointInLeftAdjustableArea( Point point )
		{
			//Is the point in our margin?
			if( point.X >= this.Rect.Left - 3 && point.X <= this.Rect.Left + 3 
				&& point.Y >= this.Rect.Top && point.Y <= this.Rect.Bottom )
			{
				//It is - return true.
				return true;
			}
			else
			{
				//Not in our resizing area - return false.
				return false;
			}
		}

		/// <summary>
		/// Returns whether or not the point's is on the start or end date of the
		/// MultiDayActivityUIElement. 
		/// </summary>
		/// <param name="point">The point in question.</param>
		/// <returns>Returns whether or not the point's is on the start or end date of the
		/// MultiDayActivityUIElement.</returns>
		protected bool PointInRightAdjustableArea( Point point )
		{
			//Is the point in our margin?
			if( point.X >= this.Rect.Right - 3 &&  point.X <= this.Rect.Right + 3 
				&& point.Y >= this.Rect.Top && point.Y <= this.Rect.Bottom )
			{
				//It is - return true.
				return true;
			}
			else
			{
				//Not in our resizing area - return false.
				return false;
			}
		}

		/// <summary>
		/// Returns whether or not the UIElement is currently showing the adjustable cursor.
		/// </summary>
		public override bool Adjustable
		{
			get
			{
				// Always true here; subclasses narrow it with their own checks.
				return true;
			}
		}

		/// <summary>
		/// Returns the adjustable cursor.
		/// </summary>
		public override Cursor GetAdjustableCursor( Point point )
		{
			//These types of multi-day activities show a left-right
			//adjustable cursor.
			return Cursors.SizeWE;
		}
		
		/// <summary>
		/// Indicates if the appointment is being resized at the right handside.
		/// </summary>
		public bool IsRightResize
		{
			get
			{
				return this.isRightResize;				
			}
			set
			{
				this.isRightResize = value;				
			}
		}

		/// <summary>
		/// Indicates if the appointment is being resized at the left handside.
		/// </summary>
		public bool IsLeftResize
		{
			get
			{
				return this.isLeftResize;
			}
			set
			{
				this.isLeftResize = value;
			}
		}
	}
}
