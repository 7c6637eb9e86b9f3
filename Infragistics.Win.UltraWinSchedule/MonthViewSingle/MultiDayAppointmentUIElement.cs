using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinSchedule.WeekView;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// A UIElement used to display multi-day appointments.
	/// </summary>
	public class MultiDayAppointmentUIElement :	ResizableMultiDayActivityUIElement
	{
		/// <summary>
		/// When false, the appointment goes on past this element's left edge, so the left border
		/// and the left resize are both turned off.
		/// </summary>
		private bool hasStartDate;
		private bool hasEndDate;
		private bool isResizing;
		private ActivityDragInfo dragInfo;

		/// <summary>
		/// The first date this element covers. The accessibility index counts days from here.
		/// </summary>
		internal DateTime startDate;

		/// <summary>
		/// Sets the size of the accessible object array, so it must be at least the number of
		/// visible days covered.
		/// </summary>
		internal int daysSpanned;

		#region MultiDayAppointmentUIElement

		private System.Windows.Forms.AccessibleObject[] partialMultiDayAppointmentAccessibleObjects = null;

		#endregion // MultiDayAppointmentUIElement

		#region Constructors

		/// <summary>
		/// Creates a new instance of MultiDayAppointmentUIElement.
		/// </summary>
		/// <param name="parent">The parent UIElement.</param>
		/// <param name="appointment">The appointment to be displayed.</param>
		public MultiDayAppointmentUIElement( UIElement parent, Appointment appointment, bool hasStartDate, bool hasEndDate ) 
			: base( parent )
		{
			this.Initialize(appointment, hasStartDate, hasEndDate);
		}

		/// <summary>
		/// Initializes the element with the appointment and the start/end date flags.
		/// </summary>
		public void Initialize(Appointment appointment, bool hasStartDate, bool hasEndDate)
		{
			this.PrimaryContext      = appointment;

			this.hasStartDate        = hasStartDate;
			this.hasEndDate          = hasEndDate;
			// A new drag state is made on every Initialize, so an element reused for another
			// appointment drops any old drag dates.
			this.dragInfo            = new ActivityDragInfo(this.Control as UltraMonthViewSingleBase);
		}

		#region SelectableItem
		
		public override Infragistics.Shared.ISelectableItem SelectableItem
		{
			get
			{
				return this.Appointment;
			}
		}
		#endregion // SelectableItem
		#endregion // Constructors

		#region Properties

		#region Public Appointment Properties		

		/// <summary>
		/// Returns the appointment that the MultiDayAppointmentUIElement represents.
		/// </summary>
		public Appointment Appointment
		{
			get
			{
				return (Appointment) this.PrimaryContext;
			}
		}

		/// <summary>
		/// Whether or not the activity has an activity starting on its start date.
		/// </summary>
		public bool HasStartDate
		{
			get
			{
				return this.hasStartDate;
			}
			set
			{
				this.hasStartDate = value;
			}
		}

		/// <summary>
		/// Whether or not the activity has an activity ending on its end date.
		/// </summary>
		public bool HasEndDate
		{
			get
			{
				return this.hasEndDate;
			}
			set
			{
				this.hasEndDate = value;
			}
		}

		/// <summary>
		/// Gets the borderside for the UIElement.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				Border3DSide borderside = (Border3DSide) 0;

				//Set all borders - some of the borders
				//may have been overwritten because we
				//may have no start and/or no end dates.
				borderside = Border3DSide.All;
				if ( this.HasStartDate == false )
				{
					//Remove the back border - meaning the left.
					borderside &= ~Border3DSide.Left;
				}
				if ( this.HasEndDate == false )
				{
					//Remove the rightside border.
					borderside &= ~Border3DSide.Right;
				}

	
				return borderside;
			}
		}

		/// <summary>
		/// Gets the border style for the UIElement.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.Solid;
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



		#endregion // Public Appointment Properties		
	
		#endregion // Properties	

		#region Methods
		#region Protected Methods
		#region PositionChildElements

		/// <summary>
		/// Position the child elements.
		/// </summary>
		protected override void PositionChildElements( )
		{
            // The old children are detached but passed on, so the subject element can be found and
            // reused rather than rebuilt.
            UIElementsCollection newChildren = this.childElementsCollection;
            if ( this.childElementsCollection != null )
                this.childElementsCollection = null;

            AddChildUIElements( newChildren );
		}

		#endregion // PositionChildElements

		#region InitAppearance

		/// <summary>
		/// merges in the appearance for the activity
		/// </summary>
		/// <param name="appearance">the AppearanceData to merge the data into</param>
		/// <param name="requestedProps">indicates which properties to merge the data in for</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
            UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;
            control.ResolveAppointmentAppearance( this.Appointment, ref appearance, ref requestedProps );
		}

		#endregion // InitAppearance

		#region Adjustable

		/// <summary>
		/// Returns whether or not the UIElement is currently showing the adjstable cursor.
		/// </summary>
		public override bool Adjustable
		{
			get
			{
				UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;				

				// A locked appointment is never adjustable, even if the cursor is on an edge.
				if ( this.Appointment.LockedResolved )
				{
					return false;
				}

				//If there is only one date, the appointment may not be adjustable.
				if ( ! this.hasStartDate && ! this.hasEndDate )
				{
					return false;
				}

				//Get the cursor position
				Point point = Cursor.Position;
				// Cursor.Position is in screen coordinates, but the hit tests use client
				// coordinates of the control.
				point = control.PointToClient( point );

				//If the cursor is on the left margin of the activity,
				//we can only resize if the acitivty has a start date.
				if ( this.PointInLeftAdjustableArea( point ) )
				{
					//No start date even though the point is in the left margin,
					//so we are not resizing.
					if ( ! this.HasStartDate )
						return false;
				}

				//If the cursor is on the right margin of the activity,
				//we can only resize if the acitivty has a end date.
				if ( this.PointInRightAdjustableArea( point ) )
				{
					//No end date even though the point is in the right margin,
					//so we are not resizing.
					if ( ! this.HasEndDate )
						return false;
				}

				//Otherwise we are resizing.
				return true;
			}
		}

		#endregion // Adjustable

		#endregion // Protected Methods
		#region Private Methods

		#region Mouse Event Overrides -- OnMouseDown/OnMouseUp/OnMouseMove

		/// <summary>
		/// Mouse down.
		/// </summary>
		/// <param name="args">The origianal MouseEventArgs Parameter.</param>
		/// <param name="adjustableArea">Boolean that represents whether or not the
		/// mouse is in the adjustable area.</param>
		/// <param name="captureMouseForElement">Out Parameter -- gets passed to the
		/// base class.</param>
		protected override bool OnMouseDown( MouseEventArgs args, bool adjustableArea,
			ref UIElement captureMouseForElement )
		{
			#region Handle Appointment in Edit Mode
			
			UltraMonthViewSingleBase control = this.Control as UltraMonthViewSingleBase;
			// Before a resize, the appointment's editor is closed and its changes kept. If it
			// stays open, the mouse down is eaten.
			if (control != null &&  adjustableArea && control.EditorInfoProvider.IsActivityInEditMode(this.Appointment) )                       
			{
				
				control.EditorInfoProvider.ExitEditMode(false, true); 
			
				if (control.EditorInfoProvider.IsInEditMode)
					return false;
			}

			#endregion Handle Appointment in Edit Mode

			if ( args.Button == MouseButtons.Left )
			{
				if ( adjustableArea )
				{						
					UltraMonthViewSingleBase dmsScheduleControl = (UltraMonthViewSingleBase)this.Control;

					#region Handle Appointment in Edit Mode

					// This repeats the check above for the same element, so it only matters if the
					// first exit leaves the editor in another state.
					if (dmsScheduleControl.EditorInfoProvider.IsActivityInEditMode(this.Appointment) )                      
					{
						
						dmsScheduleControl.EditorInfoProvider.ExitEditMode(false, true); 
			
						if (dmsScheduleControl.EditorInfoProvider.IsInEditMode)
							return false;
					}

					#endregion Handle Appointment in Edit Mode

					//First check the original parent.
					DateTime mouseDownDate;
					//Now let's see which instance we are deal with.
					if ( dmsScheduleControl is UltraMonthViewSingle )
					{
						UltraMonthViewSingle scheduleControl =(UltraMonthViewSingle)dmsScheduleControl;

						DayUIElement dayUIElement = scheduleControl.GetDayUIElementFromPoint( args.X, args.Y );
						// A press outside any day still returns true, but no resize begins.
						if ( dayUIElement == null )
							return true;
							
						mouseDownDate = dayUIElement.Date;
					}
					else
					{
						//We are dealing with instance of UltraWeekView
						Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement dayUIElement = 
							this.Parent as Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement;

						if ( dayUIElement == null )
							return true;
							
						mouseDownDate = dayUIElement.Date;
					}
					//Check Left or right

	                
					Point screenPoint = new Point( args.X, args.Y );

					// Anything that is not on the right edge counts as a left resize, including a
					// point that is on neither edge.
					if ( this.PointInRightAdjustableArea( screenPoint ) )
					{
						//We have right-resize						
						this.IsRightResize = true;
						this.IsLeftResize = false;
					}
					else
					{
						//We have left-resize.
						this.IsRightResize = false;
						this.IsLeftResize = true;
					}

					// The mouse is captured, so move and up events keep reaching this element when
					// the pointer leaves it.
					captureMouseForElement = this;
					this.isResizing = true;																	

					this.dragInfo.StartDragDate = mouseDownDate;
					this.dragInfo.LastDragDate = mouseDownDate;

					Appointment appointment = this.Appointment;
					this.dragInfo.StartDateTime = appointment.StartDateTime;
					this.dragInfo.EndDateTime = appointment.EndDateTime;

					return true;
				}

			}

			return base.OnMouseDown(args, adjustableArea, ref captureMouseForElement);
		}
		
		/// <summary>
		/// Mouse move for the MultiDayAppointmentUIElement.  Notifies the underlying
		/// control that a resize has occured as well as setup already-resized elements.
		/// </summary>
		/// <param name="args">The original MouseEventArgs Parameter.</param>
		protected override void OnMouseMove(MouseEventArgs args)
		{		
			if ( this.isResizing )
			{				
				UltraMonthViewSingleBase dmsScheduleControl = (UltraMonthViewSingleBase)this.Control;
                DateTime mouseDownDate;

				//First check the original parent.
				//Now let's see which instance we are deal with.
				if ( dmsScheduleControl is UltraMonthViewSingle )
				{
					UltraMonthViewSingle scheduleControl =(UltraMonthViewSingle)dmsScheduleControl;

					DayUIElement dayUIElement = scheduleControl.GetDayUIElementFromPoint( args.X, args.Y );
					if ( dayUIElement == null )
						return;
							
					mouseDownDate = dayUIElement.Date;
				}
				else
				{
					//We are dealing with instance of UltraWeekView
					UltraWeekView ultraWeekView = (UltraWeekView)dmsScheduleControl;
                    Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement ultraWeekViewDayElement = ultraWeekView.GetDayUIElementFromPoint( args.X, args.Y );
                    
					if ( ultraWeekViewDayElement == null )
						return;
					
                    // .Date drops the time, so the value compares equal to LastDragDate's date
                    // until the pointer moves to another day.
                    mouseDownDate = ultraWeekViewDayElement.Date.Date;					
				}

				// Don't resize across the boundary of owners or resources.
				// For that retrieve the owner from the point.
				//
				if ( dmsScheduleControl.IsAppointmentGroupingInEffect )
				{
					Owner owner = dmsScheduleControl.GetOwnerFromPoint( args.X, args.Y );

					// A null owner means no owner was found at the point. Then the resize goes on;
					// only a different owner stops it.
					if ( null != owner && owner != this.Appointment.Owner )
						return;
				}
				
				//First make sure we have moved...
				DateTime mouseMovedDate = this.dragInfo.LastDragDate.Date;

				if ( mouseDownDate != mouseMovedDate )
				{
					//Delta is the difference between the mouse down date and now.
					TimeSpan deltaTimeSpan = mouseDownDate.Subtract( mouseMovedDate );
					Appointment appointment = this.Appointment;

					//Check to see which resize it is.
					Point point = new Point( args.X, args.Y );
					if ( this.IsRightResize )
					{	
						// Don't test if activity can fit into the new size.
						// Cause new end date could be valid.
						// Update the underlying object as the user moves the mouse.
						DateTime rightDate = appointment.EndDateTime;
						DateTime adjustDate = rightDate.Add( deltaTimeSpan );

						// Don't resize if null date is encountered in the range.						
						if ( dmsScheduleControl.CalendarInfo.DoesDateRangeIntersectWithAnyLogicalDay
							( appointment.StartDateTime, adjustDate ) )
						{
							appointment.EndDateTime = adjustDate;
						}
					}
					else
					{
						// Don't test if activity can fit into the new size.
						// Cause new start date could be valid.
						// Update the underlying object as the user moves the mouse.
						DateTime leftDate = appointment.StartDateTime;
						DateTime adjustDate = leftDate.Add( deltaTimeSpan );

						// Don't resize if null date is encountered in the range.
						if ( dmsScheduleControl.CalendarInfo.DoesDateRangeIntersectWithAnyLogicalDay
							( adjustDate, appointment.EndDateTime ) )
						{
							appointment.StartDateTime = adjustDate;
						}
					}

					// The whole control's layout is rebuilt, because the resized appointment can
					// now cross other days and rows.
					UIElement parentControlUIElement = dmsScheduleControl.GetControlUIElement( );
					parentControlUIElement.DirtyChildElements( );
					parentControlUIElement.VerifyChildElements( );

					//Update the lastDragDate on which the control is being dragged
					this.dragInfo.LastDragDate = dmsScheduleControl.RemoveTime( mouseDownDate );
				}
			}
		}


		/// <summary>
		/// Mouse up.
		/// </summary>
		/// <param name="args">The original MouseEventArgs parameter.</param>
		protected override bool OnMouseUp(MouseEventArgs args)
		{
			if ( this.isResizing )
			{				
				this.isResizing = false;
				// Returning true marks the mouse up as handled here, so the base class does not
				// treat the end of a resize as a click.
				return true;
			}

			return base.OnMouseUp (args);
		}

		#endregion // Mouse Event Overrides -- OnMouseDown/OnMouseUp/OnMouseMove

		#region AddChildUIElements
		/// <summary>
		/// Add the child UI Elements.
		/// </summary>
		private void AddChildUIElements( UIElementsCollection oldElements )
		{
			UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;

            // The subject element is taken from the old children so that it keeps its state; a new
            // one is made only if none is found.
            MultiDayAppointmentSubjectUIElement existingSubjectElement = UIElement.ExtractExistingElement( oldElements, typeof(MultiDayAppointmentSubjectUIElement), true ) as MultiDayAppointmentSubjectUIElement;				

            if ( existingSubjectElement == null)
                existingSubjectElement = new MultiDayAppointmentSubjectUIElement( this );

			MultiDayAppointmentTimeUIElement appointmentStartTimeTextUIElement = null;
			MultiDayAppointmentTimeUIElement appointmentEndTimeTextUIElement = null;

			//Create an element for Start Time and only if the start date
			//is displayed in the day.
			if ( this.Appointment.AllDayEvent == false
				 && this.HasStartDate == true
				 && control.TimeDisplayStyle != TimeDisplayStyleEnum.None )
			{
				appointmentStartTimeTextUIElement = 
					new MultiDayAppointmentTimeUIElement(this, true);
			}

			//Create an element for End Time and only if the End date
			//is displayed in the day.
			if ( control.TimeDisplayStyle != TimeDisplayStyleEnum.None 
				 && control.AppointmentEndTimeVisible 
				 && this.Appointment.AllDayEvent == false 
				 && this.HasEndDate == true )
			{
				appointmentEndTimeTextUIElement = 
					new MultiDayAppointmentTimeUIElement(this, false);
			}
	

			Rectangle subjectRect = this.RectInsideBorders;
			int subjectRectLeft = subjectRect.Left;
			int subjectRectRight = subjectRect.Right;

			if ( appointmentStartTimeTextUIElement != null )
			{
				this.ChildElements.Add( appointmentStartTimeTextUIElement );				
				// The subject goes between the time elements, so a time element must be added and
				// placed before the subject's rectangle is worked out.
				subjectRectLeft = appointmentStartTimeTextUIElement.Rect.Right; 
			}

			if ( appointmentEndTimeTextUIElement != null )
			{
				this.ChildElements.Add( appointmentEndTimeTextUIElement );								
				subjectRectRight = appointmentEndTimeTextUIElement.Rect.Left;
			}			
			
			existingSubjectElement.Rect = new Rectangle( subjectRectLeft, subjectRect.Top,
														 subjectRectRight - subjectRectLeft, 
														 subjectRect.Height );

            // The subject is added last, after both time elements.
            this.ChildElements.Add( existingSubjectElement );	
		
		}

		#endregion // AddChildUIElements

		#region GetEditControlRect
		
		/// <summary>
		/// Gets the editor control rect
		/// </summary>
		/// <returns>Rectangle in which the edit control should be positioned</returns>
		internal Rectangle GetEditControlRect()
		{
			UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;

			int top, height;
			Rectangle appointmentRect = this.Rect;
			// The editor is inset by 2 pixels at the top and bottom, 4 in all, so it fits inside
			// the solid border.
			top = appointmentRect.Top + 2;
			height = this.Rect.Height - 4;

			Rectangle padded = this.RectInsideBorders;

			Rectangle editRect = new Rectangle(padded.Left, top, 
				padded.Width, height);

			return editRect;

		}
		#endregion // GetEditControlRect

		#region ResetPartialMultiDayAppointmentAccessibleObjects

		internal void ResetPartialMultiDayAppointmentAccessibleObjects( )
		{
			this.partialMultiDayAppointmentAccessibleObjects = null;
		}

		#endregion // ResetPartialMultiDayAppointmentAccessibleObjects

		#region GetPartialMultiDayAppointmentAccessibleObject

		internal System.Windows.Forms.AccessibleObject GetPartialMultiDayAppointmentAccessibleObject( DayUIElement dayUIElement )
		{
			// The array is made once and kept until it is reset. The reset must be called whenever
			// daysSpanned or startDate changes, or the index can fall outside the array.
			if ( null == this.partialMultiDayAppointmentAccessibleObjects )
				this.partialMultiDayAppointmentAccessibleObjects = new AccessibleObject[ this.daysSpanned ];

			DateTime date1 = UltraCalendarInfo.RemoveTime( this.startDate );
			DateTime date2 = UltraCalendarInfo.RemoveTime( dayUIElement.Date );

			UltraMonthViewSingle ums = this.Control as UltraMonthViewSingle;
			UltraCalendarInfo info = ((UltraMonthViewSingleBase)this.Control).CalendarInfo;

			// Subtract any non-visible days that might be in between.
			//
			TimeSpan distance = date2.Subtract( date1 );
			int daysFromStart = distance.Days;
			int nonVisibleDays = 0;
			// Hidden weekdays are skipped, so the index counts only visible days. Example: from
			// Friday to the next Monday with the weekend hidden, 3 days less 2 gives index 1.
			for ( int i = 0; i < daysFromStart; i++ )
			{
				DateTime day = this.startDate.AddDays( i );
				DayOfWeek dow = info.DaysOfWeek[ day.DayOfWeek ];
				if ( ! dow.Visible )
					nonVisibleDays++;
			}

			int index = daysFromStart - nonVisibleDays;

			// When the control is not an UltraMonthViewSingle, ums is null and the wrapper is used.
			if ( null != ums ) 
				this.partialMultiDayAppointmentAccessibleObjects[ index ] = ums.CreateAccessibilityInstance( this, dayUIElement );
			else
				this.partialMultiDayAppointmentAccessibleObjects[ index ] =
					new MultiDayAppointmentUIElement.PartialMultiDayAppointmentAccessibleObject( this, dayUIElement ).AccessibleObject;

			return this.partialMultiDayAppointmentAccessibleObjects[ index ];
		}

		#endregion // GetPartialMultiDayAppointmentAccessibleObject


		#region EditorAccessibilityObject

		internal AccessibleObject EditorAccessibilityObject
		{
			get
			{
				UltraMonthViewSingle monthView = this.Control as UltraMonthViewSingle;
				if ( null == monthView )
					return null;

				if ( ! monthView.EditorInfoProvider.IsActivityInEditMode(this.Appointment) )
					return null;

				EmbeddableEditorBase editor = monthView.EditorInfoProvider.GetEditor(this.Appointment);
				if ( null == editor )
					return null;

				// The editor's accessible object is made anew on each read, with this element's
				// accessible object as its parent.
				return editor.CreateAccessibilityInstance( this.AccessibilityInstance,
					(EmbeddableEditorOwnerBase)monthView.EmbeddableEditorOwner, this.Appointment );
			}
		}

		#endregion // EditorAccessibilityObject

		#endregion  // Private Methods
		#endregion  // Methods
	
		#region AccessibleObject

		#region PartialMultiDayAppointmentAccessibleObject class

		// Provides an accessible object for a multi-day appointment that is partially
		// drawn on a particular day.
		//
		public class PartialMultiDayAppointmentAccessibleObject : AccessibleObjectWrapper
		{
			private MultiDayAppointmentUIElement multiDayAppointmentUIElement = null;
			private DayUIElement dayUIElement = null;

			public PartialMultiDayAppointmentAccessibleObject( MultiDayAppointmentUIElement multiDayAppointmentUIElement, DayUIElement dayUIElement )
			{
				if ( null == multiDayAppointmentUIElement )
					throw new ArgumentNullException("multiDayAppointmentUIElement");
				if ( null == dayUIElement )
					throw new ArgumentNullException("dayUIElement");

				this.multiDayAppointmentUIElement = multiDayAppointmentUIElement;
				this.dayUIElement = dayUIElement;
			}

			public override System.Drawing.Rectangle Bounds
			{
				get
				{
					Control ctl = this.multiDayAppointmentUIElement.Control;
					if ( null == ctl || ! ctl.IsHandleCreated )
						return Rectangle.Empty;

					return ctl.RectangleToScreen( this.multiDayAppointmentUIElement.ClipRect );
				}
			}

			public override AccessibleObject GetChild( int index )
			{
				if ( 0 == index )
					return this.multiDayAppointmentUIElement.EditorAccessibilityObject;

				return null;
			}

			public override int GetChildCount()
			{
				if ( null != this.multiDayAppointmentUIElement.EditorAccessibilityObject )
					return 1;

				return 0;
			}

			protected override Control GetMarshallingControl()
			{
				return this.multiDayAppointmentUIElement.Control;
			}

			public override AccessibleObject GetSelected()
			{
				// Only a selected item reports itself as the selection.
				if ( ( this.State & AccessibleStates.Selected ) != AccessibleStates.Selected )
					return null;
				
				return this.AccessibleObject;
			}

			public override string Name
			{
				get
				{
					string name = base.Name;
					// A name that was set by hand wins over the text built from the appointment.
					if ( null != name && name.Length > 0 )
						return name;

					StringBuilder builder = new StringBuilder();
					builder.Append("Appointment: ");
					builder.Append( this.multiDayAppointmentUIElement.Appointment.Subject );
					builder.Append( Environment.NewLine );
					builder.Append("From ");
					builder.Append( this.multiDayAppointmentUIElement.Appointment.StartDateTime.ToLongDateString() );
					builder.Append( " " );
					builder.Append( this.multiDayAppointmentUIElement.Appointment.StartDateTime.ToLongTimeString() );
					builder.Append( " to " );
					builder.Append( this.multiDayAppointmentUIElement.Appointment.EndDateTime.ToLongDateString() );
					builder.Append( " " );
					builder.Append( this.multiDayAppointmentUIElement.Appointment.EndDateTime.ToLongTimeString() );

					return builder.ToString();
				}
				set
				{
					base.Name = value;
				}
			}

			public override AccessibleObject Navigate( AccessibleNavigation navdir )
			{
				// The day decides the sibling order among its activities. The base class is used
				// only when the day gives no answer.
				AccessibleObject ret = this.dayUIElement.NavigateActivities( this.multiDayAppointmentUIElement, navdir );
				if ( null != ret )
					return ret;
				return base.Navigate( navdir );
			}

			public override AccessibleObject Parent
			{
				get
				{
					return this.dayUIElement.AccessibilityInstance;
				}
			}

			public override AccessibleRole Role
			{
				get
				{
					return AccessibleRole.Text;
				}
			}

			public override void Select( AccessibleSelection flags )
			{
				ISelectionManager selManager = this.multiDayAppointmentUIElement.Control as ISelectionManager;
				if ( null == selManager )
					return;
			}

			public override AccessibleStates State
			{
				get
				{
					Appointment appointment = this.multiDayAppointmentUIElement.Appointment;
					AccessibleStates state = AccessibleStates.None;
					
					UltraMonthViewSingleBase monthView = this.multiDayAppointmentUIElement.Control as UltraMonthViewSingleBase;
					if ( null == monthView )
						return state;

					// Unavailable and Invisible rule each other out. Selectable, Focusable and
					// Selected are given only when the control is enabled and the appointment is
					// visible.
					if ( ! monthView.Enabled )
						state |= AccessibleStates.Unavailable;
					else if ( ! monthView.Visible || ! appointment.VisibleResolved )
						state |= AccessibleStates.Invisible;
					else 
					{
						state |= AccessibleStates.Selectable;
						state |= AccessibleStates.Focusable;

						if ( appointment.Selected )
							state |= AccessibleStates.Selected;

						IEmbeddableEditorOwner owner = this.multiDayAppointmentUIElement.Control as IEmbeddableEditorOwner;
						if ( null != owner && owner.IsActivityInEditMode( this.multiDayAppointmentUIElement.Appointment ) )
							state |= AccessibleStates.Focused;
					}

					// Empty bounds mean the control has no window handle, so the object is
					// reported as offscreen.
					if ( this.Bounds.IsEmpty )
						state |= AccessibleStates.Offscreen;

					return state;
				}
			}

			public override string Value
			{
				get
				{
					return this.multiDayAppointmentUIElement.Appointment.Subject;
				}
				set
				{
					// Setting the value writes straight to the appointment's subject.
					this.multiDayAppointmentUIElement.Appointment.Subject = value;
				}
			}
		}

		#endregion // PartialMultiDayAppointmentAccessibleObject class

		#endregion // AccessibleObject

		#region UIRole

		/// <summary>
		/// Returns the UIRole that exist on the element.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				UltraScheduleControlBase controlBase = this.Control as UltraScheduleControlBase;
				// role is null when the control is not a UltraScheduleControlBase, so GetRole is
				// then called on null.
				UltraScheduleControlRoleBase role = controlBase != null ? controlBase.ScheduleControlRole : null;
				ScheduleControlBaseApplicationStylingRole itemRole = this.Appointment.AllDayEvent
					? ScheduleControlBaseApplicationStylingRole.AllDayAppointment
					: ScheduleControlBaseApplicationStylingRole.MultiDayAppointment;
				return role.GetRole(itemRole);
			}
		}

		#endregion //UIRole
	}
}
