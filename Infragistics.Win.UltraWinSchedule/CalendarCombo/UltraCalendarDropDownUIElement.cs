/*
 * Lays out and styles the calendar combo's drop-down surface: a month area at the top sized from
 * the combo's metrics, optional left and right scroll buttons inside that area's header, and an
 * optional date button area below it. Border style, appearance and styling role are all taken from
 * the owning combo. Each layout pass rebuilds the child list, reusing scroll button and date
 * button elements found among the previous children, while the month area lives in a field.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using Infragistics.Win.UltraWinSchedule.MonthViewMulti;

namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
	/// <summary>
	/// Represents the calendarCombo's drop down button.
	/// </summary>
	public class UltraCalendarDropDownUIElement : ControlUIElementBase
	{
		/// <summary>
		/// Created once, on the first layout, and then reused; it is re-added to the rebuilt child
		/// list on every pass rather than extracted from the old children.
		/// </summary>
		private MonthAreaUIElement monthArea;

		/// <summary>
		/// Creates an instance of UltraCalendarDropDownUIElement.
		/// </summary>
		public UltraCalendarDropDownUIElement( UltraCalendarDropDownControl containingControl, IUltraControl owningControl )
			: base( containingControl, owningControl )
		{
		}

		private UltraCalendarCombo CalendarCombo
		{
			get
			{
				// The cast assumes the owning control is an UltraCalendarCombo; any other owner
				// makes every member here throw InvalidCastException.
				return (UltraCalendarCombo)this.UltraControl;
			}
		}

		private UltraCalendarDropDownControl DropDownControl
		{
			get
			{
				return (UltraCalendarDropDownControl)this.Control;
			}
		}

		/// <summary>
		/// Returns the BorderStyle for this element.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.CalendarCombo.BorderStyleDropDownResolved;
			}
		}

		protected override void InitAppearance(ref AppearanceData appearance, ref Infragistics.Win.AppearancePropFlags requestedProps)
		{
			this.CalendarCombo.ResolveCalendarAppearance( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Linear scan of the previous children for the element whose ScrollButton context matches
		/// the requested direction; null tells the caller to create a new button.
		/// </summary>
		private static MonthScrollButtonUIElement ExtractScrollElement(ScrollButton scrollButton, UIElementsCollection oldElements)
		{
			foreach (UIElement e in oldElements )
			{
				// ScrollButton is a value type, so compare with Equals against the boxed element context.
				if ( scrollButton.Equals(e.GetContext( typeof(ScrollButton) )))
					return (MonthScrollButtonUIElement)e;
			}

			return null;
		}

		protected override void PositionChildElements()
		{
			// The old children are captured before the collection field is cleared, so scroll and
			// date button elements can still be pulled from them below.
			UIElementsCollection oldChildElements = this.ChildElements;
			this.childElementsCollection = null;
			if ( this.monthArea == null )
				this.monthArea = new MonthAreaUIElement( this );

			UltraCalendarCombo.ComboMetricsClass comboMonthSizeInfo = this.CalendarCombo.ComboMonthSizeInfo;

			// Size the element to the drop down control when both dimensions differ
			Rectangle elementRect = this.Rect;
			if ( elementRect.Width != this.Control.Bounds.Width &&
				elementRect.Height != this.Control.Bounds.Height )
				this.Rect = new Rectangle( elementRect.X, elementRect.Y, this.Control.Bounds.Width, this.Control.Bounds.Height );

			Rectangle rect = this.RectInsideBorders;

			Size totalCalendarSize = comboMonthSizeInfo.TotalCalendarSize;
			Rectangle monthAreaRect = new Rectangle( rect.Location, totalCalendarSize );
			this.monthArea.Rect = monthAreaRect;

			// From here rect describes the space under the month area, e.g. an inner rect at Y 0
			// with height 250 and a calendar height of 180 becomes Y 180, height 70.
			rect.Height -= totalCalendarSize.Height;
			rect.Y		+= totalCalendarSize.Height;
			
			this.ChildElements.Add( this.monthArea );

			// Buttons are placed only when they are shown and the month grid has at least one row
			// and one column.
			if ( this.CalendarCombo.ScrollButtonsVisible &&
				this.CalendarCombo.MonthDimensionsResolved.Width > 0 &&
				this.CalendarCombo.MonthDimensionsResolved.Height > 0 )
			{
				Rectangle monthAreaInsideBorders = this.monthArea.RectInsideBorders;

				Size monthHeaderPadding = comboMonthSizeInfo.MonthHeaderPadding;
				int leftPadding		= monthHeaderPadding.Width;
				int topPadding		= monthHeaderPadding.Height;

				// the border width is half of the total
				Size borderSize = comboMonthSizeInfo.BorderWidth( this.CalendarCombo.BorderStyleMonthHeaderResolved, false );
				int borderWidth		= borderSize.Width / 2;
				int scrollButtonSize = comboMonthSizeInfo.ScrollButtonSize.Width;

				// The right button mirrors the left one from the inner right edge, using the
				// horizontal padding on both sides; with left 0, right 200, padding 4, half-border
				// 1 and size 12, the X values are 5 and 183.
				Rectangle leftSideRect = new Rectangle( monthAreaInsideBorders.Left + leftPadding + borderWidth, monthAreaInsideBorders.Top + topPadding + borderWidth, scrollButtonSize, scrollButtonSize );
				Rectangle rightSideRect = new Rectangle( monthAreaInsideBorders.Right - (borderWidth + leftPadding + scrollButtonSize), monthAreaInsideBorders.Top + borderWidth + topPadding, scrollButtonSize, scrollButtonSize );

				// Reposition/resize the scroll buttons, reusing any existing elements.
				MonthScrollButtonUIElement element = ExtractScrollElement(ScrollButton.Left, oldChildElements);

				if (element == null)
					element = new MonthScrollButtonUIElement(this, ScrollButton.Left);

				// Enabled is refreshed on every layout, so a button greys out as soon as CanScroll
				// reports the range limit.
				element.Enabled = this.CalendarCombo.CanScroll(ScrollButton.Left);
				element.Rect = leftSideRect;
				this.ChildElements.Add(element);

				element = ExtractScrollElement(ScrollButton.Right, oldChildElements);
				if (element == null)
					element = new MonthScrollButtonUIElement(this, ScrollButton.Right);

				element.Enabled = this.CalendarCombo.CanScroll(ScrollButton.Right);
				element.Rect = rightSideRect;
				this.ChildElements.Add(element);
			}

			// When the date buttons are hidden, no date button element is re-added, so an old one
			// drops out of the children.
			if ( this.CalendarCombo.DateButtonAreaVisible == false )
				return;
			Size dateButtonSpacing = comboMonthSizeInfo.DateButtonAreaSpacing;

			// Adjust the 'Rect' variable over by 'DateButtonAreaSpacing' amount
			Point rectLocation = rect.Location;
			Point dateButtonAreaLocation = new Point( rectLocation.X + dateButtonSpacing.Width, rect.Location.Y + dateButtonSpacing.Height );
			// The area's size comes from the metrics, not from the height left under the month
			// area; only its position depends on rect.
			rect = new Rectangle( dateButtonAreaLocation, comboMonthSizeInfo.DateButtonAreaSize );

			// A zero width or height means there is nothing to draw, so no element is added.
			if ( rect.Height == 0 || rect.Width == 0 )
				return;

			DateButtonAreaUIElement dateButtonUIElement;
			dateButtonUIElement = UIElement.ExtractExistingElement( oldChildElements, typeof( DateButtonAreaUIElement ), true ) as DateButtonAreaUIElement;
			if ( null == dateButtonUIElement )
				dateButtonUIElement = new DateButtonAreaUIElement( this );
			dateButtonUIElement.Rect = rect;

			this.ChildElements.Add( dateButtonUIElement );
		}

		/// <summary>
		/// Obtains the appearance role associated with the element.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				UltraCalendarCombo calendarCombo = this.CalendarCombo;
				UltraCalendarComboRole role = calendarCombo.ComponentRole as UltraCalendarComboRole;

				return role.GetRole( CalendarComboApplicationStylingRole.CalendarComboDropDown );
			}
		}
	}
}
