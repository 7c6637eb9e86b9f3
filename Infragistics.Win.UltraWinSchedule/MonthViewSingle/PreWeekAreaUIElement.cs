using System;
using System.Drawing;

using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// Represents a parent and container element for elements associated with a UltraMonthViewSingle's PreWeekArea
	/// </summary>
	public class PreWeekAreaUIElement : UIElement
	{
		/// <summary>
		/// Initializes a new <see cref="PreWeekAreaUIElement"/>
		/// </summary>
		/// <param name="parent">The parent element.</param>
		public PreWeekAreaUIElement(UIElement parent) : base(parent)
		{
		}

		/// <summary>
		/// Overridden to not draw backcolor.
		/// </summary>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
		}

		/// <summary>
		/// Adds one or more child elements to the element.
		/// </summary>
		protected override void PositionChildElements()
		{
			if ( this.childElementsCollection != null )
				this.childElementsCollection.Clear();

			this.AddWeekNumberUIElements();
		}

		private void AddWeekNumberUIElements()
		{
			UltraMonthViewSingle ultraMonthViewSingle = (UltraMonthViewSingle)this.Control;

			int numberOfWeeks = ultraMonthViewSingle.VisibleWeeks;
			if ( numberOfWeeks < 1 )
				return;

			Rectangle rectInsideBorders = this.RectInsideBorders;
			int width = rectInsideBorders.Width;
			// Multiplying by 10 before dividing and then dividing by 10 again gives the same
			// result as plain integer division. For 100 pixels and 6 weeks it is 1000/6=166, then
			// 16.
			int eachWeekHeight = rectInsideBorders.Height * 10 / numberOfWeeks;
			eachWeekHeight /= 10;
			int top = rectInsideBorders.Top;
			DateTime currentDay = ultraMonthViewSingle.GetFirstVisibleDayAsDateTime();

			for (int i = 0; i < numberOfWeeks; i++)
			{
				if ( i == numberOfWeeks - 1 )
					eachWeekHeight = rectInsideBorders.Height - eachWeekHeight * (numberOfWeeks-1);

				// With solid, dashed or dotted borders the first cell is one pixel taller, so
				// adjacent borders can overlap; this pushes all later rows down by one.
				if ( i == 0 && this.CanMergeAdjacentBorders() )
					eachWeekHeight++;

				int weekNumber = ultraMonthViewSingle.CalendarInfo.GetWeek( currentDay ).WeekNumber;
				WeekNumberUIElement weekNumberUIElement = new WeekNumberUIElement( this, weekNumber, currentDay, i);
				Rectangle weekBorderRect = new Rectangle( rectInsideBorders.Left, top, width, eachWeekHeight);
				weekNumberUIElement.Rect = weekBorderRect;
				this.ChildElements.Add( weekNumberUIElement );

				top+=eachWeekHeight;
				currentDay = currentDay.AddDays(7);
			}
		}

		/// <summary>
		/// Returns true when adjacent borders can be merged, causing one to be effectly repositioned.
		/// </summary>
		/// <returns></returns>
		internal bool CanMergeAdjacentBorders()
		{
			UltraMonthViewSingle ultraMonthViewSingle = (UltraMonthViewSingle)this.Control;

			UIElementBorderStyle borderStyle = ultraMonthViewSingle.BorderStyleWeekNumberResolved;
			if (borderStyle == UIElementBorderStyle.Dashed ||
				borderStyle == UIElementBorderStyle.Dotted ||
				borderStyle == UIElementBorderStyle.Solid )
				return true;

			return false;
		}
	}
}
