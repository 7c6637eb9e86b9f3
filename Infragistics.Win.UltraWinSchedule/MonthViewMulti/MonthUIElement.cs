namespace Infragistics.Win.UltraWinSchedule.MonthViewMulti
{
	#region Using Directives

	using System;
	using System.Windows.Forms;
	using System.Drawing;
	using System.ComponentModel;
	using System.Globalization;
	using Infragistics.Shared;

	#endregion // Using Directives

	/// <summary>
	/// MonthUIElement class manage the drawing of <see cref="Month"/>.
	/// </summary>
	public class MonthUIElement : UIElement
	{
		#region Private Variables & Constructor

		private VisibleMonth								visibleMonth;
		private UltraMonthViewMultiBase						monthViewMulti;
		private Month										month;
		private MonthDayAreaUIElement						monthDayAreaUIElement;

		private bool										displaysLeadingDays;
		private bool										displaysTrailingDays;		
        
		/// <summary>
		/// Snapshot of the control's metrics version, compared in HasStateChanged; a difference
		/// means sizes changed and the element must be rebuilt.
		/// </summary>
		private int											metricsVersion;
		private bool										hasScrollButton;
		private bool										displaysPlaceHolders;
		private System.Windows.Forms.AccessibleObject		accessibleObject;
		private bool                                        hasDayOfWeekHeader = true;

		/// <summary>
		/// Initializes a new instance of the MonthUIElement class.
		/// </summary>
		/// <param name="parent">Parent of this element.</param>
		/// <param name="visibleMonth">The <see cref="VisibleMonth"/> that this element represents.</param>
		public MonthUIElement(UIElement parent, VisibleMonth visibleMonth) : base(parent)
		{
			if ( visibleMonth == null )
				throw new ArgumentNullException();

			this.visibleMonth = visibleMonth;
			this.PrimaryContext = visibleMonth;

			monthViewMulti = (UltraMonthViewMultiBase)this.ControlElement.UltraControl;		
			displaysLeadingDays = visibleMonth.ShowsLeadingDays;
			displaysTrailingDays = visibleMonth.ShowsTrailingDays;
			
			metricsVersion = monthViewMulti.MetricsVersion;
			month = visibleMonth.Month;
            // Only two months carry a scroll button: the first visible month (Index 0), and the
            // last column of the top row. With a 3x2 grid that is (row 0, col 0) and (row 0, col
            // 2). Both require month headers and scroll buttons to be visible.
            hasScrollButton = monthViewMulti.MonthHeadersVisible && monthViewMulti.ScrollButtonsVisible && 
				( visibleMonth.Index == 0 || this.VisibleMonth.Row == 0 && 
				visibleMonth.Col == monthViewMulti.MonthDimensionsResolved.Width - 1 );
			displaysPlaceHolders = monthViewMulti.PlaceHoldersVisible;			
            hasDayOfWeekHeader = visibleMonth.HasDayOfWeekHeader;
		}

        #region HasStateChanged

        /// <summary>
        /// Resets the context and state properties of this control element
        /// </summary>
        /// <param name="newContext">New context.</param>
		internal void Reset(VisibleMonth newContext)
		{
			// Reset repeats the constructor's captures so that a reused element is
			// indistinguishable from a new one; keep the two in step when adding state.
			if ( newContext == null )
				throw new ArgumentNullException();
            
			this.visibleMonth = newContext;
			this.PrimaryContext = newContext;

			this.displaysLeadingDays = visibleMonth.ShowsLeadingDays;
			this.displaysTrailingDays = visibleMonth.ShowsTrailingDays;
			
			this.metricsVersion = monthViewMulti.MetricsVersion;
			this.month = visibleMonth.Month;
            // Same scroll button rule as in the constructor, recomputed because the new context
            // may sit in a different grid cell.
            this.hasScrollButton = monthViewMulti.MonthHeadersVisible && monthViewMulti.ScrollButtonsVisible && 
				( visibleMonth.Index == 0 || this.VisibleMonth.Row == 0 && 
				visibleMonth.Col == monthViewMulti.MonthDimensionsResolved.Width - 1 );
			this.displaysPlaceHolders = monthViewMulti.PlaceHoldersVisible;			
			this.hasDayOfWeekHeader = visibleMonth.HasDayOfWeekHeader;
		}

		// check if state of month has changed.
		// only visible month day settings are checked.
		internal bool HasStateChanged(VisibleMonth newVisibleMonth)
		{
			// The month itself and the scroll button flag are not compared here; only day display
			// settings, metrics and the day-of-week header are.
			bool rtn = displaysLeadingDays != newVisibleMonth.ShowsLeadingDays
				|| displaysTrailingDays != newVisibleMonth.ShowsTrailingDays
				|| metricsVersion != monthViewMulti.MetricsVersion
				|| displaysPlaceHolders != monthViewMulti.PlaceHoldersVisible 
                || hasDayOfWeekHeader != newVisibleMonth.HasDayOfWeekHeader;
			
			return rtn;
		}

		internal Month Month
		{
			get { return month; }
		}

		internal bool HasScrollButton
		{
			get { return hasScrollButton; }
		}

        #endregion // HasStateChanged
		
		#region Private Properties

        #region VisibleMonth

        /// <summary>
        /// Gets the <see cref="VisibleMonth"/> this 
        /// element is associated with.
        /// </summary>
        public VisibleMonth VisibleMonth
        {
			get { return this.visibleMonth; }
        }

		#endregion // VisibleMonth

		#endregion // Private Properties

		#endregion //Private Variables & Constructor

		#region Overridden Methods

		#region PositionChildElements

		/// <summary>
		/// Initialize and position the elements inside this element.
		/// </summary>
		protected override void PositionChildElements()
		{			
			//store the child elements collection
			UIElementsCollection chilElements = ChildElements;

			//reset the child elemnts collection reference since we might change it in this function
			childElementsCollection = null;

			Rectangle monthRect = this.RectInsideBorders;
			UltraMonthViewMultiBase.MetricInfo monthMetricInfo = monthViewMulti.MonthSizeInfo;
						
			// draws a standard row for displaying column headers along the top of the month area. 
			// The column header displays the dates for the days in column. 
			if ( monthViewMulti.MonthHeadersVisible )
			{
				MonthHeaderAreaUIElement monthHeaderAreaUIElement =
					( MonthHeaderAreaUIElement ) UIElement.ExtractExistingElement(
					chilElements, 
					typeof(MonthHeaderAreaUIElement),
					true );

				if ( null == monthHeaderAreaUIElement )
				{
					monthHeaderAreaUIElement = new MonthHeaderAreaUIElement(this);
				}

				// The header takes the full width and its fixed height from the top; the day area
				// below gets whatever remains.
				monthHeaderAreaUIElement.Rect = new Rectangle(
					monthRect.Left, monthRect.Top,
					monthRect.Width, monthMetricInfo.MonthHeaderSize.Height);
				
				monthRect.Y += monthMetricInfo.MonthHeaderSize.Height;
				monthRect.Height -= monthMetricInfo.MonthHeaderSize.Height;
				
				this.ChildElements.Add(monthHeaderAreaUIElement);
			}

			// This is the rest of the month area, except for the top headers part.
			if ( null == monthDayAreaUIElement )
			{
				monthDayAreaUIElement = new MonthDayAreaUIElement(this);
			}

			monthDayAreaUIElement.Rect = monthRect;
			this.ChildElements.Add(monthDayAreaUIElement);			
		}
		#endregion // PositionChildElements

		#region ContinueDescendantSearch

		/// <summary>
		/// determines whether to stop searching for decendant elements.
		/// In general when this method is called the contexts were not 
		/// found for the current element.
		/// However, this method 
		/// gives the opportunity to the current element to determine if 
		/// UIElement.GetDescendant should return this element or 
		/// search in its descendants.
		/// </summary>
		/// <param name="type">The requested type of the element.</param>
		/// <param name="contexts">One of more context properies. If a UIElements's context properties 
		/// contains or is equal to any one of these contexts, the UIElement will be a return
		/// value for the GetDescendant.
		/// </param>
		/// <returns>Whether to stop searching for decendant elements.
		/// return whether to continue looking in descendants.
		/// </returns>
		protected override bool ContinueDescendantSearch(System.Type type, object[] contexts) 
		{
			// A true return means "keep searching descendants", so with no contexts or no month
			// the search is not cut off here.
			if ( contexts == null || month == null )
			{
				return true;
			}
			// Only the first context of a recognised type decides the result; later contexts are
			// never looked at once one of these matches.
			for(int i = 0; i < contexts.Length; i++) 
			{
				// compare if this element is the month contains
				// the day context.
				if (   contexts[i] is DateTime ) 
				{
                    // The visible month is preferred because it also covers leading and trailing
                    // days shown outside the calendar month; the year and month comparison is the
                    // fallback.
                    if ( visibleMonth != null )
						return visibleMonth.Contains((DateTime)contexts[i]);
                    else
						return month.Year.YearNumber == ((DateTime)contexts[i]).Year &&
							month.MonthNumber == ((DateTime)contexts[i]).Month;
				}
				else if ( contexts[i] is Infragistics.Win.UltraWinSchedule.Day )  
				{
                    // We need to ask the visible month, if there is one, because it
                    // knows whether we should be displaying the date in the area
                    // outside this element's row. If not then we need to compare
                    // the day's year and month to this element's.
                    if (visibleMonth != null)
						return visibleMonth.Contains(((Infragistics.Win.UltraWinSchedule.Day)contexts[i]).Date);
                    else
                        return month.Year.YearNumber == ((Infragistics.Win.UltraWinSchedule.Day)contexts[i]).Date.Year &&
							month.MonthNumber == ((Infragistics.Win.UltraWinSchedule.Day)contexts[i]).Date.Month;
				}
				else if ( contexts[i] is Month ) 
				{
					return month == (Month)contexts[i];
				}
				else if (contexts[i] is VisibleMonth) 
				{
					return visibleMonth == (VisibleMonth)contexts[i];
				}
			}
			return true;
		}
		#endregion // ContinueDescendantSearch
		
		#region GetContext

		/// <summary>
		/// Get the element's context of the specified type.
		/// Returns the month or the visible month for those types.
		/// Otherwise, it delegates this call to its parent.
		/// </summary>
		/// <param name="type">Type of the context to retrieve</param>
		/// <param name="checkParentElements">Search in Parent elements too</param>
		/// <returns>null if the context of the specified type cannot be found</returns>
		public override object GetContext(System.Type type, bool checkParentElements)
		{					
			// Month and VisibleMonth are answered from this element even when checkParentElements
			// is false; every other type goes to the parent only when allowed.
			if ( type == typeof(Month) )
			{
				return month;
			}
			else if ( type == typeof(VisibleMonth) )
			{
				return visibleMonth;
			}
			if ( checkParentElements && this.Parent != null) 
			{
				return this.Parent.GetContext(type);
			}
			return null;		
		}
		#endregion // GetContext

		#region DrawBackColor - Overridden

		/// <summary>
		/// Clears the background for the MonthUIElement.
		/// </summary>
		/// <param name="drawParams">An object that contains parameters used to draw the element.</param>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
			// do nothing
			// monthes are clear.
		}
		#endregion // DrawBackColor

		#endregion // Overridden Methods

		#region Accessibility

		/// <summary>
		/// Gets a value indicating whether the element is exposed in automation client accessibility support.
		/// </summary>
		/// <returns>
		/// True if the element is exposed as an accessible object, otherwise false. Default is false.
		/// </returns>
		public override bool IsAccessibleElement
		{ 
			get { return true; }
		}

		/// <summary>
		/// Gets AccessibleObject
		/// </summary>
		public override System.Windows.Forms.AccessibleObject AccessibilityInstance
		{
			get
			{
				// Created once and cached; when the control is known, it chooses the accessible
				// object so that it can supply its own type.
				if (accessibleObject == null)
				{
                    if (null != this.monthViewMulti)
					    accessibleObject = this.monthViewMulti.CreateAccessibilityInstance(this);
                    else
						accessibleObject = new MonthAccessibleObject(this).AccessibleObject;
				}
				return accessibleObject;
			}
		}

		/// <summary>
		/// Encapsulates a MonthUIElement to be used in Accessibility
		/// </summary>
		public class MonthAccessibleObject : AccessibleObjectWrapper
		{
			#region Private Members

			private MonthUIElement monthUIElement;

			#endregion // Private Members

			#region Constructor
			/// <summary>
			/// Initializes a new instance of the MonthAccessibleObject class.
			/// </summary>
			public MonthAccessibleObject(MonthUIElement monthUIElement)
			{
				if (monthUIElement == null)
					throw new ArgumentNullException("monthElement");
				
				this.monthUIElement = monthUIElement;

			}

			#endregion // Constructor

			#region AccessibleObject Overrides

			#region Bounds

			/// <summary>
			/// Gets the location of the accessible object.
			/// </summary>
			public override Rectangle Bounds
			{
				get 
				{ 
					UIElement element = this.MonthUIElement;
					if (element == null)
						return Rectangle.Empty;

					Control control = element.Control;
					if (control == null || !control.IsHandleCreated)
						return Rectangle.Empty;

					Rectangle boundsRect = element.ClipRect;
					return control.RectangleToScreen(boundsRect);
				}
			}

			#endregion // Bounds

			#region DefaultAction

			/// <summary>
			/// Gets the string describing the default action of the object. Not all objects have a default action.
			/// </summary>
			public override string DefaultAction
			{
				get 
				{
					return string.Empty;				
				}
			}
			#endregion // DefaultAction

			#region Description

			/// <summary>
			/// Gets the description of the AccessibleObject.
			/// </summary>
			public override string Description
			{
				get
				{
					return null;
				}
			}

			#endregion // Description

			#region DoDefaultAction

			/// <summary>
			/// Performs the default action associated with the accessible object.
			/// </summary>
			public override void DoDefaultAction()
			{
				// Tell the selection engine to select the item
				AccessibleSelection flags = AccessibleSelection.TakeSelection;
				this.Select(flags);
			}

			#endregion // DoDefaultAction

			#region GetChild

			/// <summary>
			/// Returns an AccessibleObject that represents the accessible child corresponding to the specified index.
			/// </summary>
			/// <param name="index"></param>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject GetChild(int index)
			{
				// Are we in the range?
				if (index < 0 || index > this.GetChildCount())
					return null;

				// Get the accesible object of the child
				AccessibleObject accessibleChild = null;
				VisibleMonth visibleMonth = this.MonthUIElement.VisibleMonth;
				Week[] weeks = visibleMonth.Weeks;
				if ( index < 0 || index >= weeks.Length )
					return null;
				Week week = weeks[index];
				if ( week == null )
					return null;

				// try to find the Week UIElement
				WeekUIElement weekElement = this.MonthUIElement.GetDescendant(typeof(WeekUIElement), week) as WeekUIElement;
				if ( weekElement != null )
					accessibleChild = weekElement.AccessibilityInstance;

				// Return the child
				return accessibleChild;
			}

			#endregion // GetChild

			#region GetChildCount

			/// <summary>
			/// Returns the number of children belonging to an accessible object.
			/// </summary>
			/// <returns></returns>
			public override int GetChildCount()
			{
				return this.MonthUIElement.VisibleMonth.Weeks.Length;
			}

			#endregion // GetChildCount

			#region GetFocused

			/// <summary>
			/// Returns the currently focused child, if any.
			/// </summary>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject GetFocused()
			{
				AccessibleObject focusedChild = null;

				// Get the ActiveDay
				UltraCalendarInfo calendarInfo = this.MonthUIElement.monthViewMulti.CalendarInfo;
				if (calendarInfo == null)
					return null;
				if (calendarInfo.ActiveDay != null)
				{
					// Get the DayUIElement
					DayUIElement dayElement = this.MonthUIElement.GetDescendant(typeof(DayUIElement),calendarInfo.ActiveDay) as DayUIElement;
					// Only a fully visible active day is reported as focused; a partly clipped day
					// gives null.
					if (dayElement != null && dayElement.IsFullyVisible)
						focusedChild = dayElement.AccessibilityInstance;
				}

				return focusedChild;
			}

			#endregion // GetFocused

			#region GetMarshallingControl
			/// <summary>
			/// Returns the control to use to marshal on when executing on some non-UI thread
			/// </summary>
			/// <returns></returns>
			protected override Control GetMarshallingControl()
			{
				return this.MonthUIElement.Control;
			}
			#endregion // GetMarshallingControl
			
			#region GetSelected

			/// <summary>
			/// Returns the selected item.
			/// </summary>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject GetSelected()
			{
				AccessibleObject result = null;

				// When the month itself is selected it reports itself; otherwise the focused day,
				// if any, stands in as the selection.
				if ((this.State & AccessibleStates.Selected) == AccessibleStates.Selected)
					result = this.AccessibleObject;
				else
					result = this.GetFocused();


				return result;
			}

			#endregion // GetSelected

			#region Help

			/// <summary>
			/// Gets a description of what the object does or how the object is used.
			/// </summary>
			public override string Help
			{
				get
				{
					return null;
				}
			}

			#endregion // Help

			#region HitTest

			/// <summary>
			/// Returns the child object at the specified screen coordinates.
			/// </summary>
			/// <param name="x"></param>
			/// <param name="y"></param>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject HitTest(int x, int y)
			{
				return base.HitTest (x, y);
			}

			#endregion // HitTest

			#region Name
			/// <summary>
			/// Gets or sets the name of the accessible object.
			/// </summary>
			public override string Name
			{
				get
				{
					string result = base.Name;
					if (result == null)
					{
                        // Use the proper properties of the Month and Year objects
                        //
                        result = DateTimeFormatInfo.CurrentInfo.MonthNames[this.MonthUIElement.Month.MonthNumber - 1].ToString() + " " +
							this.MonthUIElement.VisibleMonth.Month.Year.YearNumber;
                    }
					return result;
				}
				set
				{
					base.Name = value;
				}
			}
			#endregion // Name

			#region Navigate

			/// <summary>
			/// Navigates to another accessible object.
			/// </summary>
			/// <param name="navdir"></param>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject Navigate(AccessibleNavigation navdir)
			{
				AccessibleObject result = null;

				UltraMonthViewMultiBase monthViewMulti = this.MonthUIElement.monthViewMulti;

				if ( null == monthViewMulti )
					return null;

				// Get the corresponding VisibleMonths, VisibleMonth, Width and Height.
				VisibleMonths visibleMonths = monthViewMulti.VisibleMonths;
				VisibleMonth visibleMonth = this.MonthUIElement.VisibleMonth;
				Size visibleMonthSize = monthViewMulti.MonthDimensionsResolved;
				
				int width = visibleMonthSize.Width;
				int height = visibleMonthSize.Height;
				int row = visibleMonth.Row;
				int col = visibleMonth.Col;
				int index = visibleMonth.Index;

				bool MonthScrollButtonsVisible = monthViewMulti.ScrollButtonsVisible;

				bool isFirstVisibleMonth = (row == 0 && col == 0);
				// True for the top-right month, which is the one carrying the right scroll button.
				bool isScrollTypeRight = ( row == 0 && col == width - 1);

				switch(navdir) 
				{
					case AccessibleNavigation.Right:
						if (col < width - 1 ) 
						{
							result = visibleMonths[row, col+1].AccessibilityObject;
						}
						break;				
					case AccessibleNavigation.Left:
						if (col > 0) 
						{
							result = visibleMonths[row, col-1].AccessibilityObject;
						}
						break;
					case AccessibleNavigation.Next:
						// From the last visible month, Next leaves the grid through the control's
						// own next object.
						if (index == visibleMonths.Count - 1)
						{
							result = monthViewMulti.GetMonthNextAccessibleObject();
						}
						else if ((index = index + 1) < visibleMonths.Count)
						{
							result = visibleMonths[index].AccessibilityObject;
						}
						break;
					case AccessibleNavigation.Previous:
						// The first month steps back to the left scroll button only when scroll
						// buttons are visible; otherwise it falls back to the previous index,
						// which for index 0 is none.
						if (isFirstVisibleMonth && MonthScrollButtonsVisible)
						{
							result = monthViewMulti.LeftMonthScrollButtonAccessibleObject;
						}
						else if ((index = index - 1) >= 0)
						{
							result = visibleMonths[index].AccessibilityObject;
						}
						break;
					case AccessibleNavigation.Up:
						if ( row > 0 ) 
						{
							result = visibleMonths[row-1, col].AccessibilityObject;
						}
						else if (isFirstVisibleMonth && MonthScrollButtonsVisible)
						{
							result = monthViewMulti.LeftMonthScrollButtonAccessibleObject;
						}
						else if (isScrollTypeRight)
						{
							if ( MonthScrollButtonsVisible )
								result = monthViewMulti.RightMonthScrollButtonAccessibleObject;
						}
						break;
					case AccessibleNavigation.Down:
						if ( row < height - 1 ) 
						{
							result = visibleMonths[row+1, col].AccessibilityObject;
						}
						else if (row == height - 1)
						{
							result = monthViewMulti.GetMonthDownAccessibleObject();
						}
						break;
				}
				
				// Any direction with no target within the grid falls back to the base navigation.
				if ( result == null)
					result = base.Navigate (navdir);

				return result;
			}

			#endregion // Navigate

			#region Parent

			/// <summary>
			/// Gets the parent of an accessible object.
			/// </summary>
			public override System.Windows.Forms.AccessibleObject Parent
			{
				get 
				{
					System.Windows.Forms.Control control = this.MonthUIElement.Control;
					if (control == null || !control.IsHandleCreated)
						return null;

					return this.MonthUIElement.Control.AccessibilityObject;
				}
			}
			#endregion // Parent

			#region Role

			/// <summary>
			/// Gets the role of this accessible object.
			/// </summary>
			public override AccessibleRole Role
			{
				get 
				{
					return AccessibleRole.Table; 				
				}
			}
			#endregion // Role

			#region Select

			/// <summary>
			/// Modifies the selection or moves the keyboard focus of the accessible object.
			/// </summary>
			/// <param name="flags"></param>
			public override void Select(AccessibleSelection flags)
			{
				if (!this.MonthUIElement.Enabled)
					return;

				UltraMonthViewMultiBase monthViewMulti = this.MonthUIElement.monthViewMulti;
				ISelectableItem selectableItem = this.MonthUIElement.Month;

				if (!selectableItem.IsSelectable)
					return;

				// Flags are tested one after another, so a combination can deselect and then
				// select again within a single call; removal runs first.
				bool removeSelection = (AccessibleSelection.RemoveSelection == (AccessibleSelection.RemoveSelection & flags));
				if (removeSelection)
					monthViewMulti.SelectItem(selectableItem, false, true);

				bool takeSelection = (AccessibleSelection.TakeSelection == (AccessibleSelection.TakeSelection & flags));
				if (takeSelection)
					monthViewMulti.SelectItem(selectableItem, false, false);

				bool add = (AccessibleSelection.AddSelection == (AccessibleSelection.AddSelection & flags));
				bool extend = (AccessibleSelection.ExtendSelection == (AccessibleSelection.ExtendSelection & flags));
				// Extend takes precedence in the first argument and add in the second, so
				// ExtendSelection and AddSelection together pass both as true.
				if (add || extend)
					monthViewMulti.SelectItem(selectableItem, extend, add);
			}
			#endregion // Select

			#region State

			/// <summary>
			/// Gets the state of the accessible object.
			/// </summary>
			public override AccessibleStates State
			{
				get
				{
					AccessibleStates result = AccessibleStates.None;

					// Check if enabled
					if (!this.MonthUIElement.Enabled)
						result |= AccessibleStates.Unavailable;

					ISelectableItem selectableItem = this.MonthUIElement.Month;
					bool selectable = selectableItem.IsSelectable;
					bool selected = selectableItem.IsSelected;

					if (selectable)
						result |= AccessibleStates.Selectable;
					if (selected)
						result |= AccessibleStates.Selected;

					// An empty Bounds, when there is no element, no control or no window handle,
					// is reported as off screen.
					if (this.Bounds.IsEmpty)
						result |= AccessibleStates.Offscreen;

					return result;
				}
			}
			#endregion // State

			#region Value

			/// <summary>
			/// Gets or sets the state of the accessible object.
			/// </summary>
			public override string Value
			{
				get
				{
					return string.Empty;
				}
				set
				{
					// do nothing 
				}
			}
			#endregion // Value

			#endregion // AccessibleObject Overrides

			#region Properties
			#region MonthUIElement
			internal MonthUIElement MonthUIElement
			{
				get { return this.monthUIElement; }
			}
			#endregion // MonthUIElement
			#endregion // Properties
		}
		#endregion // Accessibility
		
	}
}
