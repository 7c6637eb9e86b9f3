using System;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.Serialization;

using Infragistics.Win.UltraWinEditors;
using Infragistics.Win;



namespace Infragistics.Win.UltraWinSchedule.WeekView
{
	#region DayUIElement 



	/// <summary>
	/// DayUIElement class used to provide the look and behavior of individual Day areas.
	/// </summary>
	public class DayUIElement : Infragistics.Win.UIElement
	{

		#region Members



        private DateTime date;
        private Day day;

        private int row = -1;
        private int col = -1;

		//Utility classes.
        private Rectangle activityArea = new Rectangle(0, 0, 0, 0); //the area in which Activity Elements for this day can be placed continuing until hte bottom of thsi DayUIElement
        private int horizontalPadding = 1;

		private DaySizeAndPositionInfo position;

        private bool moreActivityIndicatorVisible = false;

		private int defaultPadding;
		private int interActivityPadding;

		

		#endregion


		#region Constructors



        /// <summary>
        /// Default constructor
        /// </summary>
        /// <param name="parent">Parent UIElement</param>
        /// <param name="date">The date to associate with this DayUIElement</param>
        /// <param name="row">The row that this DayUIElement is being placed at</param>
        /// <param name="col">The col that this DayUIElement is being placed at</param>
		public DayUIElement(Infragistics.Win.UIElement parent, DateTime date, int row, int col, DaySizeAndPositionInfo position) : base(parent)
		{

            UltraWeekView control = (UltraWeekView)this.Control;

			this.date = date;
            this.row = row;
            this.col = col;
			this.position = position;

			this.defaultPadding = control.GetDefaultPaddingConst();
			this.interActivityPadding = control.GetInterActivityPaddingConst();
					
            if (!control.CalendarInfo.IsDateEnabled(this.Date))
                this.Enabled = false;
            
		}

        internal void ReInitializeElement(DateTime date, int row, int col, DaySizeAndPositionInfo position)
        {

            //-----------------------------------------------------------

			if(this.day != null && this.date != date)
            {
				this.day = null;
				
			}

            this.date = date;
            this.row = row;
            this.col = col;
			this.position = position;

			UltraWeekView control = (UltraWeekView)this.Control;

            if (!control.CalendarInfo.IsDateEnabled(this.Date))
                this.Enabled = false;
            else
                this.Enabled = true;

            //-----------------------------------------------------------



            //we need to reset the activityArea because thw original thats cached may have been decremented
            //for an earlier reuse
            this.activityArea = new Rectangle(0, 0, 0, 0);

			// Cleared so an indicator from an earlier date is not carried over into the reused
			// element.
			this.moreActivityIndicatorVisible = false;

            
       
        }

		#endregion //Constructors


		#region Properties



        /// <summary>
        /// The Date that is this DayUIElement represents.
        /// </summary>
        /// <returns>The Date this element represents.</returns>
        public DateTime Date
        {
            get
            {
                return this.date;
            }
        }

        /// <summary>
        /// Accessor for the DayUIElement.Day property.
        /// </summary>
        /// <returns>The Day instance associated with this DayUIElement.</returns>
        public Day Day
        {
            get
            {

                // The Day is created on first access (GetDay with true) and cached until the date
                // changes.
                if (this.day == null)
                    this.day = ((UltraWeekView)this.Control).CalendarInfo.GetDay(this.date, true);

                return this.day;
            }
        }


		#endregion //Properties


		#region Base Class Overrides



		#region GetContext


        /// <summary>
		/// Gets a context (object) maintained by the UIElement. 
		/// </summary>
		/// <param name="type">Indicates the requested type. The returned context will be an instance of this type.</param>
		/// <param name="checkParentElements">Indicates whether the search will extend to parent elements.</param>
		/// <returns>An instance of the object whose type was passed to the method, or null if not found and not in design mode</returns>
        public override object GetContext(Type type, bool checkParentElements)
        {

            if (type == typeof(Day))
                return this.Day;

            // Only the parent's own lookup is used here, so any search past the parent depends on
            // how the parent handles the request.
            if (checkParentElements && this.Parent != null)
                return this.Parent.GetContext(type);

            return null;
        }
        #endregion //GetContext


		#region ContinueDescendantSearch


        /// <summary>
        /// Evaluates whether GetDescendant should continue looking in child elements.
        /// </summary>
        /// <param name="type">The requested type.</param>
        /// <param name="contexts">The current context filter.</param>
        /// <returns>true to continue searching.</returns>
        protected override bool ContinueDescendantSearch(Type type, object[] contexts)
        {

            if (contexts == null)
                return true;

            for (int i = 0; i < contexts.Length; i++)
            {

                // The first DateTime or Day found in the contexts decides the result, and only
                // that one entry is checked. Only the date part is compared.
                if (contexts[i] is DateTime)
                    return ((DateTime)this.date.Date == ((DateTime)contexts[i]).Date);

                // Check whether the parameter is a Day. This is common
                // when this code is called from elements contained within this DayUIElement.
                // For example when the AppointmentUIElement calls GetContext we 
                // should return this element right away if we are being asked for a day
                // with the same date
                //
                else if (contexts[i] is Day)
                {
                    // If the day is cached, only return true if the 
                    // day in question is the same as the context
                    if (this.day != null)
                        return (this.day == contexts[i]);
                    else
                        return (((Day)contexts[i]).Date == this.date.Date);
                }
                
               
            }

            return true;
        }
        #endregion //ContinueDescendantSearch

        #region SelectableItem


        /// <summary>
        /// Returns the Day instance associated with its date
        /// </summary>        
        public override Infragistics.Shared.ISelectableItem SelectableItem
        {
            get
            {
                UltraScheduleControlBase ctrl = this.Control as UltraScheduleControlBase;

                // With alternate selected date ranges on, selection goes through the Day's
                // alternate selectable item.
                if (ctrl != null && ctrl.UseAlternateSelectedDateRanges)
                {
                    return this.Day.AlternateSelectableItem;
                }

                return this.Day;
            }
        }
        #endregion //SelectableItem

        #endregion //Base Class Overrides


        #region Position

		internal DaySizeAndPositionInfo Position
		{
			get
			{
				return this.position;
			}

		}

        #endregion //Position


		#region Column

		internal int Column
		{
			get{return this.col;}
		}

		#endregion //Column


		#region Row

		internal int Row
		{
			get{return this.row;}
		}

		#endregion //Row


		#region ActivityArea

        internal Rectangle ActivityArea
		{
			get
			{
				// A zero width and zero height means the area has not been computed since the last
				// reset, so it is rebuilt from the cell's inner rectangle minus the day heading
				// band. A cell whose area has been fully consumed keeps its width, so it is not
				// mistaken for "not computed".
				if(this.activityArea.Width == 0 && this.activityArea.Height == 0)
				{
					UltraWeekView control = (UltraWeekView)this.Control;
					DayNumberUIElement dayNumberUIElem = this.DayNumberUIElement;

					Size size;

					if(dayNumberUIElem != null)
					{
                        Rectangle r = dayNumberUIElem.Rect;
						// The heading band is the day number element's height plus the border
						// padding above and below it. For example, a 16 pixel heading with a
						// padding of 2 reserves 20 pixels.
						size = new Size(r.Width, dayNumberUIElem.Rect.Height + control.GetDayNumberBorderPaddingConst() * 2);
					}
					else
					{
						// With no day number element yet, the height of one line of text stands in
						// for the heading band.
						size = control.MeasureString("Wj", this);
					}

					Rectangle rectInside = this.RectInsideBorders;
					this.activityArea = new Rectangle(rectInside.Left,
													  rectInside.Top + size.Height,
													  rectInside.Width,
													  rectInside.Height - size.Height);
				}

				return this.activityArea;
			}
		}

		#endregion //ActivityArea


		#region MoreActivityIndicatorVisible

        /// <summary>
        /// Indicates if an indicator should be drawn on the edge of this DayUIElement
        /// to indicate that there is more activity for this day than is currently visible
        /// at the current size of the DayUIElement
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

        #endregion //MoreActivityIndicatorVisible


		#region DecreaseActivityAreaHeight

		/// <summary>
		/// Every activity element placed in this cell calls this, so the area shrinks from the top
		/// and the next element is stacked below the previous one.
		/// </summary>
		internal void DecreaseActivityAreaHeight(int amount)
		{
			// Clamp: an amount at or above the remaining height leaves a zero-height area pinned
			// to the bottom, never a negative height. Later fit checks then fail and raise the
			// more-activity flag.
			if(amount >= this.ActivityArea.Height)
			{
				this.activityArea = new Rectangle(this.activityArea.Left,
					this.activityArea.Bottom,
					this.activityArea.Width,
					0);
			}
			else
			{
				// For example, an area at Top 40 with Height 100, reduced by 18, becomes Top 58
				// with Height 82.
				this.activityArea = new Rectangle(this.activityArea.Left,
					this.activityArea.Top + amount,
					this.activityArea.Width,
					this.activityArea.Height - amount);
			}
		}

		#endregion //DecreaseActivityAreaHeight


		#region Overrides

		#region BorderStyle


		/// <summary>
		/// BorderStyle property.
		/// Returns the style of border to use when this element has a border.
		/// This property is virtual so that derived classes can provide
		/// smarter, state-based border styles.
		/// </summary>
		public override Infragistics.Win.UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraWeekView control = (UltraWeekView)this.Control;
				return control.BorderStyleDayResolved;
			}
		}

		#endregion BorderStyle


		#region BorderSides


		/// <summary>
		/// NOTE: Derived Elements can override this member to provide their
		/// own custom border drawing, but must also override the HasBorder
		/// property to return true.
		/// </summary>
		public override System.Windows.Forms.Border3DSide BorderSides
		{
			get
			{
				if (this.BorderStyle == UIElementBorderStyle.None)
				{
					return 0;			
				}
				
				return this.GetBorderSides();
			}
		}


		#endregion BorderSides


		#region ClipChildren

		/// <summary>
		/// When ClipChildren is true any child element that is not completely contained within this element
		/// (and that doesn't overflow) will be clipped and won't be drawn outside this element. When
		/// ClipChildren is false child elements can be drawn outside this elements rectangle (unless they
		/// get explicitly clipped by an ancestor)
		/// </summary>
		protected override bool ClipChildren
		{
			get
			{
				return false;
			}
		}

		#endregion //ClipChildren

		#region InitAppearance


        /// <summary>
		/// Provide a strong-type means of changing the appearance 
		/// used by the UIElement.  
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			UltraWeekView weekView = (UltraWeekView)this.Control;
			weekView.ResolveDayAppearance(this.Date, ref appearance, ref requestedProps, this.Owner);
        }
		#endregion //InitAppearance


		#region PositionChildElements

        // This is the most important method of the DayUIElement. This method is responsible for "creating"
        // the contents of the cell by adding children UIElements to day child elements collection for 
        // each element that should be displayed within this particular day. The way this works is:
        // 1.) Find all actovoties (appointments, holidays and notes) that span this particular day
        //        a.) If there are no activities then don't add any more element because there
        //            is nothing to display
        //        b.) If there are activities that need to be displayed:
        //                a.) Create an appropriate UIElement for each activity and add it to the
        //                    child elements.
        // 2.) For each element to be exerted, find if there already exists an instance of it in the
        //     oldElements. If there is not it must (:)) be recreated.
        // 3.) get element from list of old elements
        // 4.) if element not found, create new element
        // 5.) initialize element
        // 6.) position element
        // 7.) add element            
        protected override void PositionChildElements()
        {
            // make sure not to reuse posiitions that have been reserved
            this.activityArea = new Rectangle(0, 0, 0, 0);

            UltraWeekView weekView = (UltraWeekView)this.Control;
            UltraCalendarInfo info = weekView.CalendarInfo;

            //Get the childElements of this UIElement. When we are "refreshing" this UIElement we need to  
            //deside if is it worth recreating the child elements or should we see if some of the elements
            //are still needed and just reuse them with the appropriate postions
            UIElementsCollection oldElements = this.ChildElements;

            //We need to ceate a new ChildElementsCollection since the old one is used as the pool of reusable elements
            this.childElementsCollection = null;

            //Create a DayNumberUIElement - it doesn't matter if we are adding activity or not because
            //this element will get created no matter what
            Size flashSize = weekView.MeasureString("Wj", this);
            // The heading height is one text line plus the heading padding and one border padding.
            // It is then raised to the header image height if the image is taller.
            flashSize.Height += weekView.DayNumberHeightPadding + weekView.GetDayNumberBorderPaddingConst();

            int imageHeight = GetImageHeight();

            flashSize = new Size(flashSize.Width, Math.Max(imageHeight, flashSize.Height));

            Rectangle rect = RectInsideBorders;
            // The heading rectangle is inset by the border padding on the left, top and right.
            Rectangle dayNumberRectBordersRect = new Rectangle(rect.Left + weekView.GetDayNumberBorderPaddingConst(),
                                                rect.Top + weekView.GetDayNumberBorderPaddingConst(),
                                                rect.Width - weekView.GetDayNumberBorderPaddingConst() * 2,
                                                flashSize.Height + weekView.DayNumberHeightPadding + weekView.GetDayNumberBorderPaddingConst());
            string s = this.GetDisplayString();
            // The day number is created before any activity is placed. ActivityArea measures its
            // band from this element, so this order fixes where activities begin.
            CreateDayNumberUIElement(oldElements, dayNumberRectBordersRect, s);

            //Determine if activity should be displayed at all. We don't want to display
            //any activity if there is no activity to display. The only time we want to create
            //DayUIElements for days that have no activity is if we want to do default editing
            //in the future.
            DateTime startDate = Date;
            DateTime d1 = startDate;
            DateTime d2 = startDate;
			// The visible-activity check covers the logical day extent rather than the calendar
			// date, so a logical day offset can move the range across midnight.
			info.GetLogicalDayExtent(startDate, out d1, out d2);
			// With no visible activity the cell keeps only its day number.
			if (!info.DoesDateRangeHaveVisibleActivity(d1,d2, true))
				return;

            //If activity should not be displayed at all then return out of the method
            if (ActivityDisplayStyleEnum.None == weekView.ActivityDisplayStyle)
                return;

            //Decide if any of many activities should be displayed
            bool displayAppointmentActivity = false;
            bool displayNoteActivity = false;
            bool displayHolidayActivity = false;

            // ActivityDisplayStyle is a flag set, so each kind is tested on its own bit.
            if ((weekView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Holidays) != 0)
                displayHolidayActivity = true;

            if ((weekView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Appointments) != 0)
                displayAppointmentActivity = true;

            if ((weekView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Notes) != 0)
                displayNoteActivity = true;

            // Here we actually obtain the Day we want to display activity for if 
            // none of the previous checks have resulted in a return.
            //
            Day day = weekView.CalendarInfo.GetDay(startDate, false);

            // Holidays are added first, then appointments, then notes. Each one consumes vertical
            // space, so this order decides which kinds are dropped first when the cell is too
            // short.
            if (day != null && day.Holidays.Count > 0)
            {
                if (displayHolidayActivity)
                {
                    Holiday holiday = null;

                    //loop through all Holidays in this day
                    for (int i = 0; i < day.Holidays.Count; i++)
                    {

                        holiday = day.Holidays[i];

                        if (holiday.Visible)
                            AddHolidayUIElement(oldElements, holiday);
                    }
                }
            }

            if (day != null && day.Appointments.Count > 0)
            {
                // loop through all appointments in this day
                Appointment appointment = null;
                for (int i = 0; i < day.Appointments.Count; i++)
                {
                    appointment = day.Appointments[i];

                    if (appointment.Visible)
                    {
                        // A cell with no owner shows every visible appointment. A cell under an
                        // owner shows only the appointments associated with that owner.
                        if (this.Owner == null || appointment.IsAssociatedWithOwner(this.Owner))
                        {
                            if (displayAppointmentActivity)
                            {
                                // Do not add this appointment if it is not applicable to the current user. 
                                // If this DayUIElement and thus this cell is not associated with any owners, then we will
                                // show the appointment always. If there were not userss, owners or any the like, this will
                                // always be the case and the appts with UserOrGroupAssociated == null will always be shown.

                                AddAppointmentUIElement(oldElements, appointment);
                            }
                        }
                    }
                }
            }
           
            if (day != null && day.Notes.Count > 0)
            {
                //loop through all notes in this day
                Note note = null;
                for (int i = 0; i < day.Notes.Count; i++)
                {
                    note = day.Notes[i];

                    if (note.Visible)
                    {
                        // Notes follow the same owner rule as appointments.
                        if (this.Owner == null || note.IsAssociatedWithOwner(this.Owner))
                        {

                            if (displayNoteActivity)
                            {
                                // Do not add this note if it is not applicable to the current user. 
                                // If this DayUIElement and thus this cell is not associated with any owners, then we will
                                // show the note always. If there were not userss, owners or any the like, this will
                                // always be the case and the notes with UserOrGroupAssociated == null will always be shown.
                                AddNoteUIElement(oldElements, note);

                            }
                        }
                    }
                }
            }
            // The flag is set during the adds above whenever an item did not fit, so it must be
            // read only after all of them have run.
            if (!weekView.HideMoreActivityIndicator)
            {
                if (this.MoreActivityIndicatorVisible)
                {
                    this.AddMoreActivityUIElement();
                    // we need to invalidate the row because if we are only adding the UIElement
                    // above this scenario will not be reflected in what is seen on the screen
                    // it will only show up after a refresh (or some other situation where they
                    // are forced to be redrawn)
                    this.Parent.Invalidate();
                }
            }
        }
        #endregion //PositionChildElements

		#endregion //Overrides

		#region Private methods

		#region GetDisplayString

        private string GetDisplayString()
        {
            UltraWeekView weekView = (UltraWeekView)this.Control;
            string returnStr = string.Empty;
            if (DayDisplayStyleEnum.Default == weekView.DayDisplayStyle)
            {
                string s = this.GetFormatString();
                // A bare "d" pattern is not passed to DateTime.ToString, which would treat a
                // single-character string as the standard short date format. The day of the month
                // number is used as the text instead.
                if ("d".Equals(s))
                    returnStr = this.Date.Day.ToString();
                else
                    returnStr = this.Date.ToString(s);
                return returnStr;
            }

            // The Full style uses the culture's long date pattern without the year and without
            // literals at the ends.
            if (weekView.DayDisplayStyle == DayDisplayStyleEnum.Full)
            {
                string str = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;

                UltraScheduleControlBase.StripYearPortionFromFormatString(ref str);

                UltraScheduleControlBase.CleanFormatString(ref str);

				UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref str);

                    
                    weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref str);

				    weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref str);



                return this.Date.ToString(str);
            }

            // The Medium style also shortens the month name ("MMMM" becomes "MMM").
            if (weekView.DayDisplayStyle == DayDisplayStyleEnum.Medium)
            {
                string str = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;

                UltraScheduleControlBase.StripYearPortionFromFormatString(ref str);

                UltraScheduleControlBase.CleanFormatString(ref str);

                    UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref str);

                    UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("MMMM", "MMM", ref str);
                    UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref str);

                    UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref str);

                    weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref str);

				    weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref str);




                return this.Date.ToString(str);
            }

            // The Short style removes the month, shortens the weekday name, removes commas and
            // collapses the double spaces those removals leave behind.
            if (weekView.DayDisplayStyle == DayDisplayStyleEnum.Short)
            {
                string str = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;

                UltraScheduleControlBase.StripYearPortionFromFormatString(ref str);

                UltraScheduleControlBase.CleanFormatString(ref str);

                    UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref str);

					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("M", String.Empty, ref str);
                    UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref str);

					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dddd","ddd", ref str);
                    UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref str);

					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString(",", String.Empty, ref str);
                    UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("  ", " ", ref str);

                    weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref str);

				    weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref str);



                return this.Date.ToString(str);
            }

            // A DayDisplayStyle not handled above gives an empty heading.
            return returnStr;

        }
        #endregion //GetDisplayString

			
		#region GetFormatString


        /// <summary>
        /// The style widens to narrowing steps: full pattern, then abbreviated month, then no month
        /// with an abbreviated weekday. It returns the first pattern whose rendered text plus
        /// defaultPadding fits inside the cell less 2 pixels. If none fits, the narrowest pattern
        /// is returned anyway.
        /// </summary>
        private string GetFormatString()
        {
            UltraWeekView weekView = this.Control as UltraWeekView;
			
			Rectangle flashRectInside = this.RectInsideBorders;

            string longDatePattern = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;
            UltraScheduleControlBase.StripYearPortionFromFormatString(ref longDatePattern);

            string str = string.Empty;
            UltraScheduleControlBase.CleanFormatString(ref longDatePattern);
            UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref longDatePattern);

            UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref longDatePattern);

            str = longDatePattern;
            // The descriptions are applied to a copy. The copy is only measured, so
            // longDatePattern stays untouched for the next narrowing step.
            weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref str);

				weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref str);



            string dateString = Date.ToString(str);
            Size size = weekView.MeasureString(dateString, this);
            //we are using the defaultPadding as the minimum space needed in addition to the size of the string
            if (size.Width + this.defaultPadding < flashRectInside.Width - 2)
            {			
                weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref longDatePattern);
                weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref longDatePattern);
                return longDatePattern;
            }

            UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("MMMM", "MMM", ref longDatePattern);
            UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref longDatePattern);

            str = longDatePattern;
            weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref str);

				weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref str);



            dateString = Date.ToString(str);
            size = weekView.MeasureString(dateString, this);
            if (size.Width + this.defaultPadding < flashRectInside.Width - 2)
            {
                weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref longDatePattern);
                weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref longDatePattern);
                return longDatePattern;
            }

            // Removing "M" also removes "MMM", so the month disappears completely at this step.
            UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("M", String.Empty, ref longDatePattern);						
            UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref longDatePattern);
           
            UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dddd", "ddd", ref longDatePattern);			
            UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString(ref longDatePattern);
            
			UltraScheduleControlBase.ReplaceIfNotInsideLiteralString(",", String.Empty, ref longDatePattern);
            UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("  ", " ", ref longDatePattern);

            str = longDatePattern;
            weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref str);

				weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref str);



            dateString = Date.ToString(str);
            size = weekView.MeasureString(dateString, this);
            if (size.Width + this.defaultPadding < flashRectInside.Width - 2)
            {
                weekView.ApplyDayOfWeekDescriptionToFormatString(this.Date, ref longDatePattern);
                weekView.ApplyMonthOfYearDescriptionToFormatString(this.Date, ref longDatePattern);
                return longDatePattern;
            }

            return longDatePattern;  
        }
        #endregion //GetFormatString

		#region GetBorderSides


        /// <summary>
        /// Each cell draws only some of its sides so that shared edges between neighbours are not
        /// drawn twice.
        /// </summary>
        private System.Windows.Forms.Border3DSide GetBorderSides()
        {
			UltraWeekView weekView = (UltraWeekView)this.Control;
			WeekAreaUIElement parentArea = (WeekAreaUIElement)this.Parent;
			System.Windows.Forms.Border3DSide sides = Border3DSide.All;

			// When the control has no border style, cells draw their left and top edges. Only the
			// last column adds a right edge, and only the bottom row adds a bottom edge, unless
			// the cell is in the top half of its row.
			if (weekView.BorderStyle == UIElementBorderStyle.None)
			{
				//Unless we are the last column in the row, don't draw the right side
				if (this.col != parentArea.GetNumberOfColumns() - 1)
					sides &= ~(Border3DSide.Right);

				//Unless we are at the bottom row and not in the top half of the row, don't draw the bottom side
				if (this.row != parentArea.GetNumberOfRows() - 1 || this.Position == DaySizeAndPositionInfo.TopHalfOfRow)
					sides &= ~(Border3DSide.Bottom);
                
                return sides;
				
			}

			// When the parent cannot merge adjacent borders, every cell draws all four sides.
			if (!parentArea.CanMergeAdjacentBorders())
				return sides;
			
			// With merged borders, the first column and first row drop their outer left and top
			// edges, and no cell draws right or bottom.
			if (this.col == 0)
				sides &= ~(Border3DSide.Left);

			if (this.row == 0)
				sides &= ~(Border3DSide.Top);

			//merged borders: the right side is never drawn

			sides &= ~(Border3DSide.Right);


			//merged borders: the bottom side is never drawn
			sides &= ~(Border3DSide.Bottom);


        	return sides;
        }
        #endregion GetBorderSides
		
		#region CreateDayNumberUIElement

        private void CreateDayNumberUIElement(UIElementsCollection oldElements, Rectangle rect, string displayString )
        {
            // ExtractExistingElement takes the element out of the pool of old elements, so a
            // reused element is not left behind in that pool.
            DayNumberUIElement dayNumberUIElem = (DayNumberUIElement)UIElement.ExtractExistingElement(oldElements, typeof(DayNumberUIElement), true);

            //if we don't have a DayNumberUIElement to reuse, create a new one and add it
            if (dayNumberUIElem == null)
            {
                dayNumberUIElem = new DayNumberUIElement(this, displayString);
            }
            else
            {
                //if we got one back, reinit it with the data for this element
                dayNumberUIElem.ReInitializeElement(displayString);
            }

            //add the DayNumberUIElement to the Children list of the DayUIelement so that it gets painted
            //when the DayUIElement gets painted
            dayNumberUIElem.Rect = rect;
            this.ChildElements.Add(dayNumberUIElem);

            UltraWeekView weekView = (UltraWeekView)this.Control;

            // The enabled state is refreshed on every layout, because a date's enabled status can
            // change after the element was built.
            if ( ! weekView.CalendarInfo.IsDateEnabled(this.Date) )
                this.Enabled = false;
            else
                this.Enabled = true;
        }
        #endregion //CreateDayNumberUIElement

		
		#region AddHolidayUIElement

        /// <summary>
        /// This method adds the holiday element and all its associated elements 
        /// to calculate holiday spans
        /// </summary>
        /// <param name="holiday"></param>
        private void AddHolidayUIElement(UIElementsCollection oldElements, Holiday holiday)
        {
			// Check to see if we have already added an element for this holiday. This can occur if an element
			// corresponding to this holiday is parked and has been dragged and dropped on another area. This
			// area has the day that is surrounded by the parked element. At this point, the same element would
			// show up twice on the cell causing scads of bother.
			//
			if(this.ElementAlreadyExists(holiday))
				return;

			UltraWeekView weekView = (UltraWeekView)this.Control;
            
            //if the holiday spans more than one day, we should use MultiDayHolidayUIElement
            if(holiday.NumberOfDays > 1)
            {
                AddMultiDayHolidayUIElement(oldElements, holiday);
            }
            //otherwise a SingleDayHolidayUIElement will do just fine
            else
            {
                AddSingleDayHolidayUIElement(oldElements, holiday);
            }
            
        }
        #endregion //AddHolidayUIElement

		#region AddAppointmentUIElement

        /// <summary>
        /// This method contains the logic required to add either a multi-day
        /// or single-day appointment element.
        /// </summary>
        /// <param name="appointment"></param>
        private void AddAppointmentUIElement(UIElementsCollection oldElements, Appointment appointment)
        {
			// Check to see if we have already added an element for this appointment. This can occur if an element
			// corresponding to this appointment is parked and has been dragged and dropped on another area. This
			// area has the day that is surrounded by the parked element. At this point, the same element would
			// show up twice on the cell causing scads of bother.
			//
			if(this.ElementAlreadyExists(appointment))
				return;

			UltraWeekView weekView = (UltraWeekView)this.Control;

            //if the appointment spans more than one day, we should use MultiDayAppointmentUIElement
            if(appointment.IsMultiDay)
            {
                AddMultiDayAppointmentUIElement(oldElements, appointment);
            }
            //otherwise a SingleDayAppointmentUIElement will do just fine
            else
            {
                AddSingleDayAppointmentUIElement(oldElements, appointment);
            }
        }
    

        #endregion //AddAppointmentUIElement
				
		#region AddNoteUIElement

        /// <summary>
        /// the method is called to add note elements in the case of month with
        /// normal day cells, in this case the note rect needs to be calculated
        /// </summary>
        /// <param name="note"></param>
        private void AddNoteUIElement( UIElementsCollection oldElements, Note note )
        {
			// Check to see if we have already added an element for this note. This can occur if an element
			// corresponding to this note is parked and has been dragged and dropped on another area. This
			// area has the day that is surrounded by the parked element. At this point, the same element would
			// show up twice on the cell causing scads of bother.
			//
			if(this.ElementAlreadyExists(note))
				return;

			UltraWeekView weekView = (UltraWeekView)this.Control;

			// Calculate the height of the drawing rectangle for the note.
			//
			int height = weekView.GetNoteRectHeight( note );

			WeekAreaUIElement weekArea = this.Parent as WeekAreaUIElement;
			Infragistics.Win.UltraWinSchedule.MonthViewSingle.NoteUIElement noteElem = weekArea.GetDescendant( typeof(Infragistics.Win.UltraWinSchedule.MonthViewSingle.NoteUIElement), (object)note ) as Infragistics.Win.UltraWinSchedule.MonthViewSingle.NoteUIElement;

			// A note that does not fit raises the more-activity flag and is also removed from the
			// week area's children, so a stale note element from an earlier edit is not left on
			// screen.
			if (height > this.ActivityArea.Height)
			{
				this.MoreActivityIndicatorVisible = true;

				// If there is no room to draw an element,
				// then make sure that we remove existing element if it is in the rows element. Which
				// can be the case when editing.
				// 
				if ( null != noteElem && weekArea.ChildElements.Contains( noteElem ) )
					weekArea.ChildElements.Remove( noteElem );

				return;
			}

			// Calculate the rectangle for the note element independant of the existence of the note
			// element. This will guarantee that the minimum size will always be respected.
			//
			Rectangle rect = new Rectangle( this.ActivityArea.Left, this.ActivityArea.Top, this.ActivityArea.Width, height);
			// The rectangle is narrowed by defaultPadding on both sides, for example 2 pixels each
			// side when defaultPadding is 2 and horizontalPadding is 1.
			rect.Inflate(this.defaultPadding * -1 * this.horizontalPadding, 0);

			// If the note is in edit mode, we need to check to see if we need to inflate
			// the note element rect.
			//
			if ( weekView.IsDefaultEditorInUse( note ) && weekView.EditorInfoProvider.IsActivityInEditMode( note ) )
			{
				int w = Math.Max( rect.Width, Note.EDIT_MODE_RECT_WIDTH );
				int h = Math.Max( rect.Height, Note.EDIT_MODE_RECT_HEIGHT );

				rect = new Rectangle( rect.Left, rect.Top, w, h );

				// Now make sure that the rectangle of the note doesn't overflow the week area.
				//
				this.VerifyNoteUIElementRect( ref rect );
			}

			if ( null == noteElem )
				noteElem = new Infragistics.Win.UltraWinSchedule.MonthViewSingle.NoteUIElement( weekArea, note );

			noteElem.Rect = rect;

			if ( !weekArea.ChildElements.Contains( noteElem ) )
				weekArea.ChildElements.Add( noteElem );

			// Only the measured height plus the spacing is consumed, even when edit mode enlarged
			// the rectangle. The enlarged editor can therefore overlap the items below it.
			DecreaseActivityAreaHeight( height + interActivityPadding );
		}

        #endregion //AddNoteUIElement

		#region VerifyNoteUIElementRect

		/// <summary>
		/// Clips the right and bottom edges to the week area's inner rectangle. The left and top
		/// edges are kept as they are.
		/// </summary>
		private void VerifyNoteUIElementRect( ref Rectangle rect )
		{
			WeekAreaUIElement weekArea = this.GetAncestor( typeof( WeekAreaUIElement ) ) as WeekAreaUIElement;

			Rectangle rectInside = weekArea.RectInsideBorders;

			int r = rect.Right;
			int b = rect.Bottom;

			r = Math.Min( r, rectInside.Right );
			b = Math.Min( b, rectInside.Bottom );

			rect = new Rectangle( rect.Left, rect.Top, r - rect.Left, b - rect.Top );
		}

		#endregion //VerifyNoteUIElementRect

		#region AddMultiDayHolidayUIElement

        /// <summary>
        /// Adds an instance of MultiDayHolidayUIElement to the Day's child elements
        /// </summary>
        /// <param name="holiday">The Holiday that the MultiDayHolidayUIElement will represent</param>
		private void AddMultiDayHolidayUIElement(UIElementsCollection oldElements, Holiday holiday)
        {
			UltraWeekView control = (UltraWeekView)this.Control;
            
            int height = control.GetHolidayRectHeight(holiday); //the height of the rect to draw for this element
						
			//if the height is too big to draw inside the region so that this element will be completely visible
            //indicate that there is more to the day not visible becuase it could not be completely drawn
            if (height > this.ActivityArea.Height)
            {
                this.MoreActivityIndicatorVisible = true;
                return;
            }

            DateTime holidayStartDate = control.RemoveTime(holiday.StartDate);
            DateTime holidayEndDate = control.RemoveTime(holiday.EndDate);
			DateTime date = control.RemoveTime(this.Date);
            bool isStartDateVisible = false;
            bool IsEndDateVisible = false;

            // These flags decide whether this cell draws the holiday's starting cap or its ending
            // cap.
            if (holidayStartDate == this.Date)
                isStartDateVisible = true;

            if (holidayEndDate == this.Date)
                IsEndDateVisible = true;

            MonthViewSingle.MultiDayHolidayUIElement multiDayHolidayElem = UIElement.ExtractExistingElement( oldElements, 
                typeof(MonthViewSingle.MultiDayHolidayUIElement), true, holiday ) as MonthViewSingle.MultiDayHolidayUIElement;

            if (multiDayHolidayElem == null)
			{
			
				multiDayHolidayElem = new MonthViewSingle.MultiDayHolidayUIElement(this, holiday, isStartDateVisible, IsEndDateVisible);
			}
			else
			{
				multiDayHolidayElem.Initialize( holiday, isStartDateVisible, IsEndDateVisible );
			}
            

			//Determine the "white space" which is the part that will be painted with the ActivityAreaAppearnce
            //The white space is the rectangle inside the top of the UIElementActivityArea whos actual height for drawing is
            //create using padding around the element
            Rectangle r = this.ActivityArea;
            r = new Rectangle(r.Left, r.Top, r.Width, height);
            r.Inflate(this.defaultPadding * -1 * this.horizontalPadding, 0);

            multiDayHolidayElem.Rect = r;

            this.ChildElements.Add(multiDayHolidayElem);

            DecreaseActivityAreaHeight(height + this.interActivityPadding);
        }
        #endregion //AddMultiDayHolidayUIElement

		#region AddSingleDayHolidayUIElement

        /// <summary>
        /// Adds a instance of a SingleDayHolidayElement to the Day's Child UIElements
        /// </summary>
        /// <param name="holiday"></param>
		private void AddSingleDayHolidayUIElement(UIElementsCollection oldElements, Holiday holiday)
        {
			UltraWeekView control = (UltraWeekView)this.Control;
                
            int height = control.GetHolidayRectHeight(holiday); //the height of the rect to draw for this element

            //if the height is too big to draw inside the region so that this element will be completely visible
            //indicate that there is more to the day not visible becuase it could not be completely drawn
            if (height > this.ActivityArea.Height)
            {
                this.MoreActivityIndicatorVisible = true;
                return;
            }
            
            MonthViewSingle.SingleDayHolidayUIElement singleDayHolidayElem = UIElement.ExtractExistingElement(oldElements, 
                    typeof(Infragistics.Win.UltraWinSchedule.MonthViewSingle.SingleDayHolidayUIElement), true, holiday) as MonthViewSingle.SingleDayHolidayUIElement;

            if (singleDayHolidayElem == null)
                singleDayHolidayElem = new MonthViewSingle.SingleDayHolidayUIElement(this, holiday);

			//Determine the "white space" which is the part that will be painted with the ActivityAreaAppearnce
            //The white space is the rectangle inside the top of the UIElementActivityArea whos actual height for drawing is
            //create using padding around the element
            Rectangle r = this.ActivityArea;
            r = new Rectangle(r.Left, r.Top, r.Width, height);
            r.Inflate(this.defaultPadding * -1 * this.horizontalPadding, 0);

            singleDayHolidayElem.Rect = r;

            this.ChildElements.Add(singleDayHolidayElem);

            DecreaseActivityAreaHeight(height + this.interActivityPadding);
        }
        #endregion //AddSingleDayHolidayUIElement

		#region AddMultiDayAppointmentUIElement

        /// <summary>
        /// Adds a MultiDayAppointmentUIElement to the Day's Child collection of UIElements
        /// </summary>
        /// <param name="appointment">The Appointment this element will represent</param>
		private void AddMultiDayAppointmentUIElement(UIElementsCollection oldElements, Appointment appointment)
        {

            UltraWeekView control = (UltraWeekView) this.Control;

			UltraCalendarInfo calInfo = control.CalendarInfo;
            
            int height = control.GetAppointmentRectHeight(appointment);
            
            //if the height is too big to draw inside the region so that this element will be completely visible
            //indicate that there is more to the day not visible becuase it could not be completely drawn
            if (height > this.ActivityArea.Height)
            {
                this.MoreActivityIndicatorVisible = true;
                return;
            }

            DateTime appointmentStartDate = appointment.StartDateTime; 
            DateTime appointmentEndDate = appointment.EndDateTime; 
			DateTime currDate = this.Date;

			// The logical day offset is applied so the start and end tests compare against the
			// logical day this cell shows, not midnight to midnight.
			calInfo.ApplyLogicalDayOffset( ref currDate );

			DateTime nextDate = currDate.AddDays( 1 );

			// A start counts as visible when it falls in the half-open range [currDate, nextDate).
			bool isStartDateVisible = (appointmentStartDate >= currDate && appointmentStartDate < nextDate);
			// An end at exactly nextDate still counts as visible. A timed appointment ending at
			// the logical midnight therefore ends in this cell.
			bool IsEndDateVisible = (appointmentEndDate >= currDate && appointmentEndDate <= nextDate);

			// An all-day event stores its end at the next day's boundary, so that end belongs to
			// the previous day and this cell draws no end cap.
			if ( IsEndDateVisible && appointment.AllDayEvent && appointmentEndDate == nextDate )
				IsEndDateVisible = false;

			MonthViewSingle.MultiDayAppointmentUIElement multiDayAppointmentElem = UIElement.ExtractExistingElement(oldElements, 
                            typeof(MonthViewSingle.MultiDayAppointmentUIElement), true, appointment) as MonthViewSingle.MultiDayAppointmentUIElement;

            if (multiDayAppointmentElem == null)
			{                    
				multiDayAppointmentElem = new MonthViewSingle.MultiDayAppointmentUIElement(this, appointment, isStartDateVisible, IsEndDateVisible);
			}
			else
			{
				multiDayAppointmentElem.Initialize( appointment, isStartDateVisible, IsEndDateVisible );
			}
            
            Rectangle r = this.ActivityArea;
            // Only the height changes. The copy of ActivityArea keeps its top, which is the next
            // free slot.
            r.Height = height;  //height was calculated above
            r.Inflate(this.defaultPadding * -1 * this.horizontalPadding, 0);
            
            multiDayAppointmentElem.Rect = r;

            this.ChildElements.Add(multiDayAppointmentElem);
            DecreaseActivityAreaHeight(height + this.interActivityPadding);

        }

        #endregion //AddMultiDayAppointmentUIElement

		#region AddSingleDayAppointmentUIElement

        /// <summary>
        /// Adds an instance of SingleDayAppointmentUIElement to the DayUIElement
        /// </summary>
        /// <param name="appointment">The appointment to display</param>
		private void AddSingleDayAppointmentUIElement(UIElementsCollection oldElements, Appointment appointment)
        {
			UltraWeekView control = (UltraWeekView)this.Control;
            
            int height = control.GetAppointmentRectHeight(appointment);
            
            //if the height is too big to draw inside the region so that this element will be completely visible
            //indicate that there is more to the day not visible becuase it could not be completely drawn
            if (height > this.ActivityArea.Height)
            {
                this.MoreActivityIndicatorVisible = true;
                return;
            }

			MonthViewSingle.SingleDayAppointmentUIElement singleDayAppointmentElem = UIElement.ExtractExistingElement(oldElements, 
				typeof(MonthViewSingle.SingleDayAppointmentUIElement), true, appointment) as MonthViewSingle.SingleDayAppointmentUIElement;
           

			if (singleDayAppointmentElem == null)
				singleDayAppointmentElem = new MonthViewSingle.SingleDayAppointmentUIElement(this, appointment);

            Rectangle r = this.ActivityArea;
            r = new Rectangle(r.Left, r.Top, r.Width, height);
            r.Inflate(this.defaultPadding * -1 * this.horizontalPadding, 0);

            singleDayAppointmentElem.Rect = r;

            this.ChildElements.Add(singleDayAppointmentElem);

            DecreaseActivityAreaHeight(height + this.interActivityPadding);
        }

        #endregion //AddSingleDayAppointmentUIElement

        #region DoesActivityIncludeThisDay

        /// <summary>
        /// Used to quickly determine if the activity will be visible on this day
        /// if it is added to this element.
        /// </summary>
        /// <param name="activity"></param>
        /// <returns></returns>
        private bool DoesActivityIncludeThisDay(object activity)
        {

            UltraWeekView weekView = (UltraWeekView)this.Control;

            DateTime date = weekView.RemoveTime(this.Date);
            //returned a boolean indicating if this element will be drawing the activity.
            //retrun false if eith the start date of the activity is after this, or the end date of hte 
            //activity is before this

            //holidays can spawn more than one day, so we need to check their start and end date to see it this date
            //falls within that range
            if(activity is Holiday)
            {
                Holiday holiday = activity as Holiday;

                if(date >= holiday.StartDate &&  date <= holiday.EndDate)
                    return true;
            }
            
            //if the appointment is done, it starts and ends at the specific DateTime
            if(activity is Appointment)
            {
                Appointment appointment = activity as Appointment;

                if (!appointment.AllDayEvent)
                {
                    // if the appointment is non is all day and it ends at midnight (00:00:00)
                    // of the following day, and is not a zero length appointment, ssimilar to an alarm occurance,
                    // then we don't want it to be displayed in the second day, as this is the common practice
                    if (date == appointment.EndDateTime)
                    {
                        // if it is a zero duration appointment, it should displayin its end date time
                        // (which could be the same as the start datetime)
                        if (appointment.EndDateTime == appointment.EndDateTime.Date)
                        {
                            // if it is not zero duration, it should be displayed at the start date, but
                            // not the end date if it ends there
                            if ( appointment.StartDateTime != appointment.EndDateTime )
                                return false;
                        }
                    }
                }

                if(date >= weekView.RemoveTime(appointment.StartDateTime) &&  date <= weekView.RemoveTime(appointment.EndDateTime))
                    return true;
            }

            if (activity is Note)
            {
                Note note = activity as Note;
                if (weekView.RemoveTime(note.Date) == date)
                    return true;
            }

            return false;
        }



        #endregion //DoesActivityIncludeThisDay


		#region AddMoreActivityUIElement

		internal void AddMoreActivityUIElement()
		{
			// At most one indicator per date is added to the parent, because several layout passes
			// can raise the flag.
			foreach (UIElement currElement in this.Parent.ChildElements)
			{
				if (currElement is MonthViewSingle.MoreActivityIndicatorUIElement)
				{
					MonthViewSingle.MoreActivityIndicatorUIElement existingElement = currElement as MonthViewSingle.MoreActivityIndicatorUIElement;
					if (existingElement.Date.Date == this.Date.Date)
						return;
				}
			}

			MonthViewSingle.MoreActivityIndicatorUIElement wdMoreActivityUIElement = new MonthViewSingle.MoreActivityIndicatorUIElement(this.Parent, this.Date);
			this.Parent.ChildElements.Add(wdMoreActivityUIElement);		
		}

        #endregion //AddMoreActivityUIElement


		#region GetDayNumberUIElement

		private DayNumberUIElement GetDayNumberUIElement()
		{
			foreach (UIElement currElem in this.ChildElements)
			{
				if(currElem is DayNumberUIElement)
				{
					return currElem as DayNumberUIElement;
				}
			}

			return null;
		}

        #endregion //GetDayNumberUIElement

		#region GetImageHeight

        private int GetImageHeight()
        {

            UltraWeekView control = this.Control as UltraWeekView;

			if (control == null)
				return 0;

			AppearanceData appearance = new AppearanceData();
			AppearancePropFlags requestedProps = AppearancePropFlags.Image;
			control.ResolveDayHeaderAppearance(Date, ref appearance, ref requestedProps);

			// The image height widens the heading only when the resolved day header appearance
			// carries an image.
			Image image = appearance.Image as Image;
			if (appearance.Image == null)
				return 0;
			else
				return image.Height;
   
        }

        #endregion //GetImageHeight

		
        #region DayNumberUIElement
        private DayNumberUIElement DayNumberUIElement
        {
            get
            {
                // The heading element is found by a descendant search, so ActivityArea depends on
                // the day number element having been added first.
                DayNumberUIElement dayNumberUIElement = this.GetDescendant(typeof(DayNumberUIElement)) as DayNumberUIElement;
                return dayNumberUIElement;
            }
        }
        


        #endregion //DayNumberUIElement




		#region ElementAlreadyExists

		/// <summary>
		/// Used to determine if an element has already been added for the evaluated context.
		/// </summary>
		/// <param name="context">The context to evaluate.</param>
		/// <returns>True if an element has already been added for the context.</returns>
		private bool ElementAlreadyExists( object context )
		{
			// return if this element is not an appt, holiday or note.
			if ( !( context is Appointment ) && !( context is Holiday ) && !( context is Note ) )
				return false;

			// Get the appropriate elements depending on the context.
			//
			if ( context is Holiday )
			{
				Holiday h = context as Holiday;

				// A holiday is checked against both the single-day and multi-day element types,
				// because either type could already be showing it.
				if ( null != this.GetDescendant( typeof( MonthViewSingle.SingleDayHolidayUIElement ), (object) h ) )
					return true;

				if ( null != this.GetDescendant( typeof( MonthViewSingle.MultiDayHolidayUIElement ), (object) h ) )
					return true;

				return false;
			}

			if ( context is Appointment )
			{
				Appointment a = context as Appointment;

				if ( null != this.GetDescendant( typeof( MonthViewSingle.SingleDayAppointmentUIElement ), (object) a ) )
					return true;

				if ( null != this.GetDescendant( typeof( MonthViewSingle.MultiDayAppointmentUIElement ), (object) a ) )
					return true;

				return false;
			}

			// we know that the last possibility is that the context is a note.
			//
			{
				Note n = context as Note;

				if ( null != this.GetDescendant( typeof( MonthViewSingle.NoteUIElement ), (object) n ) )
					return true;

				return false;
			}
		}

		#endregion ElementAlreadyExists


		#region Owner

		internal Owner Owner
		{


			get
			{
				// The owner comes from the nearest OwnerUIElement ancestor. Without one the cell
				// has no owner, and every owner-filtered item is shown.
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.OwnerUIElement ownerElement = this.GetAncestor( typeof( Infragistics.Win.UltraWinSchedule.MonthViewSingle.OwnerUIElement ) ) as Infragistics.Win.UltraWinSchedule.MonthViewSingle.OwnerUIElement;

				if ( ownerElement == null )
					return null;
				else
					return ownerElement.Owner;
			}

		}
		#endregion //Owner

		#endregion //Private methods

		#region UIRole
		
		/// <summary>
        /// Gets the UIRole used as a basis to derive the role for this UIElement.
        /// </summary>
        /// <returns>Returns a UIRole</returns>
        public override Infragistics.Win.AppStyling.UIRole UIRole
        {
            get
            {
                UltraScheduleControlBase ctrl = this.Control as UltraScheduleControlBase;
                UltraScheduleControlRoleBase scheduleControlUIRole = ctrl != null ? ctrl.ScheduleControlRole : null;

                // Today's date gets the TodaysDate styling role. Every other date gets the Date
                // role.
                ScheduleControlBaseApplicationStylingRole elementRole = this.Date != DateTime.Today 
                                                                        ? ScheduleControlBaseApplicationStylingRole.Date 
                                                                        : ScheduleControlBaseApplicationStylingRole.TodaysDate;
                
                return scheduleControlUIRole.GetRole( elementRole );
            }
        }

		#endregion UIRole
	}
	#endregion //DayUIElement
}
