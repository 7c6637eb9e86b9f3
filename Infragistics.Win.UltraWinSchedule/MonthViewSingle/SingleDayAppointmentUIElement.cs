using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using System.Globalization;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	#region SingleDayAppointmentUIElement Class

	//--------------------------------------------------------------------------------
	/// <summary>
	/// A representation of a single <see cref="Infragistics.Win.UltraWinSchedule.Appointment"/> that is displayed in the <see cref="Infragistics.Win.UltraWinSchedule.UltraMonthViewSingle"/>.  
	/// </summary>
	/// <remarks>
	/// <para class="body">The <see cref="SingleDayAppointmentUIElement"/> is used to display the properties of the <see cref="Infragistics.Win.UltraWinSchedule.Appointment"/> that it is bound to.</para>
	/// <para class="body">Please see the <b>UltraCalendarInfo</b> class' <b>SingleDay UIElement hierarchy</b> topic for a diagram of the hierarchy of UIElements used by a <see cref="SingleDayAppointmentUIElement"/>.</para>
	/// </remarks>
	public class SingleDayAppointmentUIElement : ResizableMultiDayActivityUIElement
	{
		#region Private Members

		private bool isResizing = false;
		private ActivityDragInfo dragInfo;

		private System.Windows.Forms.AccessibleObject accessibleObject;

		#endregion // Private Members

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">The parent ui element.</param>
		public SingleDayAppointmentUIElement( UIElement parent )
			: base( parent )
		{ }


		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">The parent ui element.</param>
		/// <param name="appointment">Appointment for the new ui element.</param>
        public SingleDayAppointmentUIElement(UIElement parent, Appointment appointment)
            : base(parent)
        {
            this.PrimaryContext = appointment;
            this.dragInfo = new ActivityDragInfo(this.Control as UltraMonthViewSingleBase);
        }

        #endregion // Constructor

        #region SelectableItem

		//----------------------------------------------------------------------------
        /// <summary>
        /// Returns the <see cref="Infragistics.Shared.ISelectableItem"/> that is associated with the UIElement.
        /// </summary>
        override public Infragistics.Shared.ISelectableItem SelectableItem
        {
            get { return this.Appointment; }
        }

		#endregion // SelectableItem

		#region Appointment

		/// <summary>
		/// Returns the <see cref="Infragistics.Win.UltraWinSchedule.Appointment"/> that the <see cref="SingleDayAppointmentUIElement"/> is displaying information for.
		/// </summary>
		public UltraWinSchedule.Appointment Appointment
		{
			get
			{
				return (UltraWinSchedule.Appointment)this.PrimaryContext;
			}
		}

		#endregion // Appointment

		#region BorderStyle

		//----------------------------------------------------------------------------
		/// <summary>
		/// BorderStyle override.  Daya/WeekUIElements should have a 1 pixel solid border.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.Solid;
			}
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
			// The old collection is kept so the existing subject element can be pulled out and
			// reused. Setting the field to null makes ChildElements build a new collection.
			UIElementsCollection oldElements = this.ChildElements;

			if ( null != this.childElementsCollection )
			{
				this.childElementsCollection = null;
			}
			
			this.AddChildUIElements( oldElements );
		}

		#endregion // PositionChildElements
		
		#region InitAppearance

		/// <summary>
		/// Method to resolve the appearance for the child element.
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			UltraMonthViewSingleBase monthView = (UltraMonthViewSingleBase)this.Control;
			monthView.ResolveAppointmentAppearance( this.Appointment, ref appearance, ref requestedProps );
		}

		#endregion //InitAppearance

		#region Adjustable
		/// <summary>
		/// Gets a value indicating whether the area under the mouse is an area that can 
		/// be resized.
		/// </summary>
		/// <remarks>
		/// Overridden. Used to determine whether to change the mouse cursor to the resize 
		/// cursor and to determine whether to begin resizing in response to dragging.
		/// </remarks>
		public override bool Adjustable
		{
			get
			{
				UltraMonthViewSingleBase monthView = (UltraMonthViewSingleBase)this.Control;					
				// Only unlocked all-day appointments can be stretched across days.
				if ( this.Appointment.LockedResolved || !this.Appointment.AllDayEvent )
				{
					return false;
				}

				// The mouse position computed here does not change the result; any unlocked
				// all-day appointment is reported as adjustable over its whole area.
				Point point = Cursor.Position;
				point = monthView.PointToClient( point );

                return true;
			}
		}
		#endregion Adjustable

		#region ShouldDisplayTooltip

		/// <summary>
		/// Returns true if a tooltip should be shown for the appointment because its contents
		/// are not fully visible.
		/// </summary>
		internal bool ShouldDisplayTooltip
		{
			get
			{
				// No tooltip is shown while any mouse button is down, such as during a drag or
				// resize.
				if ( System.Windows.Forms.Control.MouseButtons != MouseButtons.None )
					return false;

				UltraMonthViewSingleBase monthViewSingle = this.Control as UltraMonthViewSingleBase;
				if ( !monthViewSingle.ShouldDisplayAppointmentTooltips )
					return false;

				if ( !Utilities.IsControlOnActiveForm( monthViewSingle ) )
					return false;

				// All-day appointments never get a tooltip, whatever their text.
				if ( this.Appointment.AllDayEvent )
					return false;

				if ( monthViewSingle.IsInEditMode )
					return false;

				if ( monthViewSingle.isDraggingActivity )
					return false;

				EmbeddableUIElementBase embeddableElement = this.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
				// A missing subject editor element, or one whose text is cut off, is enough to
				// show the tooltip.
				if ( null == embeddableElement || !embeddableElement.IsDataFullyVisible )
					return true;

				SingleDayAppointmentTimeRangeUIElement timeRangeElement = this.GetDescendant( typeof( SingleDayAppointmentTimeRangeUIElement ) ) as SingleDayAppointmentTimeRangeUIElement;
				// The time range element's own flag decides only after the subject is known to be
				// fully visible; a missing time range element also means a tooltip.
				if ( null == timeRangeElement || timeRangeElement.NeedsTooltip )
					return true;

				return false;
			}
		}

		#endregion // ShouldDisplayTooltip

		#region AddChildUIElements

		private void AddChildUIElements( UIElementsCollection oldElements )
		{
			Rectangle borderedRect = this.RectInsideBorders;

			bool needsTimeRangeUIElement = this.ShouldTimeRangeUIElementBeDrawn();
			
			if ( needsTimeRangeUIElement )
			{
				SingleDayAppointmentTimeRangeUIElement timeRangeUIElement = new SingleDayAppointmentTimeRangeUIElement( this );

				UltraMonthViewSingleBase monthViewSingle = this.Control as UltraMonthViewSingleBase;
				// if not entire string, then try start time
				string startTime = string.Empty;
				string endTime = string.Empty;
				string displayString = this.GetTimeRangeDisplayString( false, out startTime, out endTime );
				int displayStringWidth = (int)Math.Ceiling((double)monthViewSingle.MeasureString(displayString, this).Width);
				timeRangeUIElement.Rect = new Rectangle( borderedRect.Left, borderedRect.Top, displayStringWidth, borderedRect.Height );
				// When the inner width is at most twice the full range text width, the time range
				// is shrunk to the start time's width. For example, a 60-pixel range in a
				// 100-pixel appointment leaves only the start time.
				if ( borderedRect.Width <= ( displayStringWidth * 2 ) )
				{
					int startTimeWidth = (int)Math.Ceiling( (double)monthViewSingle.MeasureString( startTime, this ).Width );
					Rectangle temp = timeRangeUIElement.Rect;
					temp.Width = startTimeWidth;
					timeRangeUIElement.Rect = temp;
				}

				this.ChildElements.Add( timeRangeUIElement );
			
				SingleDayAppointmentSubjectUIElement subjectUIElement = 
					this.GetSingleDayAppointmentSubjectUIElement( oldElements );

				// The subject fills whatever width the time range leaves, starting right after it.
				subjectUIElement.Rect = new Rectangle( borderedRect.Left + timeRangeUIElement.Rect.Width,
					borderedRect.Top, 
					borderedRect.Width - timeRangeUIElement.Rect.Width,
					borderedRect.Height);
			
				this.ChildElements.Add( subjectUIElement );
			}
			else
			{
				SingleDayAppointmentSubjectUIElement subjectUIElement = this.GetSingleDayAppointmentSubjectUIElement( oldElements );
				subjectUIElement.Rect = borderedRect;
				this.ChildElements.Add( subjectUIElement );
			}
		}

		private bool ShouldTimeRangeUIElementBeDrawn()
		{
			// If the appointment is an all day event, we don't need to draw the time range element
			if (this.Appointment.AllDayEvent)
			{
				return false;
			}

			// only draw time range if TimeDisplayStyle isn't none
			UltraMonthViewSingleBase monthViewSingle = (UltraMonthViewSingleBase)this.Control;
			if ( TimeDisplayStyleEnum.None == monthViewSingle.TimeDisplayStyle )
				return false;

			Rectangle borderedRect = this.RectInsideBorders;
			if ( monthViewSingle.TimeDisplayStyle != TimeDisplayStyleEnum.Clock )
			{
				// A sample start time with its AM/PM designator is measured; the range is drawn
				// only if the appointment is more than twice that wide.
				string displayString = monthViewSingle.GetTimeWithAMPMDesignator( this.Appointment.StartDateTime, true );
				int displayStringWidth = (int)Math.Ceiling((double)monthViewSingle.MeasureString(displayString, this).Width);
				if ( borderedRect.Width > displayStringWidth * 2 )
				{
					return true;
				}
			}
			else
			{
				// In clock mode, the appointment must be wider than two clock images plus one
				// pixel.
				if ( borderedRect.Width > (monthViewSingle.GetClockImageSizeConst( ) * 2 ) + 1 )
				{
					return true;
				}
			}
			
			return false;
		}
		
		private SingleDayAppointmentSubjectUIElement GetSingleDayAppointmentSubjectUIElement( UIElementsCollection oldElements )
		{
			SingleDayAppointmentSubjectUIElement subjectUIElement;
			// An existing subject element is reused from the previous layout, so it keeps its
			// state; a new one is created only when none is found.
			subjectUIElement = UIElement.ExtractExistingElement( oldElements, typeof( SingleDayAppointmentSubjectUIElement ), true, null ) as SingleDayAppointmentSubjectUIElement;

			if ( null != subjectUIElement )
				return subjectUIElement;

			return new SingleDayAppointmentSubjectUIElement( this );
		}
		#endregion // AddChildUIElements

		#region Time Range methods

		internal string GetTimeRangeDisplayString( bool forceIncludeEndTime )
		{
			string startTime = string.Empty;
			string endTime = string.Empty;
			return this.GetTimeRangeDisplayString( forceIncludeEndTime, out startTime, out endTime );
		}

		internal string GetTimeRangeDisplayString( bool forceIncludeEndTime, out string startTime, out string endTime )
		{
			startTime = endTime = string.Empty;

			UltraMonthViewSingleBase monthViewSingle = (UltraMonthViewSingleBase)this.Control;

			TimeDisplayStyleEnum timeDisplayStyle = monthViewSingle.TimeDisplayStyle;
			Appointment appointment = this.Appointment;

			DateTime appointmentStart = appointment.StartDateTime;
			DateTime appointmentEnd = appointment.EndDateTime;

			string amDesignator = string.Empty;
			string pmDesignator = string.Empty;

			String resultFormatString = String.Empty;
			switch ( timeDisplayStyle )
			{
				case TimeDisplayStyleEnum.Clock:
				case TimeDisplayStyleEnum.None:
					// Clock and None styles never produce text, so callers measure an empty string
					// for them.
					return string.Empty;
					
				case TimeDisplayStyleEnum.Time12Hour:
					resultFormatString = @"h:mm";
					amDesignator = DateTimeFormatInfo.CurrentInfo.AMDesignator;
					pmDesignator = DateTimeFormatInfo.CurrentInfo.PMDesignator;
					break;

				case TimeDisplayStyleEnum.Time24Hour:
					resultFormatString = @"H:mm";
					break;

				case TimeDisplayStyleEnum.UseSystemSetting:
					resultFormatString = AppointmentDialog.TimeFormatString;
					break;
			}
					
			// An unrecognised style leaves the format string empty, which also yields an empty
			// result.
			if (resultFormatString.Length == 0)
				return string.Empty;
					
					
			StringBuilder stringBuilder = new StringBuilder(32);
			stringBuilder.Append(appointmentStart.ToString(resultFormatString, System.Globalization.CultureInfo.CurrentCulture));
			// The designator is picked from the hour in 24-hour terms. For the 24-hour and system
			// styles both designators are empty, so nothing is appended.
			stringBuilder.Append((appointmentStart.Hour < 12) ? amDesignator : pmDesignator);
			startTime = stringBuilder.ToString();
			// The time is lower-cased and stripped of spaces. For example, "1:30 PM" becomes
			// "1:30pm".
			startTime = startTime.ToLower();
			startTime = startTime.Replace( " ", string.Empty );

			stringBuilder.Remove(0, stringBuilder.Length);
			stringBuilder.Append(appointmentEnd.ToString(resultFormatString, System.Globalization.CultureInfo.CurrentCulture));
			stringBuilder.Append((appointmentEnd.Hour < 12) ? amDesignator : pmDesignator);
			endTime = stringBuilder.ToString();
			endTime = endTime.ToLower();
			endTime = endTime.Replace( " ", string.Empty );

			stringBuilder.Remove(0, stringBuilder.Length);
			stringBuilder.Append(startTime);

			// The end time is appended after "-" when the caller forces it or the control shows
			// end times, as in "9:00am-10:30am".
			bool includeEnd = (forceIncludeEndTime || monthViewSingle.AppointmentEndTimeVisible);
			if ( includeEnd )
			{
				stringBuilder.Append( @"-" );
				stringBuilder.Append( endTime );
			}
					
			return stringBuilder.ToString();
		}
		
		#endregion // Time Range methods

		#region GetEditControlRect
		internal Rectangle GetEditControlRect( )
		{
			UltraMonthViewSingleBase monthViewSingle = (UltraMonthViewSingleBase)this.Control;
			int editLeft;
			// The editor starts at the subject element's left edge plus the default padding when a
			// subject element is present; otherwise it starts at this element's left edge plus the
			// padding.
			editLeft = this.Rect.Left + monthViewSingle.GetDefaultPaddingConst( );		

			for ( int i = 0; i < this.ChildElements.Count; i++ )
			{
				if ( this.ChildElements[ i ] is SingleDayAppointmentSubjectUIElement )
				{
					SingleDayAppointmentSubjectUIElement subElem = (SingleDayAppointmentSubjectUIElement)this.ChildElements[ i ];
					editLeft = subElem.Rect.Left + monthViewSingle.GetDefaultPaddingConst( );
					break;
				}
			}

			// The editor is inset by 2 pixels at the top and bottom, so its height is 4 pixels
			// less than the appointment's.
			int editTop = this.Rect.Top + 2;
			int editHeight = this.Rect.Height - 4;
			int editWidth;			
			editWidth = this.RectInsideBorders.Right - editLeft;
			
			return new Rectangle( editLeft, editTop, editWidth, editHeight );
		}
		#endregion //GetEditControlRect

		#region OnMouseDown

		//----------------------------------------------------------------------------
		/// <summary>
		/// Handles a mouse down event over the object.
		/// </summary>
		/// <param name="args">The event arguments describing the event.</param>
		/// <param name="adjustableArea">Indicates whether the user pressed the left button down over an area that is adjustable or not.</param>
		/// <param name="captureMouseForElement">An element association with a capture for an element. May be null.</param>
		/// <returns>True to have the calling UIElement capture the mouse.</returns>	
		///<remarks>
		///<p class="note"><b>Note: </b>This method should be overridden if the UIElement <see cref="UIElement.Enabled"/> property is set to True.</p>
		///</remarks>
		protected override bool OnMouseDown(System.Windows.Forms.MouseEventArgs args, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			UltraMonthViewSingleBase monthView = this.Control as UltraMonthViewSingleBase;

			// An open editor on this appointment is committed before a resize starts. If it stays
			// in edit mode because validation failed, the drag is refused.
			if (adjustableArea && monthView != null && monthView.EditorInfoProvider.IsActivityInEditMode(this.Appointment ))
			{
				// stop editing - store changes
				monthView.EditorInfoProvider.ExitEditMode(false, true);
				// if it's still in edit mode, subeditor value checking failed - don't drag
				if ( monthView.EditorInfoProvider.IsInEditMode )
				{
					return false;
				}
			}

			if (args.Button == MouseButtons.Left)
			{
				if (adjustableArea)
				{
					captureMouseForElement = this;

					this.isResizing = true;

					DateTime localStartDate = this.Appointment.StartDateTime.Date;

					// Prepare the dragging operation
					this.dragInfo.StartDragDate = localStartDate;
					this.dragInfo.LastDragDate = localStartDate;
					
					Point mouseIsHere = new Point(args.X, args.Y);
					// A press in the right adjustable area moves the end date; any other
					// adjustable press moves the start date.
					if (PointInRightAdjustableArea(mouseIsHere))
					{
						this.IsRightResize = true;
						this.IsLeftResize = false;
					}
					else
					{
						this.IsRightResize = false;
						this.IsLeftResize = true;
					}

					return true;
				}		
			}
			
			return base.OnMouseDown( args, adjustableArea, ref captureMouseForElement );
		}

		#endregion // OnMouseDown

		#region OnMouseMove

		//----------------------------------------------------------------------------
		/// <summary>
		/// Handles a mouse move event over the object.
		/// </summary>
		/// <param name="args">The event arguments describing the event.</param>
		protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs args)
		{
			if (this.isResizing)
			{
				UltraMonthViewSingleBase monthViewSingle  = (UltraMonthViewSingleBase)this.Control;
				DateTime date;
				if (monthViewSingle is UltraMonthViewSingle)
				{
					UltraMonthViewSingle monthView = (UltraMonthViewSingle)monthViewSingle;
					DayUIElement dayElem = monthView.GetDayUIElementFromPoint(args.X, args.Y);
					// Moves over points that are not a day cell are ignored, so the appointment
					// keeps its last valid dates.
					if (dayElem == null)
						return;
					date = dayElem.Date;
				}
				else
				{
					UltraWeekView weekView = (UltraWeekView)monthViewSingle;
                    Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement dayElem = weekView.GetDayUIElementFromPoint(args.X, args.Y);
					if (dayElem == null)
						return;
					date = dayElem.Date;
				}
				// If this month view instance is part of grouping and shows separate
				// calendars, then don't resize across calendar/owner groups.
				// 
				if ( monthViewSingle.IsAppointmentGroupingInEffect )
				{
					Owner owner = monthViewSingle.GetOwnerFromPoint( args.X, args.Y );
					if ( null != owner && owner != this.Appointment.Owner )
						return;
				}

				if (monthViewSingle.RemoveTime(date) != this.dragInfo.LastDragDate)
				{					
					if (this.IsRightResize)
					{
						// Only the date part changes; hour, minute and second are kept.
						// Milliseconds are dropped.
						this.Appointment.EndDateTime = new DateTime(date.Year, date.Month, date.Day, this.Appointment.EndDateTime.Hour, this.Appointment.EndDateTime.Minute, this.Appointment.EndDateTime.Second);
					}
					else
					{
						this.Appointment.StartDateTime = new DateTime(date.Year, date.Month, date.Day, this.Appointment.StartDateTime.Hour, this.Appointment.StartDateTime.Minute, this.Appointment.StartDateTime.Second);
					}

					// re-position
					monthViewSingle.GetControlUIElement().DirtyChildElements(true);

					this.dragInfo.LastDragDate = date.Date;
				}
			}
		}

		#endregion // OnMouseMove

		#region OnMouseUp

		//----------------------------------------------------------------------------
		/// <summary>
		/// Handles a mouse up event over the object.
		/// </summary>
		/// <param name="args">The event arguments describing the event.</param>
		/// <returns>Boolean. True if capture is to be released.</returns>
		protected override bool OnMouseUp(System.Windows.Forms.MouseEventArgs args)
		{
			// For these adjustable areas, they will turn us off, but the container UIElement will never release us.  
			// This is where that is done.
			if (this.isResizing)
			{
				// This element took capture on mouse down, so it must end the resize itself;
				// returning true releases the capture.
				this.isResizing = false;

				return true;
			}			
			return base.OnMouseUp( args );
		}
		#endregion // OnMouseUp

		#region SingleDayAppointmentAccessibleObject

		#region IsAccessibleElement

		/// <summary>
		/// Returns true.
		/// </summary>
		public override bool IsAccessibleElement
		{
			get
			{
				return true;
			}
		}

		#endregion // IsAccessibleElement

		#region AccessibilityInstance

		/// <summary>
		/// Returns instance of <see cref="SingleDayAppointmentAccessibleObject"/>. 
		/// </summary>
		public override System.Windows.Forms.AccessibleObject AccessibilityInstance
		{
			get
			{
				if ( null == this.accessibleObject )
				{
					// A month view builds its own accessible object; other hosts, such as the week
					// view, fall back to the nested wrapper class.
					UltraMonthViewSingle monthView = this.Control as UltraMonthViewSingle;
					if ( null != monthView )
						this.accessibleObject = monthView.CreateAccessibilityInstance( this );
					else
						this.accessibleObject = new SingleDayAppointmentAccessibleObject( this ).AccessibleObject;
				}

				return this.accessibleObject;
			}
		}

		#endregion // AccessibilityInstance

		#region SingleDayAppointmentAccessibleObject Class

		/// <summary>
		/// Accessible object class that wraps around a <see cref="SingleDayAppointmentUIElement"/>.
		/// </summary>
		public class SingleDayAppointmentAccessibleObject : AccessibleObjectWrapper
		{
			#region Private Variables

			private SingleDayAppointmentUIElement singleDayAppointmentUIElement;

			#endregion // Private Variables

			#region Constructor

			/// <summary>
			/// Initializes a new SingleDayAppointmentAccessibleObject
			/// </summary>
			/// <param name="singleDayAppointmentUIElement"><see cref="SingleDayAppointmentUIElement"/> that this accessible object wraps around.</param>
			public SingleDayAppointmentAccessibleObject( SingleDayAppointmentUIElement singleDayAppointmentUIElement )
			{
				if ( null == singleDayAppointmentUIElement )
					throw new ArgumentNullException( "singleDayAppointmentUIElement" );

				this.singleDayAppointmentUIElement = singleDayAppointmentUIElement;
			}

			#endregion // Constructor

			#region Bounds

			/// <summary>
			/// <see cref="AccessibleObject.Bounds"/>
			/// </summary>
			public override Rectangle Bounds
			{
				get
				{
					Control control = this.singleDayAppointmentUIElement.Control;
					if ( null == control || !control.IsHandleCreated )
						return Rectangle.Empty;

					// ClipRect is used so that only the visible part of the appointment is
					// reported, converted to screen coordinates.
					return control.RectangleToScreen( this.singleDayAppointmentUIElement.ClipRect );
				}
			}

			#endregion // Bounds

			#region GetChild

			/// <summary>
			/// <see cref="AccessibleObject.GetChild"/>
			/// </summary>
			public override AccessibleObject GetChild( int index )
			{
				switch ( index )
				{
					case 0:
						return this.singleDayAppointmentUIElement.EditorAccessibilityObject;
				}

				return null;
			}

			#endregion // GetChild

			#region GetChildCount

			/// <summary>
			/// <see cref="AccessibleObject.GetChildCount"/>
			/// </summary>
			public override int GetChildCount()
			{
				// The only possible child is the in-place editor's accessible object, present only
				// while this appointment is being edited.
				return null != this.singleDayAppointmentUIElement.EditorAccessibilityObject ? 1 : 0;
			}

			#endregion // GetChildCount

			#region GetMarshallingControl

			/// <summary>
			/// Override of base method which returns the control that maps to the wrapped UIElement.
			/// </summary>
			protected override Control GetMarshallingControl()
			{
				return this.singleDayAppointmentUIElement.Control;
			}

			#endregion // GetMarshallingControl

			#region GetSelected

			/// <summary>
			/// <see cref="AccessibleObject.GetSelected"/>
			/// </summary>
			public override AccessibleObject GetSelected()
			{
				return ( this.State & AccessibleStates.Selected ) != AccessibleStates.Selected ? null : this.AccessibleObject;
			}

			#endregion // GetSelected

			#region Name

			/// <summary>
			/// <see cref="AccessibleObject.Name"/>
			/// </summary>
			public override String Name
			{
				get
				{
					string name = base.Name;

					// A name set explicitly takes precedence over the generated subject-and-times
					// text.
					if ( null != name && name.Length > 0 )
						return name;

					// Name is in the form of:
					// Appointment: <subject>
					// From <StartTime> to <EndTime>
					//
					StringBuilder sb = new StringBuilder( );
					sb.Append( "Appointment: " );
					sb.Append( this.singleDayAppointmentUIElement.Appointment.Subject );
					sb.Append( Environment.NewLine );
					sb.Append( "From " );
					sb.Append( this.singleDayAppointmentUIElement.Appointment.StartDateTime.ToShortTimeString( ) );
					sb.Append( " to " );
					sb.Append( this.singleDayAppointmentUIElement.Appointment.EndDateTime.ToShortTimeString( ) );

					return sb.ToString( );
				}

				set
				{
					base.Name = value;
				}
			}

			#endregion // AccessibilityName

			#region Navigate

			/// <summary>
			/// <see cref="AccessibleObject.Navigate"/>
			/// </summary>
			public override AccessibleObject Navigate(AccessibleNavigation navdir)
			{
				DayUIElement dayElement = this.singleDayAppointmentUIElement.GetAncestor( typeof( DayUIElement ) ) as DayUIElement;
				if ( null == dayElement )
					return null;

				// The day cell handles moving between activities; the base class handles
				// directions it does not resolve.
				AccessibleObject ret = dayElement.NavigateActivities( singleDayAppointmentUIElement, navdir );
				if ( null != ret )
					return ret;

				return base.Navigate( navdir );
			}

			#endregion // Navigate

			#region Role

			/// <summary>
			/// Returns <see cref="AccessibleRole.Text"/>.
			/// </summary>
			public override AccessibleRole Role
			{
				get
				{
					return AccessibleRole.Text;
				}
			}

			#endregion // Role

			#region Select

			/// <summary>
			/// <see cref="AccessibleObject.Select"/>
			/// </summary>
			public override void Select(AccessibleSelection flags)
			{
				ISelectionManager selectionManager = this.singleDayAppointmentUIElement.Control as ISelectionManager;

				if ( null == selectionManager )
					return;
			}

			#endregion // Select

			#region State

			/// <summary>
			/// <see cref="AccessibleObject.State"/>
			/// </summary>
			public override AccessibleStates State
			{
				get
				{
					Appointment appointment = this.singleDayAppointmentUIElement.Appointment;
					AccessibleStates state = AccessibleStates.None;

					UltraMonthViewSingleBase monthViewSingle = this.singleDayAppointmentUIElement.Control as UltraMonthViewSingleBase;
					if ( null == monthViewSingle )
						return state;

					// Disabled takes precedence over invisible, and neither state is marked
					// selectable or focusable.
					if ( !monthViewSingle.Enabled )
					{
						state |= AccessibleStates.Unavailable;
					}
		            else if ( !monthViewSingle.Visible || !appointment.VisibleResolved )
		            {
		                state |= AccessibleStates.Invisible;
		            }
					else
					{
						state |= AccessibleStates.Selectable;
						state |= AccessibleStates.Focusable;
						
						if ( appointment.Selected )
							state |= AccessibleStates.Selected;

                        IEmbeddableEditorOwner embeddableEditorOwner = this.singleDayAppointmentUIElement.Control as IEmbeddableEditorOwner;
                        if (null != embeddableEditorOwner && embeddableEditorOwner.IsActivityInEditMode(this.singleDayAppointmentUIElement.Appointment))
		                    state |= AccessibleStates.Focused;                        
					}

					// An empty Bounds, because the handle is not yet created, is reported as
					// offscreen in every branch.
					if ( this.Bounds.IsEmpty )
						state |= AccessibleStates.Offscreen;

					return state;
				}
			}

			#endregion // State

			#region Value

			/// <summary>
			/// <see cref="AccessibleObject.Value"/>
			/// </summary>
			public override string Value
			{
				get
				{
					return this.singleDayAppointmentUIElement.Appointment.Subject;
				}

				set
				{
					this.singleDayAppointmentUIElement.Appointment.Subject = value;
				}
			}

			#endregion // Value
		}

		#endregion // SingleDayAppointmentAccessibleObject Class

		#endregion // SingleDayAppointmentAccessibleObject




		#region EditorAccessibilityObject

		/// <summary>
		/// Returns the editor accessibility object if the month view is in edit mode and the edited
		/// editor has an accessibility object otherwise null.
		/// </summary>
		internal System.Windows.Forms.AccessibleObject EditorAccessibilityObject
		{
			get
			{
				UltraMonthViewSingle mv = this.Control as UltraMonthViewSingle;
				if ( null == mv )
					return null;

				if ( !mv.EditorInfoProvider.IsActivityInEditMode( this.Appointment ) )
					return null;

				EmbeddableEditorBase editorBase = mv.EditorInfoProvider.GetEditor( this.Appointment );

				// The editor's accessible object is created with this appointment's accessible
				// object as its parent.
				return null != editorBase ?
					editorBase.CreateAccessibilityInstance( this.AccessibilityInstance, (EmbeddableEditorOwnerBase)mv.EmbeddableEditorOwner, this.Appointment )
					: null;
			}
		}

		#endregion // EditorAccessibilityObject

		#region UIRole

		/// <summary>
		/// Returns the ui role for an appointment.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				UltraScheduleControlBase calendarControl = this.Control as UltraScheduleControlBase;
				UltraScheduleControlRoleBase roleObj = null != calendarControl ? calendarControl.ScheduleControlRole : null;

				ScheduleControlBaseApplicationStylingRole role =
					this.Appointment.AllDayEvent
					? ScheduleControlBaseApplicationStylingRole.AllDayAppointment
					: ScheduleControlBaseApplicationStylingRole.Appointment;

				// calendarControl and roleObj are null when the control is not a schedule control,
				// so GetRole is called on null in that case.
				return roleObj.GetRole( role );
			}
		}

		#endregion // UIRole
	}

	#endregion // SingleDayAppointmentUIElement
}
