/*
 * Lays out the owner columns of a month or week view. Starting at the horizontal scroll position,
 * it places one OwnerUIElement per visible owner side by side, up to the control's resolved
 * visible-owner count. When the control says a horizontal scroll bar should show, a strip is kept
 * free for it at the bottom. Child elements from the previous layout are reused by type, and a
 * reused owner element is re-initialized with its new owner and column.
 */
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// Represents a parent and container element for elements associated with the the area in which OwnerUIElements are displayed.
	/// </summary>
	public class OwnerAreaUIElement : UIElement
	{
		/// <summary>
		/// Cached control reference, filled on the first read of the UltraMonthViewSingleBase
		/// property; it stays null if the hosting control is not that type.
		/// </summary>
		private	UltraMonthViewSingleBase ultraMonthViewSingleBase;

		/// <summary>
		/// Initializes a new <see cref="OwnerAreaUIElement"/>
		/// </summary>
		/// <param name="parent">The parent element.</param>
		public OwnerAreaUIElement(UIElement parent) : base(parent)
		{
		}

		/// <summary>
		/// Index into CalendarInfo.VisibleOwners of the leftmost displayed owner; layout starts
		/// from this index.
		/// </summary>
		internal int				HorizontalScrollPos { get { return this.UltraMonthViewSingleBase.HorizontalScrollPos; } }

		/// <summary>
		/// Returns the associated <see cref="UltraMonthViewSingleBase"/>.
		/// </summary>
		public UltraMonthViewSingleBase UltraMonthViewSingleBase
		{
			get 
			{ 
				if ( this.ultraMonthViewSingleBase == null )
                    this.ultraMonthViewSingleBase = this.Control as UltraMonthViewSingleBase;

				return this.ultraMonthViewSingleBase; 
			}
		}

		/// <summary>
		/// Adds one or more child elements to the element.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Keeps the previous children so owner and scroll bar elements can be extracted and
			// reused, then clears the field so the children added below form the new set.
			UIElementsCollection oldElements = this.childElementsCollection;
			this.childElementsCollection = null;

			// owner area
			Rectangle rectInsideBorders = this.RectInsideBorders;
			UltraMonthViewSingleBase ultraMonthViewSingle = this.UltraMonthViewSingleBase;
			UltraCalendarInfo calendarInfo = ultraMonthViewSingle.CalendarInfo;
			// Reads the cached field directly; the property call just above fills it, so that call
			// must come first.
			bool showHorizontalScrollBar = this.ultraMonthViewSingleBase.ShouldDisplayHorizontalScrollBar;
			int horizontalScrollBarHeight = showHorizontalScrollBar ? SystemInformation.HorizontalScrollBarHeight : 0;
			int iHorScrolled = this.HorizontalScrollPos;
            int left = 0;

            for (int i = iHorScrolled;
				i < calendarInfo.VisibleOwners.Count; i++)
			{
				int index = i - iHorScrolled;
				
				// Limit number of owners displayed.
				if (index == ultraMonthViewSingle.VisibleOwnerCountResolved)
					break;

                Owner ownr = calendarInfo.VisibleOwners[i];

                OwnerUIElement ownerUIElement = UIElement.ExtractExistingElement(oldElements, typeof(OwnerUIElement), true) as OwnerUIElement;

                if (ownerUIElement == null)
                {
                    ownerUIElement = new OwnerUIElement(this, ownr, index);
                }
                else
                {
                    ownerUIElement.Initialize(ownr, index);
                }

                Rectangle rect = rectInsideBorders;
                rect.Width = this.UltraMonthViewSingleBase.GetOwnerColumnWidth(index);
                rect.X += left;
                left += rect.Width;

                // The last column stretches to the right edge so that column widths leave no gap.
                // For example, with an inner rect from 0 to 300, a column width of 95 and a
                // spacing of 5, owner 0 sits at X 0, owner 1 at X 100, and owner 2 at X 200 with
                // width 300 - 200 = 100.
                if (index == this.UltraMonthViewSingleBase.VisibleOwnerCountResolved - 1)
                {
                    rect.Width = rectInsideBorders.Right - rect.X;
                }
                else
                {
                    left += UltraMonthViewSingleBase.INTER_OWNER_HORIZONTAL_SPACING;
                }

                // Owner columns stop above the scroll bar strip; the height taken off is 0 when no
                // scroll bar shows.
                rect.Height -= horizontalScrollBarHeight;
                ownerUIElement.Rect = rect;

                this.ChildElements.Add(ownerUIElement);

                if ( showHorizontalScrollBar )
                {
                    // The scroll bar strip spans the full inner width directly below the owner
                    // columns, at the height taken off each column.
                    Rectangle rectHorzScrollbar = rectInsideBorders;
                    rectHorzScrollbar.Y = rect.Bottom;
                    rectHorzScrollbar.Height = horizontalScrollBarHeight;
                    this.AddHorizontalScrollbarUIElement(oldElements, rectHorzScrollbar);
                }
            }
        }

		private void AddHorizontalScrollbarUIElement(UIElementsCollection oldElements, 
			Rectangle rect)
		{
			Win.UltraWinScrollBar.ScrollBarUIElement hUIElement = (Win.UltraWinScrollBar.ScrollBarUIElement)ExtractExistingElement(oldElements, typeof(Win.UltraWinScrollBar.ScrollBarUIElement), true);

			// A new scroll bar element is bound to the control's HorizontalScrollbar only when
			// none can be reused from the old children.
			if (hUIElement == null)
				hUIElement = new Win.UltraWinScrollBar.ScrollBarUIElement(this, this.UltraMonthViewSingleBase.HorizontalScrollbar);
			hUIElement.Rect = rect;
			this.ChildElements.Add(hUIElement);
		}
    }
}
