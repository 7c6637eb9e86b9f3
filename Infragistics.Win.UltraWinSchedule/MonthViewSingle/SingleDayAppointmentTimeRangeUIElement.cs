using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	#region SingleDayAppointmentTimeRangeUIElement Class

	//--------------------------------------------------------------------------------
	/// <summary>
	/// A UIElement implementation that is used to represent the time range area that is displayed at the beginning of a <see cref="SingleDayAppointmentUIElement"/>.
	/// </summary>
	/// <remarks>
	/// <para class="body">The <see cref="SingleDayAppointmentUIElement"/> uses the <see cref="SingleDayAppointmentTimeRangeUIElement"/> to display the time range associated with the <see cref="Infragistics.Win.UltraWinSchedule.Appointment"/> that it is bound to.</para>
	/// <para class="body">Please see the <b>UltraCalendarInfo</b> class' <b>SingleDay UIElement hierarchy</b> topic for a diagram of the hierarchy of UIElements used by a <see cref="SingleDayAppointmentUIElement"/>.</para>
	/// </remarks>
	public class SingleDayAppointmentTimeRangeUIElement : UIElement
	{
		#region Private Members

		private bool needsTooltip;

		#endregion // Private Members
		
		#region Constructor

		//----------------------------------------------------------------------------
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="parent">The parent UIElement.</param>
        public SingleDayAppointmentTimeRangeUIElement( UIElement parent )
            : base ( parent )
        {		
			// The constructor sizes this element against the parent's inner rectangle, so the
			// parent must already have been positioned when it is created.
			UltraMonthViewSingleBase monthViewSingle = (UltraMonthViewSingleBase)this.Control;
			int imageWidthHeightPlusNoPad = monthViewSingle.GetClockImageSizeConst( );
			int padding = monthViewSingle.AppointmentPadding;
			SingleDayAppointmentUIElement singleDayAppointmentUIElement = (SingleDayAppointmentUIElement)this.Parent;
			int width = 0;
			if ( monthViewSingle.TimeDisplayStyle != TimeDisplayStyleEnum.Clock ) 
			{
				Size displayStringSize = monthViewSingle.MeasureString( singleDayAppointmentUIElement.GetTimeRangeDisplayString( false ), this.Parent );
				width = displayStringSize.Width;
			}
			else
			{
				// The end clock is shown only when the parent is wider than four clock images;
				// AddChildUIElements applies the same test, so the width reserved here and the
				// images added there stay in step.
				if ( monthViewSingle.AppointmentEndTimeVisible && singleDayAppointmentUIElement.RectInsideBorders.Width > (imageWidthHeightPlusNoPad * 4))
				{
					// Room for two clock images plus half the padding. For example, a 16-pixel
					// clock and padding of 4 give 34 pixels.
					width = (imageWidthHeightPlusNoPad * 2) + (padding / 2);
				}
				else
				{
					// Room for a single start-time clock plus half the padding, used when the end
					// time is hidden or the parent is too narrow.
					width = imageWidthHeightPlusNoPad + (padding / 2);
				}
			}			
			// The element takes the full inner height of the appointment and starts at its inner
			// left edge; the subject element is placed to the right of whatever width is chosen
			// here.
			this.Rect = new Rectangle( singleDayAppointmentUIElement.RectInsideBorders.Left, singleDayAppointmentUIElement.RectInsideBorders.Top, width, singleDayAppointmentUIElement.RectInsideBorders.Height );
        }

		#endregion // Constructor

		#region DrawBackColor

		/// <summary>
		/// Called to draw the background color.
		/// </summary>
		/// <param name="drawParams">Draw parameters.</param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
		}

		#endregion // DrawBackColor
		
		#region BorderStyle

		//----------------------------------------------------------------------------
        /// <summary>
        /// BorderStyle override.  DayUIElements should have no border.
        /// </summary>
        public override UIElementBorderStyle BorderStyle
        {
			get{ return UIElementBorderStyle.None; }
		}

		#endregion // BorderStyle

		#region ClipChildren

		/// <summary>
		/// Gets a boolean value indicating whether child elements should be clipped.
		/// </summary>
		protected override bool ClipChildren
		{
			get
			{
				return true;
			}
		}

		#endregion // ClipChildren

		#region PositionChildElements

		//----------------------------------------------------------------------------
		/// <summary>
		/// Method that may get called by an element to initiate the positioning of its child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Children are rebuilt from scratch on every layout pass instead of being reused.
			if ( null != this.childElementsCollection )
			{
				this.childElementsCollection.Clear();
			}
			
			this.AddChildUIElements();
		}

		#endregion // PositionChildElements
        
        #region Cursor

        /// <summary>
        /// Gets the mouse cursor for the element
        /// </summary>
        /// <remarks>
        /// <p class="note"><b>Note: </b> If not specially handled by the <see cref="UIElement"/>, <see cref="Control"/> or <see cref="UltraControlBase"/>, this object will not be examined to determine the mouse cursor.</p>
        /// </remarks>
		public override Cursor Cursor
		{
            get
            {
                UltraMonthViewSingleBase monthView = (UltraMonthViewSingleBase)this.Control;
                SingleDayAppointmentUIElement singleDayAppointmentUIElement = (SingleDayAppointmentUIElement)this.Parent;
                AppearanceData appearance = new AppearanceData();
                AppearancePropFlags requestedProps = AppearancePropFlags.Cursor;
                monthView.ResolveAppointmentAppearance(singleDayAppointmentUIElement.Appointment, ref appearance, ref requestedProps);
                if (appearance.Cursor != null)
                    return appearance.Cursor;

                return Cursors.SizeAll;
            }
		}

		#endregion // Cursor 
	 
		#region AddChildUIElements
 
		private void AddChildUIElements( )
		{
			UltraMonthViewSingleBase monthViewSingle = (UltraMonthViewSingleBase)this.Control;
			SingleDayAppointmentUIElement singleDayAppointmentUIElement = (SingleDayAppointmentUIElement)this.Parent;	
			
			AppearanceData timeRangeBlockAppearance = new AppearanceData( );		
			AppearancePropFlags requestedProps = ( AppearancePropFlags )0;
			// Every appearance property apart from the cursor.
			requestedProps = ( AppearancePropFlags )( (long)AppearancePropFlags.Cursor - 1 );
			monthViewSingle.ResolveAppointmentAppearance( singleDayAppointmentUIElement.Appointment, ref timeRangeBlockAppearance, ref requestedProps );

			Font font = monthViewSingle.Font;
			Font newFont = null;
			if ( timeRangeBlockAppearance.HasFontData )
			{								
				// The font created here is disposed at the end of this method, once alignment has
				// used it.
				newFont = timeRangeBlockAppearance.CreateFont( font );
				if ( null != newFont )
					font = newFont;
			}
			
			if ( TimeDisplayStyleEnum.Clock != monthViewSingle.TimeDisplayStyle )
			{	// text-based time range
				Rectangle borderedRect = this.RectInsideBorders;
				string startTime = String.Empty;
				string endTime = String.Empty;
				string displayString = singleDayAppointmentUIElement.GetTimeRangeDisplayString( false, out startTime, out endTime );
				int displayStringWidth = (int)Math.Ceiling( (double)monthViewSingle.MeasureString( displayString, singleDayAppointmentUIElement ).Width );
				// The full "start-end" text is used only when it fits and end times are enabled;
				// otherwise only the start time is shown.
				String textForElement = ( borderedRect.Width >= displayStringWidth && monthViewSingle.AppointmentEndTimeVisible )
					? displayString
					: startTime;
						
				TextUIElement textElement = new TextUIElement( this, textForElement );				
				this.ChildElements.Add( textElement );
				
				Size delimitedSize = monthViewSingle.MeasureString( singleDayAppointmentUIElement.GetTimeRangeDisplayString( false ), this.Parent );								
				monthViewSingle.AlignTextUIElement( textElement, font, monthViewSingle.ConvertHAlignVAlignToContentAlignment( timeRangeBlockAppearance.TextHAlign, timeRangeBlockAppearance.TextVAlign ) );

				// If we fit the entire text including the separator then don't set needsTooltip to true.
				//
				needsTooltip = !monthViewSingle.AppointmentEndTimeVisible;

				Rectangle displayRect = textElement.RectInsideBorders;
				// The tooltip is also needed when the full range text is larger than the text
				// element in either direction.
				if ( delimitedSize.Width > displayRect.Width || delimitedSize.Height > displayRect.Height )
				{
					needsTooltip = true;
				}
			}
			else
			{
				int imageWidthHeight = monthViewSingle.GetClockImageSizeConst( );
				
				SingleDayAppointmentUIElement singleDayAppointmentElement = (SingleDayAppointmentUIElement)this.Parent;
				Appointment appointment = singleDayAppointmentElement.Appointment;

				AppearanceData drawParams = timeRangeBlockAppearance;
				// A transparent back color is replaced for afternoon starts (hour 12 or later) by
				// the day's resolved back color. Color.Empty is set first so that the day
				// resolution can fill it in.
				if ( drawParams.BackColor == Color.Transparent )
				{
					if ( appointment.StartDateTime.Hour >= 12 )
					{
						AppearancePropFlags flags = ( AppearancePropFlags )( (long)AppearancePropFlags.BackColor );
						drawParams.BackColor = Color.Empty;
						monthViewSingle.ResolveDayAppearance( appointment.StartDateTime.Date, ref drawParams, ref flags, appointment.Owner );
					}
				}

				ImageUIElement startImageElement = new ImageUIElement( this, Clock.GetClockImage( appointment.StartDateTime, drawParams ) );
				this.ChildElements.Add( startImageElement );

				ImageUIElement endImageElement = null;
				// This must match the constructor's four-clock width test, or the end image would
				// fall outside the reserved width and be clipped.
				if ( monthViewSingle.AppointmentEndTimeVisible && singleDayAppointmentElement.RectInsideBorders.Width > (imageWidthHeight * 4) )
				{
					endImageElement = new ImageUIElement( this, Clock.GetClockImage( appointment.EndDateTime, drawParams ) );
					this.ChildElements.Add( endImageElement );
				}

				Rectangle borderedRect = this.RectInsideBorders;
				int xpos = borderedRect.Left + monthViewSingle.AppointmentPadding / 2;
				// The division is integer division, so the Ceiling calls do not round anything.
				// Height 20 and a 16-pixel image give Top + (10 - 8) + 1 = Top + 3.
				int ypos = borderedRect.Top + (int)( Math.Ceiling( (double)(borderedRect.Height / 2 ) ) - Math.Ceiling( (double)(imageWidthHeight / 2) ))+1;
				startImageElement.Rect = new Rectangle( xpos, ypos, imageWidthHeight, imageWidthHeight );
				if ( null != endImageElement )
					endImageElement.Rect = new Rectangle(startImageElement.Rect.Right + 1, ypos, imageWidthHeight, imageWidthHeight );
			}			

			if ( null != newFont )
				newFont.Dispose( );
		}
		#endregion // AddChildUIElements

		#region internal NeedsTooltip
		internal bool NeedsTooltip
		{
			get
			{
				return this.needsTooltip;
			}
		}
		#endregion
	}
	
	#endregion // SingleDayAppointmentTimeRangeUIElement Class
}
