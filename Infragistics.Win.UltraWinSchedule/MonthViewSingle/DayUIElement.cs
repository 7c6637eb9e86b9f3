using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;

using Infragistics.Win;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinEditors;
namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// Represents an UltraMonthViewSingle day.
	/// </summary>
	public class DayUIElement : UIElement
	{

		private int visiblePosition = -1;
		private System.DateTime date;
		private Day day;
		private DayNumberUIElement dayNumberElement;
		private bool moreActivityIndicatorVisible;
		private System.Windows.Forms.AccessibleObject accessibleObject;

		private Rectangle multiDayActivityArea = new Rectangle(0, 0, 0, 0);

		/// <summary>
		/// Initializes a new instance of the DayUIElement class.
		/// </summary>
		/// <param name="parent">The parent UIElement.</param>
		/// <param name="visiblePosition">Zero based position in the collection of day elements for a month.</param>
		/// <param name="date">Date that this <b>DayUIElement</b> is to represent.</param>
		public DayUIElement( UIElement parent, int visiblePosition, System.DateTime date ) : base( parent )
		{
			this.visiblePosition = visiblePosition;
			this.date = date;

			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;

			// Disable dates that are outside the month if that is not permitted
			if ( calendar.CalendarInfo.IsDateEnabled( this.Date ) == false )
				this.Enabled = false;
		}
		/// <summary>
		/// This re-targets a reused element to a new position and date. The cached Day is dropped
		/// only when the date changes, and the lazy activity area and more-indicator flag are
		/// cleared so the next layout starts fresh.
		/// </summary>
		internal void InitDate(int visiblePosition, System.DateTime date)
		{
			if (this.day != null && this.date != date)
				this.day = null;

			this.visiblePosition = visiblePosition;
			this.date = date;

			// Disable dates that are outside the month if that is not permitted
			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;

			if (calendar.CalendarInfo.IsDateEnabled(this.Date) == false)
				this.Enabled = false;
			else
				this.Enabled = true;

			this.multiDayActivityArea = Rectangle.Empty;
			this.moreActivityIndicatorVisible = false;
		}       
 
		internal DayNumberUIElement GetDayNumberUIElement()
		{
			return this.DayNumberElement;
		}

		/// <summary>
		/// Gets the date associated with this Day element.
		/// </summary>
		public System.DateTime Date
		{ 
			get { return this.date; }
		}

		/// <summary>
		/// Gets the Day object that is represented by this Day element.
		/// </summary>
		public Day Day
		{ 
			get
			{
				if ( this.day == null )
				{
					UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;
					// GetDay with true is expected to create the Day when none exists, so Day is
					// set after the first read. The layout code uses the non-creating form
					// instead.
					this.day = calendar.CalendarInfo.GetDay( this.date, true );
				}

				return this.day;
			}
		}
        #region Reinstated

        
		/// <summary>
		/// Retrieves the specified context object.
		/// </summary>
		/// <param name="type">Type of context object to retrieve</param>
		/// <param name="checkParentElements">Specifies whether the search should only be limited to descendants or whether the search should be continued on the parent and up the parent chain if not found on the calling element</param>
		/// <returns>A context object or null if the object was not found</returns>
		/// <remarks>
		/// <para class="body">This element provides the <see cref="Day"/> and the <see cref="System.DateTime"/> it represents.</para>
		/// </remarks>
		public override object GetContext(System.Type type, bool checkParentElements)
		{
			if ( type == typeof(Day) )
				return this.Day;

			if ( type == typeof(System.DateTime) )
				return this.Date;

			if (checkParentElements && this.Parent != null)
				return this.Parent.GetContext(type);

			return null;
		}

		/// <summary>
		/// Stops the search if we found the element we're searching for.
		/// </summary>
		/// <param name="type"></param>
		/// <param name="contexts"></param>
		protected override bool ContinueDescendantSearch(System.Type type, object[] contexts)
		{
			if ( null == contexts )
				return true;

			// look through the list of contexts
			for ( int i = 0; i < contexts.Length; i++ )
			{
				// are we looking for a DateTime obj
				System.DateTime datetime;
				Day day;
				if ( contexts[i] is System.DateTime )
				{
					datetime = (System.DateTime)contexts[i];
					// Only the first context that is a DateTime or Day decides. The comparison
					// ignores the time of day, so contexts for other dates stop the descendant
					// search in this cell.
					return this.date.Date == datetime.Date;
				}
				else if ( contexts[i] is Day )   // are we looking for a Day obj
				{
					day = (Day)contexts[i];
					// When a Day is already cached, identity is compared. Otherwise dates are
					// compared, which avoids creating a Day during a search.
					if ( null != this.day ) // in case we already created the day object
						return this.day == contexts[i];

					return day.Date == this.date.Date;
				}
			}
			return true;
		}

        #endregion //Reinstated
		/// <summary>
		/// Retrieves the ISelectableItem item that corresponds to this element.
		/// </summary>
		public override Infragistics.Shared.ISelectableItem SelectableItem
		{
			get 
			{
				UltraScheduleControlBase control = this.Control as UltraScheduleControlBase;

				if (control != null && control.UseAlternateSelectedDateRanges)
					return this.Day.AlternateSelectableItem;
				else
					return this.Day;
			}
		}

		/// <summary>
		/// Zero based position of the day based on the number of days that have been populated to the month.
		/// </summary>
		/// <remarks>
		/// <p><b>VisiblePosition</b> is zero based in the top left hand corner regardless of what <see cref="WeekDays"/> settings are set.</p>
		/// </remarks>
		public int VisiblePosition
		{ 
			get { return this.visiblePosition; }
		}

		internal Rectangle MultiDayActivityArea
		{
			get
			{
				// A zero-sized rect marks the area as not yet computed, so it is rebuilt lazily
				// from the current bounds. InitDate and PositionChildElements reset it to Empty,
				// which forces a recompute on the next read.
				if ( this.multiDayActivityArea.Width == 0 &&
					  this.multiDayActivityArea.Height == 0 )
				{
					UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;
					Size dayLabelSize = (calendar.MeasureString( "Wj", this ));

					int padding = calendar.DayNumberHeightPadding;
					
					Rectangle r = this.RectInsideBorders;

					// The area starts below the day label and its padding on both sides. For
					// example, with a label height of 13 and a padding of 2, a 100 px tall inside
					// rect at top 0 gives an area from y = 17 that is 83 px high.
					this.multiDayActivityArea = 
						new Rectangle( r.Left, r.Top + dayLabelSize.Height + (padding * 2), r.Width, r.Height - ( dayLabelSize.Height + (padding * 2) ) );
				}

				return this.multiDayActivityArea;
			}
		}

		/// <summary>
		/// Indicates and specifies if the more activity indicator was rendered on this day
		/// </summary>
		public bool MoreActivityIndicatorVisible
		{
			get
			{
				return this.moreActivityIndicatorVisible;
			}
			set
			{
				this.moreActivityIndicatorVisible = value;
			}
		}

		internal Owner Owner
		{
			get
			{
				OwnerUIElement element = GetAncestor( typeof(OwnerUIElement) ) as OwnerUIElement;

				if ( element == null )
					return null;

				return element.Owner;
			}
		}

		internal void DecreaseMultiDayActivityAreaHeight( int amount )
		{
			// When the amount meets or passes the remaining height, the area collapses to zero
			// height at its old bottom. That keeps Top from passing Bottom, and any later
			// GetNextSingleDayActivityArea call then returns Empty.
			if ( amount >= this.MultiDayActivityArea.Height )
			{
				this.multiDayActivityArea = new System.Drawing.Rectangle( this.multiDayActivityArea.Left, this.multiDayActivityArea.Bottom, this.multiDayActivityArea.Width, 0 );
				return;
			}

			// This consumes space from the top, so each activity placed later in the same pass
			// lands below the ones already placed.
			this.multiDayActivityArea = new System.Drawing.Rectangle( this.multiDayActivityArea.Left, this.multiDayActivityArea.Top + amount, this.multiDayActivityArea.Width, this.multiDayActivityArea.Height - amount );
		}

		private int GetRow()
		{
			WeekUIElement weekElement = (WeekUIElement)this.Parent;
			return weekElement.VisiblePosition;
		}

		/// <summary>
		/// Gets the resolved <see cref="UIElementBorderStyle"/> that is to be used for this <see cref="DayUIElement"/>.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraMonthViewSingle control = (UltraMonthViewSingle)this.Control;
				return control.BorderStyleDayResolved;
			}
		}

		/// <summary>
		/// Determines which, if any, of the borders will be painted by the user interface element as the element paints its border.
		/// </summary>
		public override System.Windows.Forms.Border3DSide BorderSides
		{
			get
			{
				if ( this.BorderStyle == UIElementBorderStyle.None )
					return 0;

				Border3DSide borderSides = this.GetBorderSides();

				return borderSides;
			}
		}

		/// <summary>
		/// Returns false so that the child elements are not clipped to this element.
		/// </summary>
		protected override bool ClipChildren
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Reading this property also refreshes Enabled from the current calendar settings as a
		/// side effect, because settings may have changed since construction.
		/// </summary>
		private DayNumberUIElement DayNumberElement
		{
			get 
			{
				UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;

				// Disable dates that are outside the month if that is not permitted
				if (calendar.CalendarInfo.IsDateEnabled(this.Date) == false)
					this.Enabled = false;
				else
					this.Enabled = true;
					

				if (this.dayNumberElement == null)
				{
					this.dayNumberElement = new DayNumberUIElement(this);
				}

				return this.dayNumberElement;
			}
		}

		/// <summary>
		/// Positions the day number and the single day activities within the day.
		/// </summary>
		protected override void PositionChildElements ()
		{
			Rectangle rect = this.RectInsideBorders;
			
			// The old children are captured before the collection is dropped, so existing holiday
			// and appointment elements can be pulled from them and reused instead of rebuilt.
			UIElementsCollection oldChildElements = this.ChildElements;

			// Since we're not reusing, we want to get rid of child elements.
            if (childElementsCollection != null)
                childElementsCollection = null;

			this.DayNumberElement.InitText(this.GetDisplayString());
			this.ChildElements.Add( this.DayNumberElement );

			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;

			int gap = calendar.GetDefaultPaddingConst();
			int intraActivityPadding = calendar.GetInterActivityPaddingConst();
			int borderPad = calendar.GetDayNumberBorderPaddingConst();
			WeekUIElement weekUIElement = (WeekUIElement)this.Parent;

			ActivityDisplayStyleEnum style = calendar.ActivityDisplayStyle;
			bool addMoreActivityUIElement = !calendar.HideMoreActivityIndicator;
			bool displayAppointments = false;
			bool displayNotes = false;
			bool displayHolidays = false;

			if ( (style & ActivityDisplayStyleEnum.Holidays) != 0 )
				displayHolidays = true;
			if ( (style & ActivityDisplayStyleEnum.Appointments) != 0 )
				displayAppointments = true;
			if ( (style & ActivityDisplayStyleEnum.Notes) != 0 )
				displayNotes = true;

			Size sizeDayNumber = calendar.MeasureString( "Wj", this );


			this.DayNumberElement.Rect = new Rectangle( rect.Left + borderPad, 
				rect.Top + borderPad,                           
				rect.Width - borderPad * 2,
				sizeDayNumber.Height + 
				calendar.DayNumberHeightPadding + borderPad );

			// With no multi-day activity, the cached area is reset so it is recomputed from the
			// current bounds rather than kept at a height shrunk by an earlier pass.
			if ( !HasMultiDayActivity() )
				this.multiDayActivityArea = Rectangle.Empty;
			
			// GetDay with false does not create a Day. A date with no Day object gets only its
			// number and no activity elements.
			Day dayObject = calendar.CalendarInfo.GetDay( this.Date, false );
			
			//clip child elements based on if activities are allowed to occur on this day
			if ( !calendar.DisplayActivityInDay(Date) )
			{
				displayHolidays = displayAppointments = displayNotes = false;
			}

			if ( dayObject != null)
			{	
				int activityRectHeight = 0;

				// Holidays
				//
				if ( dayObject.Holidays.Count > 0 && displayHolidays )
				{
					Holiday currHoliday = null;

					// This walks every holiday in CalendarInfo, not just dayObject.Holidays. It
					// keeps only visible single-day holidays whose start date matches this date,
					// since multi-day holidays are laid out elsewhere.
					for(int i = 0; i < calendar.CalendarInfo.Holidays.Count; i++)
					{
						currHoliday = (Holiday)calendar.CalendarInfo.Holidays[i];
						if( currHoliday.NumberOfDays > 1 // only multiday holidays
							|| !currHoliday.Visible // or holidays that aren't visible
							|| calendar.RemoveTime(this.Date) != calendar.RemoveTime(currHoliday.StartDate))
							continue;

						SingleDayHolidayUIElement holidayUIElement = this.GetSingleDayHolidayUIElement( oldChildElements, currHoliday );

						activityRectHeight = calendar.GetHolidayRectHeight(holidayUIElement.Holiday);
						Rectangle nextActivityArea = this.GetNextSingleDayActivityArea( activityRectHeight + intraActivityPadding );

						// Once one activity does not fit, the whole layout pass ends. Remaining
						// holidays, appointments and notes are not placed, and the week element is
						// asked for a single more indicator for this day.
						if ( nextActivityArea.Height < activityRectHeight )  // not enough space in the day left , we will break
						{
							// We only want to add the more activity ui element
					
							if ( addMoreActivityUIElement )
								weekUIElement.AddMoreActivityUIElement( this );

							return;
						}

						// The gap insets each activity from the cell's left and right edges. The
						// trailing padding is removed from the height so stacked activities have a
						// visible gap between them.
						nextActivityArea.Inflate(-gap, 0);
						nextActivityArea.Height -= intraActivityPadding;
						
						holidayUIElement.Rect = nextActivityArea;
						this.ChildElements.Add( holidayUIElement );
				
						// reduce the day area to by the heigh of appointmentthe current apointment
						// in some cases only that portion of the holiday will be renderd in this day leaving some extra space
						// we need to utilize this space as well
						this.DecreaseMultiDayActivityAreaHeight( activityRectHeight + intraActivityPadding);

					}// for(int i = 0; i < calendar.CalendarInfo.Holidays.Count; i++)
				}//if ( dayObject.Holidays.Count > 0 )

				Appointment activity = null;
				
				// Appointments
				//
				if ( dayObject.Appointments.Count > 0 && displayAppointments )
				{
					for (int i=0;i< dayObject.Appointments.Count;i++)
					{
						activity = dayObject.Appointments[i];

						// Multi-day appointments, appointments of another owner, and hidden
						// appointments are skipped. The owner filter applies only when this day
						// sits inside an owner element.
						if ( activity.IsMultiDay)
							continue;

						if ( this.Owner != null && !activity.IsAssociatedWithOwner(Owner))
							continue;

						if (!activity.VisibleResolved)
							continue;

						SingleDayAppointmentUIElement appointmentUIElement = this.GetSingleDayAppointmentUIElement( oldChildElements, activity );
						activityRectHeight = calendar.GetAppointmentRectHeight(activity);
						Rectangle nextActivityArea = this.GetNextSingleDayActivityArea( activityRectHeight + intraActivityPadding );

						if ( nextActivityArea.Height < activityRectHeight )  // not enough space in the day left , we will break
						{
							// We only want to add the more activity ui element
					
							if ( addMoreActivityUIElement )
								weekUIElement.AddMoreActivityUIElement( this );

							return;
						}
					
						nextActivityArea.Inflate(-gap, 0);
						nextActivityArea.Height -= intraActivityPadding;
						
						appointmentUIElement.Rect = nextActivityArea;
						this.ChildElements.Add( appointmentUIElement );

						// reduce the day area to by the heigh of appointmentthe current apointment
						// in some cases only that portion of the appointment will be renderd in this day leaving some extra space
						// we need to utilize this space as well
						this.DecreaseMultiDayActivityAreaHeight( activityRectHeight + intraActivityPadding);
					}// for (int i=0;i< dayObject.Appointments.Count;i++)
				}//if ( dayObject.Appointments.Count > 0 )

				// Notes
				//
				Note note = null;

				if (dayObject.Notes.Count > 0 && displayNotes)
				{
					// Notes are taken from the whole CalendarInfo list and matched to this date by
					// their date with the time removed.
					for (int i = 0; i < calendar.CalendarInfo.Notes.Count; i++)
					{
						note = calendar.CalendarInfo.Notes[i];

						if ( this.Owner != null && !note.IsAssociatedWithOwner(Owner) )
							continue;

						if (!note.VisibleResolved || calendar.RemoveTime(this.Date) != calendar.RemoveTime(note.Date))
							continue;

                        // Note elements are looked up across the whole month area rather than
                        // among this day's old children. Unlike holidays and appointments, they
                        // belong to the week element's ChildElements, where a new one is added.
                        NoteUIElement noteUIElement = GetNoteUIElement(oldChildElements, note);

                        if (noteUIElement != null)
                        {

                            activityRectHeight = calendar.GetNoteRectHeight(note);
                            Rectangle nextActivityArea = this.GetNextSingleDayActivityArea(activityRectHeight + intraActivityPadding);

                            if (nextActivityArea.Height < activityRectHeight)
                            {
                                // The note doesn't fit, so make sure that an element for it
                                // isn't left in the week element.
                                if (addMoreActivityUIElement)
                                    weekUIElement.AddMoreActivityUIElement(this);

                                // An element for a note that no longer fits may still sit under
                                // the week element from an earlier layout, so it is removed there
                                // to keep it from showing.
                                NoteUIElement descendant = (NoteUIElement)weekUIElement.GetDescendant(typeof(NoteUIElement), note);
                                if (descendant != null && weekUIElement.ChildElements.Contains(descendant))
                                    weekUIElement.ChildElements.Remove(descendant);

                                return;
                            }

                            nextActivityArea.Inflate(-gap, 0);
                            nextActivityArea.Height -= intraActivityPadding;

                            // When a note is in edit mode, we don't want the user 
                            // to have to expand the area to see all the text. It's okay
                            // to override the window size.
                            if (calendar.EditorInfoProvider.IsActivityInEditMode(note))
                            {
                                // In edit mode the note may grow past the cell to at least the
                                // edit-mode minimum size. VerifyNoteUIElementRect then clips it so
                                // it stays inside the month area.
                                int width = Math.Max(nextActivityArea.Width, Note.EDIT_MODE_RECT_WIDTH);
                                int height = Math.Max(nextActivityArea.Height, Note.EDIT_MODE_RECT_HEIGHT);
                                nextActivityArea = new Rectangle(nextActivityArea.Left, nextActivityArea.Top, width, height);				
                                this.VerifyNoteUIElementRect(ref nextActivityArea);
                            }

                            noteUIElement.Rect = nextActivityArea;

                            if (!weekUIElement.ChildElements.Contains(noteUIElement))
                                weekUIElement.ChildElements.Add(noteUIElement);

                            // reduce the day area to by the heigh of appointment the current apointment
                            // in some cases only that portion of the appointment will be renderd in this day leaving some extra space
                            // we need to utilize this space as well
                            this.DecreaseMultiDayActivityAreaHeight( activityRectHeight + intraActivityPadding);
                        }
                    }// for (int i = 0; i < calendar.CalendarInfo.Notes.Count; i++)
				}//if ( dayObject.Notes.Count > 0 )

			} // if ( null != dayObject )
		}//protected override void PositionChildElements ()

		/// <summary>
		/// This keeps Left and Top, and clips Right and Bottom to the month area's inner bounds. It
		/// expects a MonthAreaUIElement ancestor.
		/// </summary>
		private void VerifyNoteUIElementRect(ref Rectangle rect)
		{
			MonthAreaUIElement monthElement = this.GetAncestor(typeof(MonthAreaUIElement)) as MonthAreaUIElement;

			Rectangle monthRect = monthElement.RectInsideBorders;

			int right = rect.Right;
			int bottom = rect.Bottom;

			right = Math.Min(right, monthRect.Right);
			bottom = Math.Min(bottom, monthRect.Bottom);

			rect = new Rectangle(rect.Left, rect.Top, right - rect.Left, bottom - rect.Top);
		}

		/// <summary>
		/// Allows the element to initialize its appearance properties before it is rendered.
		/// </summary>
		/// <param name="appearance">AppearanceData to initialize.</param>
		/// <param name="requestedProps">Flags that specify the properties that need to be resolved.</param>
		/// <remarks> 
		/// <para class="body">In The InitAppearance phase of the layout process the system collects all elements being drawn and configures their appearance properties. The appearance of the element is described by an <see cref="AppearanceData"/>struct. The Render function uses the element's AppearanceData to actually paint onto the screen. The properties of a particular element's AppearanceData are set by looking at all <b>Appearance</b> objects associated with the element. The order that these objects are checked in is determined by the owner of the user interface element.</para>
		/// </remarks>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;

			calendar.ResolveDayAppearance( this.Date, ref appearance, ref requestedProps, this.Owner );
		}

		private string GetDisplayString()
		{
			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;
			
			string retVal = string.Empty;
			string dateTimeString = string.Empty, finalDateTimeString = string.Empty;
			Rectangle rect = this.RectInsideBorders;

			if ( !calendar.DisplayDayNumber( this.Date ) )
				return string.Empty;

			// In Auto style a long date label is used only for the 1st of the month or for the
			// top-left cell. Every other day shows just the day number.
			if ( calendar.DayDisplayStyle == DayDisplayStyleEnum.Auto )
			{
				// The weekday tokens are removed from the culture's long date pattern and "dd" is
				// reduced to "d", leaving a month-and-day pattern with optional year.
				dateTimeString = DateTimeFormatInfo.CurrentInfo.LongDatePattern;
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dddd", string.Empty, ref dateTimeString);
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("ddd", string.Empty, ref dateTimeString);
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dd", "d", ref dateTimeString);
			
				UltraScheduleControlBase.CleanFormatString(ref dateTimeString);
				UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref dateTimeString);
	
				Size fullStringSize;

				//if this is the first day of the month display "M/d"
                if (this.Date.Day == 1 || visiblePosition == 0 && GetRow() == 0)
				{
					// The year is kept, as two digits, only on the 1st of the month, and only when
					// the year style asks for it for this month.
					if ( this.Date.Day == 1 &&
						( calendar.YearDisplayStyle == YearDisplayStyleEnum.OnlyOnFirstDayOfFirstMonth && this.Date.Month == 1 ||
						calendar.YearDisplayStyle == YearDisplayStyleEnum.FirstDayOfMonth ) ) 
					{
						UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("yyyy", "yy", ref dateTimeString);
					}
					else
					{
						UltraScheduleControlBase.StripYearPortionFromFormatString(ref dateTimeString);
						UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref dateTimeString);
					}

					finalDateTimeString = dateTimeString;
					calendar.ApplyMonthOfYearDescriptionToFormatString( this.Date, ref finalDateTimeString );
					retVal = this.Date.ToString( finalDateTimeString );
					fullStringSize = calendar.MeasureString( retVal, this );

					// The label is shortened in steps until it fits within the cell width less 2
					// px: first the full text, then with the abbreviated month, then just the day
					// number.
					if ( fullStringSize.Width < rect.Width - 2 )
						return retVal;

					// 2. First attempt to shorten the month name 
					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("MMMM", "MMM", ref dateTimeString);
					finalDateTimeString = dateTimeString;
					calendar.ApplyMonthOfYearDescriptionToFormatString( this.Date, ref finalDateTimeString );
					retVal = this.Date.ToString( finalDateTimeString );
					fullStringSize = calendar.MeasureString( retVal, this );

					if ( fullStringSize.Width < rect.Width - 2 )
						return retVal;

					// 3. Finally just display the day number 1 - 31
					return calendar.GetDayPortionOfDisplayString(this.Date.Day);
				}

				return calendar.GetDayPortionOfDisplayString(this.Date.Day);
			}
			else if ( calendar.DayDisplayStyle == DayDisplayStyleEnum.Full || calendar.DayDisplayStyle == DayDisplayStyleEnum.Medium )
			{
				dateTimeString = DateTimeFormatInfo.CurrentInfo.LongDatePattern;
				
				if ( this.Date.Day == 1 &&
					( calendar.YearDisplayStyle == YearDisplayStyleEnum.OnlyOnFirstDayOfFirstMonth && this.Date.Month == 1 ||
					calendar.YearDisplayStyle == YearDisplayStyleEnum.FirstDayOfMonth ) ) 
				{		
					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("yyyy", "yy", ref dateTimeString);

				}
				else
				{
					UltraScheduleControlBase.StripYearPortionFromFormatString(ref dateTimeString);
					UltraScheduleControlBase.CleanFormatString(ref dateTimeString);
					UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref dateTimeString);
				}

				if ( calendar.DayDisplayStyle == DayDisplayStyleEnum.Medium )
				{
					// Both a plain replace and a literal-aware replace of "MMMM" run here. After
					// the first one the second finds nothing to change.
					dateTimeString = dateTimeString.Replace("MMMM", "MMM");
					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("MMMM", "MMM", ref dateTimeString);
				}

				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dddd", string.Empty, ref dateTimeString);
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("ddd", string.Empty, ref dateTimeString);

				UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref dateTimeString);

				calendar.ApplyMonthOfYearDescriptionToFormatString( this.Date, ref dateTimeString );
				retVal = this.Date.ToString( dateTimeString );
				return retVal;
			}
			else if ( calendar.DayDisplayStyle == DayDisplayStyleEnum.Short )
			{
				return calendar.GetDayPortionOfDisplayString(this.Date.Day);
			}
			else
			{
				return calendar.GetDayPortionOfDisplayString(this.Date.Day);
			}
		}

		private System.Windows.Forms.Border3DSide GetBorderSides()
		{
			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;
			
			WeekUIElement weekUIElement = (WeekUIElement)this.Parent;

			Border3DSide sides = Border3DSide.All;

			// Check the settings in the host before allowing merged sides
			//
			if ( weekUIElement.CanMergeAdjacentBorders() == false )
				return sides;

			// The first day of the week doesn't display the left border
			if ( this.visiblePosition == 0 ) 
			{
				sides &= ~Border3DSide.Left;
			}

			// Days in the first week display no top border unless the day is a compressed sunday
			if ( weekUIElement.VisiblePosition == 0 && !this.IsCompressedSunday() )
			{
				sides &= ~Border3DSide.Top;
			}

			// No day draws its right border. Its right neighbour's left border serves instead, and
			// the first column draws no left border, so adjacent cells share one line.
			sides &= ~Border3DSide.Right;

			// only days of the last week display the bottom border
			if ( weekUIElement.VisiblePosition != calendar.VisibleWeeks -1 ||
				calendar.BorderStyle != UIElementBorderStyle.None ||
				this.IsCompressedSaturday() )
				sides &= ~Border3DSide.Bottom;



			return sides;
		}
		private bool IsCompressedSaturday()
		{
			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;
			if ( calendar.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed &&
				this.Date.DayOfWeek == DayOfWeek.Saturday )
				return true;
			return false;
		}
		private bool IsCompressedSunday()
		{
			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;
			if ( calendar.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed &&
				this.Date.DayOfWeek == DayOfWeek.Sunday )
				return true;
			return false;
		}
		private bool IsFirstDayOfMultiDayAppointment( Appointment appointment )
		{
			return false;

		}

		private bool IsLastDayOfMultiDayAppointment( Appointment appointment )
		{
			return false;
		}

		/// <summary>
		/// Returns the next rectangle big enough to hold an activity.
		/// </summary>
		/// <param name="height"></param>
		/// <returns></returns>
		internal System.Drawing.Rectangle GetNextSingleDayActivityArea( int height )
		{
			// The requested height already includes the inter-activity padding. Callers compare
			// the returned Height with the bare activity height, so an Empty result makes them
			// stop and show the more indicator.
			if ( this.MultiDayActivityArea.Height < height )
				return System.Drawing.Rectangle.Empty;

			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;

			// If no activity is visible in the range, or (below) none of them spans several days,
			// nothing can overlap this day, so the next slot is simply the top of the remaining
			// area.
			if ( !calendar.CalendarInfo.DoesDateRangeHaveVisibleActivity( this.Date ) )
				return new Rectangle( this.MultiDayActivityArea.Left, this.MultiDayActivityArea.Top, this.MultiDayActivityArea.Width, height );

			// If this day doesn't have any multi-day activities, just return the whole
			// rectangle.
			if ( this.HasMultiDayActivity() == false )
				return new Rectangle( this.MultiDayActivityArea.Left, this.MultiDayActivityArea.Top, this.MultiDayActivityArea.Width, height );

			// look through the areas from the top of the day to the bottom and find
			// where the next free spot is
			Rectangle insideDayRect = this.RectInsideBorders;
			int midDayX = insideDayRect.Left + insideDayRect.Width / 2;

			UIElement element = null;
			Point point = new Point(0, 0);

			int consecutiveVisiblePoints = 0;
			int goodPoint = 0;
			// Multi-day bars are drawn by the week element over this day. The code probes down the
			// middle of the cell and hit-tests each pixel row, looking for a run of rows where the
			// day itself is hit, meaning nothing covers it. The run must be at least `height` rows
			// long.
			for ( int y = this.DayNumberElement.Rect.Bottom + 1; y < insideDayRect.Bottom; y++ )
			{
				point.X = midDayX;
				point.Y = y;

				element = calendar.GetControlUIElement().ElementFromPoint( point );
				if ( element is DayUIElement )
				{
					if ( consecutiveVisiblePoints == 0 )
						goodPoint = y;
					consecutiveVisiblePoints++;
				}
				else
					consecutiveVisiblePoints = 0;

				if ( consecutiveVisiblePoints >= height )
					return new Rectangle( insideDayRect.Left, goodPoint + calendar.GetInterActivityPaddingConst(), insideDayRect.Width, height );
			}

			// No free run tall enough was found below the day number. A zero rect makes the caller
			// treat the day as full.
			return new Rectangle( 0,0,0,0 );
		}

		private bool HasMultiDayActivity()
		{
			UltraMonthViewSingle calendar = (UltraMonthViewSingle)this.Control;
			Day day = calendar.CalendarInfo.GetDay( this.Date, false );

			if ( day == null )
				return false;

			foreach ( Appointment appt in day.Appointments )
			{
				if ( appt.IsMultiDay )
					return true;
			}

			foreach ( Holiday h in day.Holidays )
			{
				if ( h.NumberOfDays > 1 )
					return true;
			}

			return false;
		}

		private SingleDayAppointmentUIElement GetSingleDayAppointmentUIElement( UIElementsCollection oldElements, Appointment appointment )
		{
			SingleDayAppointmentUIElement singleDayAppointmentUIElement = ExtractExistingElement(oldElements, typeof(SingleDayAppointmentUIElement), true, appointment ) as SingleDayAppointmentUIElement;

			if ( singleDayAppointmentUIElement != null)
				return singleDayAppointmentUIElement;

			return new SingleDayAppointmentUIElement( this, appointment );
		}

		private SingleDayHolidayUIElement GetSingleDayHolidayUIElement( UIElementsCollection oldElements, Holiday holiday )
		{
			SingleDayHolidayUIElement singleDayHolidayUIElement  = ExtractExistingElement(oldElements, typeof(SingleDayHolidayUIElement), true, holiday ) as SingleDayHolidayUIElement;

			if ( singleDayHolidayUIElement != null)
				return singleDayHolidayUIElement;

			return new SingleDayHolidayUIElement( this, holiday );
		}

		private NoteUIElement GetNoteUIElement( UIElementsCollection oldElements, Note note )
		{
            MonthAreaUIElement monthAreaUIElement = GetAncestor(typeof(MonthAreaUIElement)) as MonthAreaUIElement;
            NoteUIElement noteUIElement = monthAreaUIElement.GetDescendant(typeof(NoteUIElement), note) as NoteUIElement;

			if ( noteUIElement != null)
				return noteUIElement;

			return new NoteUIElement( this, note );
		}

        #region AccessibilityInstance

        /// <summary>
        /// Determines if the element provides accessibility object.
        /// </summary>
        public override bool IsAccessibleElement
        {
            get { return true; }
        }

        /// <summary>
        /// Gets the accessibility object for the element.
        /// </summary>
        public override System.Windows.Forms.AccessibleObject AccessibilityInstance
        {
            get
            {
                if (this.accessibleObject == null)
                {
                    UltraMonthViewSingle ctl = this.Control as UltraMonthViewSingle;

                    if (ctl != null)
                        this.accessibleObject = ctl.CreateAccessibilityInstance(this);
                    else
                        this.accessibleObject = new DayAccessibleObject(this).AccessibleObject;
                }

                return this.accessibleObject;
            }
        }

        internal ArrayList GetAccesibleActivityUIElements()
        {
            ArrayList elements = new ArrayList();

            UltraMonthViewSingle ctl = this.Control as UltraMonthViewSingle;

            if (ctl == null)
                return null;

            Day day = this.Day;

            bool displayAppointments = false;
            bool displayNotes = false;
            bool displayHolidays = false;

            if ((ctl.ActivityDisplayStyle & ActivityDisplayStyleEnum.Holidays) != 0)
                displayHolidays = true;
            if ((ctl.ActivityDisplayStyle & ActivityDisplayStyleEnum.Appointments) != 0)
                displayAppointments = true;
            if ((ctl.ActivityDisplayStyle & ActivityDisplayStyleEnum.Notes) != 0)
                displayNotes = true;

            if (displayHolidays)
            {
                foreach (Holiday holiday in day.Holidays)
                {
                    UIElement element = this.GetAccesibleActivityUIElement(holiday);

                    if (element != null)
                        elements.Add(element);
                }
            }

            if (displayAppointments)
            {
                foreach (Appointment appointment in day.Appointments)
                {
                    UIElement element = this.GetAccesibleActivityUIElement(appointment);

                    if (element != null)
                        elements.Add(element);
                }
            }

            if (displayNotes)
            {
                foreach (Note note in day.Notes)
                {
                    UIElement element = this.GetAccesibleActivityUIElement(note);

                    if (element != null)
                        elements.Add(element);
                }
            }

            return elements;
        }

        private UIElement GetAccesibleActivityUIElement(Holiday holiday)
        {
            if (holiday.NumberOfDays < 2)
            {
                SingleDayHolidayUIElement element = this.GetDescendant(typeof(SingleDayHolidayUIElement), holiday) as SingleDayHolidayUIElement;

                return element;
            }

            return this.GetMultiDayUIElement(holiday);
        }

        private UIElement GetAccesibleActivityUIElement(Appointment appointment)
        {
            if (!appointment.IsMultiDay)
            {
                SingleDayAppointmentUIElement element = this.GetDescendant(typeof(SingleDayAppointmentUIElement), appointment) as SingleDayAppointmentUIElement;

                return element;
            }

            return this.GetMultiDayUIElement(appointment);
        }

        private UIElement GetAccesibleActivityUIElement(Note note)
        {
            MonthAreaUIElement monthElement = this.GetAncestor(typeof(MonthAreaUIElement)) as MonthAreaUIElement;

            if (monthElement == null)
                return null;

            NoteUIElement element = monthElement.GetDescendant(typeof(NoteUIElement), note) as NoteUIElement;

            return element;
        }

        private UIElement GetMultiDayUIElement(Holiday holiday)
        {
            WeekUIElement week = this.GetAncestor(typeof(WeekUIElement)) as WeekUIElement;

            if (week == null)
                return null;

            return this.GetMultiDayUIElement(holiday, week);
        }

        private UIElement GetMultiDayUIElement(Holiday holiday, UIElement parentElement)
        {
            MultiDayHolidayUIElement multi = parentElement as MultiDayHolidayUIElement;

            // A multi-day bar counts for this day only when its rect overlaps this cell. The
            // search goes depth first through the week's elements and returns the first match.
            if (multi != null && multi.Holiday == holiday && Rectangle.Intersect(multi.Rect, this.Rect) != Rectangle.Empty)
                return multi;

            foreach (UIElement child in parentElement.ChildElements)
            {
                UIElement element = this.GetMultiDayUIElement(holiday, child);

                if (element != null)
                    return element;
            }

            return null;
        }

        private UIElement GetMultiDayUIElement(Appointment appointment)
        {
            WeekUIElement week = this.GetAncestor(typeof(WeekUIElement)) as WeekUIElement;

            if (week == null)
                return null;

            return this.GetMultiDayUIElement(appointment, week);
        }

        private UIElement GetMultiDayUIElement(Appointment appointment, UIElement parentElement)
        {
            MultiDayAppointmentUIElement multi = parentElement as MultiDayAppointmentUIElement;

            if (multi != null && multi.Appointment == appointment && Rectangle.Intersect(multi.Rect, this.Rect) != Rectangle.Empty)
                return multi;

            foreach (UIElement child in parentElement.ChildElements)
            {
                UIElement element = this.GetMultiDayUIElement(appointment, child);

                if (element != null)
                    return element;
            }

            return null;
        }

         #region GetAccessibileObjectForActivity

        private AccessibleObject GetAccessibileObjectForActivity(UIElement element)
        {
            MultiDayAppointmentUIElement multiAppt = element as MultiDayAppointmentUIElement;

            // Multi-day activities return an accessible object for the part of the bar inside this
            // day, not the whole bar.
            if (multiAppt != null)
                return multiAppt.GetPartialMultiDayAppointmentAccessibleObject(this);

            MultiDayHolidayUIElement multiHol = element as MultiDayHolidayUIElement;

            if (multiHol != null)
                return multiHol.GetPartialMultiDayHolidayAccessibleObject(this);

            return element.AccessibilityInstance;
        }

        #endregion //GetAccessibileObjectForActivity

        internal AccessibleObject NavigateActivities(UIElement activityUIElement, AccessibleNavigation navdir)
        {
            // if we're navigating from a particular activity - let's look at the raw array of elements. In other words
            // we don't want to walk up to the parent or down to the first child
            if (navdir == AccessibleNavigation.FirstChild || navdir == AccessibleNavigation.LastChild ||
                navdir == AccessibleNavigation.Right || navdir == AccessibleNavigation.Left)
                return null;

            ArrayList array = this.GetAccesibleActivityUIElements();

            // Ordering follows GetAccesibleActivityUIElements: holidays, then appointments, then
            // notes. An element that is not in that list yields null.
            int index = array.IndexOf(activityUIElement);

            if (index == -1)
                return null;

            switch (navdir)
            {
                case AccessibleNavigation.Down:
                case AccessibleNavigation.Next:
                    index++;
                    break;

                case AccessibleNavigation.Up:
                case AccessibleNavigation.Previous:
                    index--;
                    break;
                    
                default:
                    return null;
            }

            // check the index again - we may have gone past the end of the array
            if (index < 0 || index >= array.Count)
                return null;

            return this.GetAccessibileObjectForActivity(array[index] as UIElement);
        }
        #endregion //AccessibilityInstance

        #region DayAccessibleObject class
        /// <summary>
        /// Accessibility object representing the <see cref="Day"/>
        /// </summary>
        public class DayAccessibleObject : UIElementAccessibleObject
        {
            DayUIElement dayUIElement;

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="dayUIElement">The element associated with the accessibility object</param>
            public DayAccessibleObject(DayUIElement dayUIElement) : base(dayUIElement, AccessibleRole.Grouping, dayUIElement.Day.Date.ToLongDateString())
            {
                if (dayUIElement == null)
                {
                    throw new ArgumentNullException("dayUIElement");
                }

                this.dayUIElement = dayUIElement;
            }

            /// <summary>
            /// Gets the specified child 
            /// </summary>
            /// <param name="index">Zero-based index of embedded child item</param>
            /// <returns>Accessibile object for activity</returns>
            public override AccessibleObject GetChild(int index)
            {
				UltraMonthViewSingle ctl = this.dayUIElement.Control as UltraMonthViewSingle;
				if (ctl == null)
					return null;

                UIElement[] elements = this.dayUIElement.GetAccesibleActivityUIElements().ToArray(typeof(UIElement)) as UIElement[];

                if (index < 0 || index > elements.Length - 1)
                    return null;

                AccessibleObject accessibileObject = this.dayUIElement.GetAccessibileObjectForActivity(elements[index]);

                return accessibileObject;
            }

            /// <summary>
            /// Gets the number of children belonging to an accessible object. 
            /// </summary>
            /// <returns>The number of children belonging to an accessible object.</returns>
            public override int GetChildCount()
            {
                UltraMonthViewSingle ctl = dayUIElement.Control as UltraMonthViewSingle;
                if (ctl == null)
                {
                    return 0;
                }

                ArrayList elements = this.dayUIElement.GetAccesibleActivityUIElements();

                return elements.Count;
            }

            /// <summary>
            /// Retrieves the object that has the keyboard focus.
            /// </summary>
            /// <returns>This accessible object if the day is focused; otherwise null.</returns>
            public override System.Windows.Forms.AccessibleObject GetFocused()
            {
                return (State & AccessibleStates.Focused) == AccessibleStates.Focused ? this.AccessibleObject : null;
            }

            /// <summary>
            /// Retrieves the currently selected child.
            /// </summary>
            /// <returns>This accessible object if the day is selected; otherwise null.</returns>
            public override System.Windows.Forms.AccessibleObject GetSelected()
            {
                return (State & AccessibleStates.Selected) == AccessibleStates.Selected ? this.AccessibleObject : null;
            }

            /// <summary>
            /// Navigates to another accessible object.
            /// </summary>
            /// <param name="navdir">One of the <see cref="AccessibleNavigation"/> values.</param>
            /// <returns>The accessible object in the specified direction.</returns>
            public override System.Windows.Forms.AccessibleObject Navigate(AccessibleNavigation navdir)
            {
                UltraMonthViewSingle monthView = this.dayUIElement.Control as UltraMonthViewSingle;
                if (monthView == null)
                    return null;

                int offset = 0;

                // Compressed weekends stack Saturday above Sunday in one column, so vertical moves
                // differ there. From Saturday, Down goes to Sunday (+1) and Up goes 6 days back.
                // From Sunday, Down goes 6 days ahead and Up goes to Saturday (-1).
                bool weekendDaysAreCompressed =
                    monthView.WeekendDisplayStyle == WeekendDisplayStyleEnum.Compressed &&
                    monthView.CalendarInfo.DaysOfWeek[DayOfWeek.Sunday].Visible &&
                    monthView.CalendarInfo.DaysOfWeek[DayOfWeek.Saturday].Visible;

                bool isSunday = this.dayUIElement.Date.DayOfWeek == DayOfWeek.Sunday;
                bool isSaturday = this.dayUIElement.Date.DayOfWeek == DayOfWeek.Saturday;

                if (weekendDaysAreCompressed &&
                    (isSunday || isSaturday))
                {
                    if (isSaturday)
                    {
                        switch (navdir)
                        {
                            case AccessibleNavigation.Down:
                            case AccessibleNavigation.Next:
                                offset = 1;
                                break;

                            case AccessibleNavigation.Up:
                                offset = -6;
                                break;

                            case AccessibleNavigation.Previous:
                                offset = -1;
                                break;
                        }
                    }
                    else
                    {
                        switch (navdir)
                        {
                            case AccessibleNavigation.Down:
                                offset = 6;
                                break;

                            case AccessibleNavigation.Next:
                                offset = 1;
                                break;

                            case AccessibleNavigation.Up:
                            case AccessibleNavigation.Previous:
                                offset = -1;
                                break;
                        }
                    }
                }
                else
                {
                    // In the normal grid Up and Down move by a full week of 7 days, and Next and
                    // Previous move by one day.
                    switch (navdir)
                    {
                        case AccessibleNavigation.Down:
                            offset = 7;
                            break;

                        case AccessibleNavigation.Up:
                            offset = -7;
                            break;

                        case AccessibleNavigation.Next:
                            offset = 1;
                            break;

                        case AccessibleNavigation.Previous:
                            offset = -1;
                            break;
                    }
                }

                if (offset != 0)
                    return this.GetRelativeDayAccessibleObject(offset);

                // Directions that leave the offset at 0, such as Left, Right and child moves, fall
                // back to the base navigation.
                return base.Navigate(navdir);
            }

            /// <summary>
            /// Gets the parent of an accessible object.
            /// </summary>
            public override AccessibleObject Parent
            {
                get
                {
                    if (null != dayUIElement.parentElement)
                    {
                        return dayUIElement.parentElement.AccessibilityInstance;
                    }
                    return null;
                }
            }

            /// <summary>
            /// Modifies the selection or moves the keyboard focus of the accessible object.
            /// </summary>
            /// <param name="flags">One of the <see cref="AccessibleSelection"/> values.</param>
            public override void Select(AccessibleSelection flags)
            {
                if (!(dayUIElement.Control is ISelectionManager))
                    return;

                // Each check tests a single AccessibleSelection bit: TakeFocus 1, TakeSelection 2,
                // ExtendSelection 4, AddSelection 8, RemoveSelection 16. The checks are not
                // exclusive, so several can act in one call.
                if (16 == ((int)AccessibleSelection.RemoveSelection & (int)flags))
                    (dayUIElement.Control as ISelectionManager).UnselectItem(dayUIElement.SelectableItem, false);

                if (2 == ((int)AccessibleSelection.TakeSelection & (int)flags))
                    (dayUIElement.Control as ISelectionManager).SelectItem(dayUIElement.SelectableItem, false);

                if (!(dayUIElement.Control is UltraMonthViewSingle))
                    return;

                if (8 == ((int)AccessibleSelection.AddSelection & (int)flags) || 4 == ((int)AccessibleSelection.ExtendSelection & (int)flags))
                    (dayUIElement.Control as UltraMonthViewSingle).SelectItem(dayUIElement.SelectableItem, 4 == ((int)AccessibleSelection.ExtendSelection & (int)flags), 8 == ((int)AccessibleSelection.AddSelection & (int)flags));

                if (1 == ((int)AccessibleSelection.TakeFocus & (int)flags))
                    if ((dayUIElement.Control as UltraMonthViewSingle).CalendarInfo.ActiveDay != dayUIElement.Day)
                        (dayUIElement.Control as UltraMonthViewSingle).CalendarInfo.ActiveDay = dayUIElement.Day;
            }

            /// <summary>
            /// Gets the state of this accessible object.
            /// </summary>
            public override AccessibleStates State
            {
                get
                {
                    Day day = this.dayUIElement.Day;

                    AccessibleStates result = AccessibleStates.None;

                    UltraMonthViewSingleBase ctl = this.dayUIElement.Control as UltraMonthViewSingleBase;

                    if (ctl == null)
                        return result;

                    // Unavailable takes precedence over Invisible, and both exclude the
                    // Selectable, Focusable, Selected and Focused states. Offscreen is added
                    // independently whenever the bounds are empty.
                    if (!ctl.Enabled || !day.Enabled)
                    {
                        result |= AccessibleStates.Unavailable;
                    }
                    else if (!ctl.Visible || !day.DayOfWeek.Visible)
                    {
                        result |= AccessibleStates.Invisible;
                    }
                    else
                    {
                        result |= AccessibleStates.Selectable;
                        result |= AccessibleStates.Focusable;

                        if (day.Selected)
                            result |= AccessibleStates.Selected;

                        if (day.Activated)
                            result |= AccessibleStates.Focused;
                    }

                    if (this.Bounds.IsEmpty)
                    {
                        result |= AccessibleStates.Offscreen;
                    }

                    return result;
                }
            }
         
             /// <summary>
            /// Gets the relative day accessible object
            /// </summary>
            /// <param name="offset">The number of items away from the current item</param>
            /// <returns>The relative day accessible object</returns>
            private AccessibleObject GetRelativeDayAccessibleObject(int offset)
            {
                UltraMonthViewSingle ctl = this.dayUIElement.Control as UltraMonthViewSingle;

                if (ctl == null)
                    return null;

                MonthAreaUIElement monthElement = this.dayUIElement.GetAncestor(typeof(MonthAreaUIElement)) as MonthAreaUIElement;

                if (monthElement == null)
                    return null;

                return ctl.GetRelativeDayAccessibleObject(monthElement, this.dayUIElement.Date, offset);
            }
         }
        #endregion //DayAccessibleObject class
        #region Role
        /// <summary>
        /// Gets the resolved UIRole object for the element.
        /// </summary>
        /// <remarks>
        /// <b>UIRole</b> objects are used to expose common appearance characteristics of the related elements. Each element exposes a <b>UIRole</b> which can be overridden by the developer. <b>UIRole</b> objects expose resolved properties based on the overridden and default settings as well as merging in information based on relationships of roles.
        /// </remarks>
        public override Infragistics.Win.AppStyling.UIRole UIRole
        {
            get
            {
                UltraScheduleControlBase control = this.Control as UltraScheduleControlBase;
                UltraScheduleControlRoleBase role = control != null ? control.ScheduleControlRole : null;
                // The role for today differs from the one for other days, so the current date can
                // be styled separately. The role is resolved again on each read, so it follows
                // DateTime.Today.
                ScheduleControlBaseApplicationStylingRole controlRoleToken = this.Date == DateTime.Today
                    ? ScheduleControlBaseApplicationStylingRole.DayCurrent
                    : ScheduleControlBaseApplicationStylingRole.DayNonCurrent;
                return role.GetRole(controlRoleToken);
            }
        }
        #endregion //Role
    }

}
