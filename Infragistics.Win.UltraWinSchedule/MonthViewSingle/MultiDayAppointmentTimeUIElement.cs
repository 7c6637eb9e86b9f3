using System;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// A UIElement for displaying the start or end dates/times for multi-day appointments.
	/// </summary>
	public class MultiDayAppointmentTimeUIElement : UIElement
	{
		/// <summary>
		/// Defaults to true, so an element built with the one-argument constructor shows the start
		/// time.
		/// </summary>
		private bool isStartTime = true;

		/// <summary>
		/// Creates a new instance of MultiDayActivityTimeUIElement class.
		/// </summary>
		/// <param name="parent">ParentUIElement.</param>
		public MultiDayAppointmentTimeUIElement( UIElement parent )
			: base( parent )
		{
		}

		/// <summary>
		/// Creates a new instance of MultiDayActivityTimeUIElement class.
		/// </summary>
		/// <param name="parent">ParentUIElement.</param>
		/// <param name="isStartTime"></param>
		public MultiDayAppointmentTimeUIElement( UIElement parent, bool isStartTime )
			: base( parent )
		{
            // Must be set before the size is measured, since it picks both the shown time and the
            // side the element sits on.
            this.isStartTime = isStartTime;

			// The control is reached through the parent chain, so the parent must already belong
			// to a month or week view control.
			UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;

			int clockImageSize = control.GetClockImageSizeConst( );
			int appointmentPadding = control.AppointmentPadding;

			// The parent is cast without a check; this element may only be created under a
			// MultiDayAppointmentUIElement.
			MultiDayAppointmentUIElement appointmentUIElement = 
				(MultiDayAppointmentUIElement)this.Parent;

			//To calculate the width of the element.
			int width = 0;
			// Left empty in Clock mode, so there the height comes from the clock image size alone.
			Size size = new Size( );
			
			//Calculate the height and the width of the element.

			if( control.TimeDisplayStyle != TimeDisplayStyleEnum.Clock )
			{				
				//Check for its start time							
				DateTime startDateTime;

				//Check for start time or the end time
				if( this.isStartTime == true )
				{
					startDateTime = appointmentUIElement.Appointment.StartDateTime;
				}
				else
				{
					startDateTime = appointmentUIElement.Appointment.EndDateTime;
				}

				if( control.TimeDisplayStyle == TimeDisplayStyleEnum.AlwaysUse12Hour )
				{
					size = control.MeasureString( 
						control.GetTimeWithAMPMDesignator( 
							startDateTime,
							true ),
						this.Parent );
				}
				else if( control.TimeDisplayStyle == TimeDisplayStyleEnum.Time24Hour )
				{
					size = control.MeasureString( startDateTime.ToString( "HH:mm" ),
						this.Parent );
				}
				else if( control.TimeDisplayStyle == TimeDisplayStyleEnum.UseSystemSetting )
				{
					// The second argument is true for the end time, so the shared formatter picks
					// the matching end of the appointment.
					size = control.MeasureString( 
						UltraScheduleControlBase.GetFormattedAppointmentTime(appointmentUIElement.Appointment, !this.isStartTime),
						this.Parent );
				}

				width = size.Width;
			}
			else
			{
				width = clockImageSize;
			}

			// The height is at least the clock image size, so text and clock elements line up in
			// the same row.
			int height = Math.Max( size.Height, clockImageSize );			
							
			int xStart = 0;
			
			//To position the start time at the left of the appointment.
			if( this.isStartTime == true )
			{
				// Half the padding is used on each side, so the text sits inside the appointment's
				// inner border.
				xStart = appointmentUIElement.RectInsideBorders.Left
							+ appointmentPadding / 2;
			}
			else
			{
				//Else position it at the right of the appointment.
				xStart = appointmentUIElement.RectInsideBorders.Right
						 - width 
						 - appointmentPadding / 2;
			}

			// Despite its name this is the element's height: the content height plus the full
			// padding.
			int yStart = height + appointmentPadding ; 

			//Position the text to the center of the appointment rectangle.
			int yTop = appointmentUIElement.RectInsideBorders.Top + 
				(int)( ( Math.Ceiling( (double)( appointmentUIElement.RectInsideBorders.Height / 2 ) ) ) -
				( Math.Ceiling( (double)( clockImageSize / 2 ) ) ) ) + 1;

			// The width adds the full padding, while the left edge was moved by only half of it.
			// For the end time this puts the element's right edge half a padding past the inner
			// border, and the parent's ClipChildren trims it.
			this.Rect = new Rectangle( xStart, 
									   yTop, 
									   width + appointmentPadding, 
									   yStart );				
		}

		/// <summary>
		/// Draws the background color.
		/// </summary>
		/// <param name="drawParams">UIElementDrawParams object.</param>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
			//Do nothing: component does not draw any background color
		}

		/// <summary>
		/// Gets the border style for the UIElement.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.None;
			}
		}

		/// <summary>
		/// Determines if the element's children should be clipped to its bounds.
		/// </summary>
		protected override bool ClipChildren 
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Position the child elements.
		/// </summary>
		protected override void PositionChildElements( )
		{
			// Children are rebuilt from scratch on every layout pass; nothing is reused from the
			// last one.
			if ( this.childElementsCollection != null )
				this.childElementsCollection.Clear( );

			AddChildUIElements( );				
		}
		
		/// <summary>
		/// Gets the cursor
		/// </summary>
		public override Cursor Cursor
		{
			get
			{
				//Set the cursor to the cursor of its parent.
				UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;

				MultiDayAppointmentUIElement activityuielement = (MultiDayAppointmentUIElement)this.Parent;

				AppearanceData appData = new AppearanceData();
				AppearancePropFlags requestedProps = AppearancePropFlags.Cursor;

				// Only the Cursor property is requested, so the appointment's own cursor, if it
				// has one, wins over SizeAll.
				control.ResolveAppointmentAppearance(activityuielement.Appointment, ref appData, ref requestedProps );

				if( appData.Cursor != null )
				{
					return appData.Cursor;					
				}
				
				return Cursors.SizeAll;
			}
		}

		private void AddChildUIElements( )
		{
			UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;
			MultiDayAppointmentUIElement appointmentUIElement =
				(MultiDayAppointmentUIElement)this.Parent;

			int appointmentPadding = control.AppointmentPadding;

			// Elements in the parent are not visible when Text to Clock.
			if( control.TimeDisplayStyle != TimeDisplayStyleEnum.Clock )
			{
				//Check for its start time							
				DateTime startDateTime;

				//Check for start time or the end time
				if( this.isStartTime == true )
				{
					startDateTime = appointmentUIElement.Appointment.StartDateTime;
				}
				else
				{
					startDateTime = appointmentUIElement.Appointment.EndDateTime;
				}

				string startTimeText = "";

				if( control.TimeDisplayStyle == TimeDisplayStyleEnum.AlwaysUse12Hour )
				{
					startTimeText = control.GetTimeWithAMPMDesignator( 
						startDateTime,
						true );
				}
				else if( control.TimeDisplayStyle == TimeDisplayStyleEnum.Time24Hour )
				{
					startTimeText = startDateTime.ToString( "HH:mm" );
				}
				else if( control.TimeDisplayStyle == TimeDisplayStyleEnum.UseSystemSetting )
				{
					startTimeText = UltraScheduleControlBase.GetFormattedAppointmentTime(appointmentUIElement.Appointment, !this.isStartTime);
				}

				// The text must be worked out the same way as in the constructor, or the text will
				// not fit the rectangle measured there.
				TextUIElement textUIElement = new TextUIElement( this, startTimeText );

				this.ChildElements.Add( textUIElement );

				// The result is thrown away; the rectangle was already sized in the constructor.
				control.MeasureString( startTimeText,
					this.Parent );
							 				
				textUIElement.Rect = this.RectInsideBorders;
			}
			else
			{
				//Calculate the height and the width of the element.
				//Pass in the the clockImageHeight defined as the constant w/in UltraMonthViewSingleBase.
				int clockImageSize = control.GetClockImageSizeConst( );

				// Since MultiDayAppointmentTimeUIElements are not draggable
				// there's no reason to create a NonAdjustableImageUIElement
				MultiDayAppointmentUIElement parentObject =
					(MultiDayAppointmentUIElement)this.Parent;

				Appointment appointment = parentObject.Appointment;

                AppearanceData appData = new AppearanceData(); 
                // Every property and the icons are requested except BackColorHatch, so the clock
                // picture takes the appointment's colors.
                AppearancePropFlags	requestedProps = AppearancePropFlags.AllPlusIcons & (~(AppearancePropFlags.BackColorHatch));
                control.ResolveAppointmentAppearance( appointment, ref appData, ref requestedProps );

				//Check for the clock display
				DateTime clockTime;
				if( this.isStartTime == true )
				{
					clockTime = appointment.StartDateTime;
				}
				else
				{
					clockTime = appointment.EndDateTime;
				}
									
				ImageUIElement imageUIElement = new ImageUIElement(
                    this,
                    Clock.GetClockImage( clockTime, appData ) );

				
				this.ChildElements.Add( imageUIElement );

				imageUIElement.Rect = RectInsideBorders;
			}
		}
	}
}
