/*
 * Builds and describes one owner's column in a month or week view. Layout stacks an optional owner
 * header and then, for the month view only, an optional day-of-week header. Beside a week-number
 * strip that only the first column gets, a month area or week area fills the rest. Each Add helper
 * returns the height or width it used, so the next piece is offset by that amount, and children
 * are reused by type from the previous layout. For accessibility, OwnerAccessibleObject exposes
 * the header drop-down button and the month area as children, and at the first and last columns it
 * routes navigation to the control's scroll buttons or activities.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// Represents a parent and container element for elements associated with an <see cref="Owner"/>.
	/// </summary>
	public class OwnerUIElement : UIElement
	{
		/// <summary>
		/// Owner shown by this column. Initialize also stores it as PrimaryContext, which the
		/// accessible object compares against the control's first and last visible owners.
		/// </summary>
		private Owner owner;
		private	UltraMonthViewSingleBase ultraMonthViewSingleBase;
        /// <summary>
        /// Cached accessible object; it is only filled for UltraMonthViewSingle controls.
        /// </summary>
        private AccessibleObject accessibleObject;

        // The visible position of the owner within the control.
        //
        private int visiblePosition = -1;

        /// <summary>
		/// Initializes a new <see cref="OwnerUIElement"/>
		/// </summary>
		/// <param name="parent">The parent element.</param>
		/// <param name="owner">The associated day.</param>
        public OwnerUIElement(UIElement parent, Owner owner, int visiblePosition)
            : base(parent)
		{
            // Shares Initialize with the reuse path in the parent's layout, so new and recycled
            // elements get owner, context and position set the same way.
            this.Initialize(owner, visiblePosition);
		}

        /// <summary>
        /// Initializes the <see cref="OwnerUIElement"/>
        /// </summary>
        /// <param name="owner">The associated owner.</param>
        public void Initialize(Owner owner, int visiblePosition)
        {
            this.owner = owner;
            // PrimaryContext lets context-based lookups, and IsFirstVisibleOwner and
            // IsLastVisibleOwner, match this element to its Owner.
            base.PrimaryContext = owner;
            // On-screen column index, 0 for the leftmost column. The pre-week strip is only added
            // at 0, and the owner header receives this value.
            this.visiblePosition = visiblePosition;
        }

		/// <summary>
		/// Returns the associated <see cref="Owner"/>.
		/// </summary>
		public Owner		Owner { get { return this.owner; } }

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
        /// Returns the index into the visible collection.
        /// </summary>
        public int VisiblePosition
        {
            get { return this.visiblePosition; }
        }

		/// <summary>
		/// Returns the element's border style.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get { return UIElementBorderStyle.None; }
		}


		/// <summary>
		/// Adds one or more child elements to the element.
		/// </summary>
		protected override void PositionChildElements()
		{
            // Keeps the previous children so the helpers below can extract and reuse matching
            // instances, then clears the field before rebuilding.
            UIElementsCollection oldElements = this.childElementsCollection;
			this.childElementsCollection = null;

            Rectangle rectInsideBorders = this.RectInsideBorders;
			int totalHeight = 0;
			int totalWidth = 0;

			// owner header area
            totalHeight += this.AddOwnerHeaderUIElement(oldElements, rectInsideBorders);

			Rectangle rect = rectInsideBorders;
			rect.Y += totalHeight;

            // day of week header area
            totalHeight += this.AddDayOfWeekHeaderAreaUIElement(oldElements, rect);

			// With the inner rect at Y 0 and height 300, a 20-pixel owner header and an 18-pixel
			// day-of-week header, the area below starts at Y 38 with height 262.
			rect = rectInsideBorders;
			rect.Y += totalHeight;
			rect.Height -= totalHeight;

            // pre week area
            totalWidth += this.AddPreWeekAreaUIElement(oldElements, rect);

			// month/week area
			UIElement monthWeekUIElement = null;
            // The control's concrete type decides which content element fills the column: a month
            // area for UltraMonthViewSingle, a week area for UltraWeekView.
            UltraMonthViewSingle monthViewSingle = this.UltraMonthViewSingleBase as UltraMonthViewSingle;
            UltraWeekView weekView = this.UltraMonthViewSingleBase as UltraWeekView;

			if (monthViewSingle != null)
			{
                MonthAreaUIElement existingElement = UIElement.ExtractExistingElement(oldElements, typeof(MonthAreaUIElement), true) as MonthAreaUIElement;

                // A reused month area keeps its existing state; a new one is made only when the
                // old layout had none.
                if (existingElement == null)
                    existingElement = new MonthAreaUIElement(this);

                monthWeekUIElement = existingElement;
			}
			else if (weekView != null)
			{
				Infragistics.Win.UltraWinSchedule.WeekView.WeekAreaUIElement existingElement = UIElement.ExtractExistingElement(oldElements, typeof(Infragistics.Win.UltraWinSchedule.WeekView.WeekAreaUIElement), true) as Infragistics.Win.UltraWinSchedule.WeekView.WeekAreaUIElement;

				// The week area is created for the control's VisibleWeek only when none could be
				// reused; a reused one is not given the week again here.
				if (existingElement == null)
					existingElement = new Infragistics.Win.UltraWinSchedule.WeekView.WeekAreaUIElement(this, weekView.VisibleWeek);

				monthWeekUIElement = existingElement;
			}

			// The content area takes what is left after the headers above and the week-number
			// strip on the left. For example, a 30-pixel strip and 38 pixels of headers in a 200
			// by 300 rect at the origin give X 30, Y 38, width 170 and height 262.
			rect = rectInsideBorders;
            rect.X += totalWidth;
			rect.Y += totalHeight;
			rect.Width -= totalWidth;
			rect.Height -= totalHeight;

			monthWeekUIElement.Rect = rect;

			this.ChildElements.Add(monthWeekUIElement);
		}

		/// <summary>
		/// Initializes the appearance of the element.
		/// </summary>
		/// <param name="appearance">The appearance structure to initialize.</param>
		/// <param name="requestedProps">The properties that are needed.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// The whole owner column resolves its appearance through the owner header appearance
			// for this Owner.
			this.UltraMonthViewSingleBase.ResolveOwnerHeaderAppearance(this.Owner, ref appearance, ref requestedProps);
		}

        /// <summary>
        /// Adds the OwnerHeaderUIElement
        /// </summary>
        /// <param name="oldElements">The existing elements</param>
        /// <param name="rect">Available area</param>
        /// <returns>Vertical area occupied by the OwnerHeaderUIElement</returns>
        private int AddOwnerHeaderUIElement(UIElementsCollection oldElements, Rectangle rect)
        {
            // Returning 0 leaves the next piece at the top of the column.
            if (!this.UltraMonthViewSingleBase.ShowOwnerHeaderResolved)
                return 0;

            OwnerHeaderUIElement ownerHeaderUIElement = UIElement.ExtractExistingElement(oldElements, typeof(OwnerHeaderUIElement), true) as OwnerHeaderUIElement;

            // A reused header is re-initialized because it may now stand for a different owner or
            // column.
            if (ownerHeaderUIElement == null)
                ownerHeaderUIElement = new OwnerHeaderUIElement(this, this.owner, this.visiblePosition);
            else
                ownerHeaderUIElement.Initialize(this.owner, this.visiblePosition);

            // The height comes from the control's OwnerHeaderHeight, not from measuring content.
            int totalHeight = this.UltraMonthViewSingleBase.OwnerHeaderHeight;

            Rectangle rectInsideBorders = rect;
            rectInsideBorders.Height = totalHeight;
            ownerHeaderUIElement.Rect = rectInsideBorders;

            this.ChildElements.Add(ownerHeaderUIElement);

            // The caller adds this to its running height so the day-of-week header starts just
            // below.
            return totalHeight;
        }

        /// <summary>
        /// Adds the DayOfWeekHeaderAreaUIElement
        /// </summary>
        /// <param name="oldElements">The existing elements</param>
        /// <param name="rect">Available area</param>
        /// <returns>Vertical area occupied by the DayOfWeekHeaderAreaUIElement</returns>
        private int AddDayOfWeekHeaderAreaUIElement(UIElementsCollection oldElements, Rectangle rect)
        {
            // Day-of-week headers exist only in the month view; the week view gets 0 here.
            if (!(this.UltraMonthViewSingleBase is UltraMonthViewSingle))
                return 0;

            UltraMonthViewSingle monthViewSingle = this.UltraMonthViewSingleBase as UltraMonthViewSingle;

            if (!monthViewSingle.DayOfWeekHeadersVisible) 
                return 0;

            // Only the height of the control's generic header rect is used; left, top and width
            // come from the available area, so the header spans this column.
            Rectangle rectGenericDayOfWeekHeader = monthViewSingle.GetGenericDayOfWeekHeaderRect();

            rectGenericDayOfWeekHeader = new Rectangle(rect.Left, rect.Top, rect.Width, rectGenericDayOfWeekHeader.Height);
            DayOfWeekHeaderAreaUIElement dayOfWeekHeaderAreaUIElement = this.GetDayOfWeekHeaderAreaUIElement(oldElements);
            dayOfWeekHeaderAreaUIElement.Rect = rectGenericDayOfWeekHeader;
            this.ChildElements.Add(dayOfWeekHeaderAreaUIElement);

            // The caller adds this height so the pre-week strip and content area start below the
            // header.
            return rectGenericDayOfWeekHeader.Height; 
        }

        /// <summary>
        /// Adds the PreWeekAreaUIElement
        /// </summary>
        /// <param name="oldElements">The existing elements</param>
        /// <param name="rect">Available area</param>
        /// <returns>Horizontal area occupied by the PreWeekAreaUIElement</returns>
        private int AddPreWeekAreaUIElement(UIElementsCollection oldElements, Rectangle rect)
        {
            // Only the column at visible position 0 gets the week-number strip. Other columns, and
            // the week view, return 0 width.
            if (!(this.UltraMonthViewSingleBase is UltraMonthViewSingle) || this.visiblePosition != 0)
                return 0;

            UltraMonthViewSingle monthViewSingle = this.UltraMonthViewSingleBase as UltraMonthViewSingle;

            if (!monthViewSingle.WeekNumbersVisible)
                return 0;

            // The strip keeps the full remaining height of the rect passed in; only its width
            // comes from the control.
            int preWeekViewWidth = monthViewSingle.GetPreWeekAreaWidth();
            rect.Width = preWeekViewWidth;
            PreWeekAreaUIElement preWeekAreaUIElement = this.GetPreWeekAreaUIElement(oldElements);
            preWeekAreaUIElement.Rect = rect;
            this.ChildElements.Add(preWeekAreaUIElement);

            return preWeekViewWidth;
        }

        /// <summary>
        /// Gets the DayOfWeekHeaderAreaUIElement
        /// </summary>
        /// <param name="oldElements">Existing elements</param>
        /// <returns>A DayOfWeekHeaderAreaUIElement</returns>
        private DayOfWeekHeaderAreaUIElement GetDayOfWeekHeaderAreaUIElement(UIElementsCollection oldElements)
        {
            DayOfWeekHeaderAreaUIElement existingElement = UIElement.ExtractExistingElement(oldElements, typeof(DayOfWeekHeaderAreaUIElement), true) as DayOfWeekHeaderAreaUIElement;
            
            // A new element is created only when the previous layout had none of this type.
            if (existingElement == null)
                existingElement = new DayOfWeekHeaderAreaUIElement(this);

            return existingElement;
        }

        /// <summary>
        /// Gets the PreWeekAreaUIElement
        /// </summary>
        /// <param name="oldElements">Existing elements</param>
        /// <returns>A PreWeekAreaUIElement</returns>
        private PreWeekAreaUIElement GetPreWeekAreaUIElement(UIElementsCollection oldElements)
        {
            PreWeekAreaUIElement existingElement = UIElement.ExtractExistingElement(oldElements, typeof(PreWeekAreaUIElement), true) as PreWeekAreaUIElement;

            if (existingElement == null)
                existingElement = new PreWeekAreaUIElement(this);

            return existingElement;
        }

        #region IsAccessibleElement

        /// <summary>
        /// Indicates whether the element is accessible. Derived class can override this to
        /// indicate whether the element supports accessibility. The base class <see cref="UIElement"/>
        /// return false.
        /// </summary>
        public override bool IsAccessibleElement
        {
            get
            {
                // Marks owner columns as accessible so the element's AccessibilityInstance is
                // used.
                return true;
            }
        }

        #endregion

        #region AccessibilityInstance

        /// <summary>
        /// Returns an AccessibleObject for this element
        /// </summary>
        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                // cache the instance
                if (this.accessibleObject == null)
                {
                    // Month views supply the object through CreateAccessibilityInstance, and it is
                    // cached. For other controls a new OwnerAccessibleObject is built on each call
                    // and not stored.
                    UltraMonthViewSingle monthViewSingle = this.Control as UltraMonthViewSingle;

                    if (monthViewSingle != null)
                        this.accessibleObject = monthViewSingle.CreateAccessibilityInstance(this);
                    else
                        return new OwnerAccessibleObject(this).AccessibleObject;
                }
                return this.accessibleObject;
            }
        }
        #endregion 

        #region UIRole

        /// <summary>
        /// Returns the UIRole for this element.
        /// </summary>
        public override Infragistics.Win.AppStyling.UIRole UIRole
        {
            get
            {
                // The styling role is looked up in the schedule control's role table as the
                // ScheduleOwner role.
                return (this.Control as UltraScheduleControlBase).ScheduleControlRole
                    .GetRole(ScheduleControlBaseApplicationStylingRole.ScheduleOwner);
            }
        }

        #endregion //UIRole

        #region OwnerAccessibleObject

        /// <summary>
        /// Accessible object for Owner elements.
        /// </summary>
        public class OwnerAccessibleObject : UIElementAccessibleObject
        {
            /// <summary>
            /// Element whose control, owner and descendants back every answer this object gives.
            /// </summary>
            private OwnerUIElement			ownerUIElement;

            /// <summary>
            /// Initializes a new OwnerAccessibleObject
            /// </summary>
            /// <param name="ownerUIElement">Owner ui element</param>
            public OwnerAccessibleObject(OwnerUIElement ownerUIElement) : base (ownerUIElement,  AccessibleRole.Grouping, ownerUIElement.owner.Name  )
            {
                if ( ownerUIElement == null )
                    throw new ArgumentNullException("ownerUIElement");

                this.ownerUIElement = ownerUIElement;
            }

            /// <summary>
            /// Returns child at specified index.
            /// </summary>
            /// <param name="index">Index of the element to return.</param>
            /// <returns>Child AccessibleObject.</returns>
            public override AccessibleObject GetChild (int index)
            {
                // Only UltraMonthViewSingle has children here; other controls report none.
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;
                if ( null == cCtrl )
                    return null;

                // Child order is the header drop-down button first, when owners display separately
                // with drop-down navigation, then the month area. With the button, index 0 returns
                // the button, index 1 becomes 0 after the decrement and returns the month area,
                // and index 2 returns null.
                if ( cCtrl.OwnerDisplayStyle == OwnerDisplayStyle.Separate )
                {
                    if ( cCtrl.OwnerNavigationStyle == OwnerNavigationStyle.DropDown || cCtrl.OwnerNavigationStyle == OwnerNavigationStyle.DropDownAndScrollbar )
                    {
                        if ( index == 0 )
                            return this.GetOwnerHeaderDropDownButtonAccessibleObject( );
                        index--;
                    }
                }

                if ( index == 0 )
                {
                    UIElement monthUIElement = this.ownerUIElement.GetDescendant(typeof(MonthAreaUIElement));
                    return monthUIElement.AccessibilityInstance;
                }

                return null;
            }

            /// <summary>
            /// Returns number of children associated with this object
            /// </summary>
            /// <returns>Child count.</returns>
            public override int GetChildCount ()
            {
                // Counts the same way GetChild indexes: 1 for the drop-down button under the same
                // conditions, plus 1 when a MonthAreaUIElement descendant exists, so the result is
                // 0 to 2.
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;
                if ( null == cCtrl )
                    return 0;

                int ret = 0;
                if ( cCtrl.OwnerDisplayStyle == OwnerDisplayStyle.Separate )
                {
                    if ( cCtrl.OwnerNavigationStyle == OwnerNavigationStyle.DropDown || cCtrl.OwnerNavigationStyle == OwnerNavigationStyle.DropDownAndScrollbar )
                        ret = 1;
                }

                UIElement monthUIElement = this.ownerUIElement.GetDescendant( typeof( MonthAreaUIElement ) );
                ret += null != monthUIElement ? 1 : 0;

                return ret;
            }

            /// <summary>
            /// Returns currently focused element.
            /// </summary>
            /// <returns></returns>
            public override AccessibleObject GetFocused()
            {
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;
                if ( null == cCtrl )
                    return null;

                Day activeDay = cCtrl.CalendarInfo.ActiveDay;

                // Only one control in the application can have focus, not an individual
                // element within the control, so defer to the month area.
                // 
                MonthAreaUIElement monthUIElement = this.ownerUIElement.GetDescendant( typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;
                // Returns null when the month area or its accessible object is missing.
                return null != monthUIElement && null != monthUIElement.AccessibilityInstance
                    ? monthUIElement.AccessibilityInstance.GetFocused( ) : null;
            }

            /// <summary>
            /// Returns currently selected elements.
            /// </summary>
            /// <returns></returns>
            public override AccessibleObject GetSelected()
            {
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;
                if ( null == cCtrl )
                    return null;

                Day activeDay = cCtrl.CalendarInfo.ActiveDay;
                // Looks for the DayUIElement under this column whose context is the active day;
                // null when none is found.
                DayUIElement activeDayUIElem = this.ownerUIElement.GetDescendant( typeof( DayUIElement ), activeDay )
                    as DayUIElement;

                return null != activeDayUIElem ? activeDayUIElem.AccessibilityInstance.GetSelected( ) : null;
            }

            /// <summary>
            /// Navigates to another accessible object.
            /// </summary>
            /// <param name="navdir"></param>
            /// <returns></returns>
            public override AccessibleObject Navigate(AccessibleNavigation navdir)
            {
                // Up leaves the column toward the owner-header scroll buttons at the edge columns.
                // Next and Previous become Right and Left, except that Next from the last column
                // goes to the activities and Previous from the first goes to a scroll button.
                switch ( navdir )
                {
                    case AccessibleNavigation.Up:
                        // With a single visible owner both checks hold, and this first one wins,
                        // returning the button asked for with previous set to true.
                        if ( this.IsFirstVisibleOwner( ) )
                            return this.GetOwnerHeaderScrollButtonAccessibleObject( true );

                        if ( this.IsLastVisibleOwner( ) )
                            return this.GetOwnerHeaderScrollButtonAccessibleObject( false );

                        // A middle column passes Up unchanged to the base navigation.
                        break;

                    case AccessibleNavigation.Next:
                        if ( this.IsLastVisibleOwner( ) )
                            return this.GetActivitiesAccessibleObject( );

                        navdir = AccessibleNavigation.Right;
                        break;

                    case AccessibleNavigation.Previous:
                        if ( this.IsFirstVisibleOwner( ) )
                            return this.GetOwnerHeaderScrollButtonAccessibleObject( false );

                        navdir = AccessibleNavigation.Left;
                        break;
                }

                return base.Navigate( navdir );
            }

            /// <summary>
            /// Parent control.
            /// </summary>
            public override AccessibleObject Parent
            {
                get
                {
                    // The parent is the control's own accessible object, or null with no control.
                    if ( null == this.ownerUIElement.Control )
                        return null;

                    return this.ownerUIElement.Control.AccessibilityObject;
                }
            }

            /// <summary>
            /// Modifies current selection.
            /// </summary>
            /// <param name="flags"></param>
            public override void Select(AccessibleSelection flags)
            {
                if ( null == this.ownerUIElement.Control )
                    return;

                // Only TakeFocus has an effect: it makes this owner the control's ActiveOwner.
                // Other selection flags are ignored.
                if ( ( flags & AccessibleSelection.TakeFocus ) == AccessibleSelection.TakeFocus )
                    ( (UltraMonthViewSingleBase)this.ownerUIElement.Control ).ActiveOwner = (Owner)this.ownerUIElement.owner;
            }

            /// <summary>
            /// Returns state of AccessibleObject
            /// </summary>
            public override AccessibleStates State
            {
                get
                {
                    AccessibleStates ret = AccessibleStates.None;
                    UltraMonthViewSingleBase cCtrl = this.ownerUIElement.Control as UltraMonthViewSingleBase;
                    if ( null == cCtrl )
                        return ret;

                    Owner cOwn = (Owner)this.ownerUIElement.owner;
                    // Disabled takes precedence. An enabled visible control reports Focusable,
                    // plus Focused when this owner is the active one, and an enabled hidden
                    // control reports Invisible.
                    if ( !cCtrl.Enabled )
                        ret |= AccessibleStates.Unavailable;
                    else if ( cCtrl.Visible )
                    {
                        ret |= AccessibleStates.Focusable;
                        if ( ((Owner)cCtrl.ActiveOwner) == cOwn )
                            ret |= AccessibleStates.Focused;
                    }
                    else
                        ret |= AccessibleStates.Invisible;

                    // Make sure that all the scrolled out owners get marked as offscreen
                    // by checking whether the bounds are empty.
                    // 
                    if ( this.Bounds.IsEmpty )
                        ret |= AccessibleStates.Offscreen;

                    return ret;
                }
            }

            #region Private Methods

            private AccessibleObject GetOwnerHeaderDropDownButtonAccessibleObject()
            {
                // Null when no drop-down button element is laid out under this column.
                UIElement dropDownButtonUIElem = this.ownerUIElement.GetDescendant( typeof( OwnerHeaderDropDownButtonUIElement ) );
                return null != dropDownButtonUIElem ? dropDownButtonUIElem.AccessibilityInstance : null;
            }

            private bool IsFirstVisibleOwner( )
            {
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;

                if ( null != cCtrl && null != cCtrl.UIElement )
                {
                    // Compares the PrimaryContext set in Initialize with the control's first
                    // visible owner; false when the control is not a month view or has no
                    // UIElement.
                    Owner cOwn = this.ownerUIElement.PrimaryContext as Owner;
                    Owner visOwn = cCtrl.GetFirstVisibleOwner( );

                    return cOwn == visOwn;
                }

                return false;
            }

            private bool IsLastVisibleOwner( )
            {
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;

                if ( null != cCtrl && null != cCtrl.UIElement )
                {
                    // Same comparison against the control's last visible owner, with the same
                    // false cases.
                    Owner cOwn = this.ownerUIElement.PrimaryContext as Owner;
                    Owner visOwn = cCtrl.GetLastVisibleOwner( );

                    return cOwn == visOwn;
                }

                return false;
            }

            private AccessibleObject GetOwnerHeaderScrollButtonAccessibleObject( bool previous )
            {
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;
                if ( null == cCtrl )
                    return null;

                // previous selects which of the control's owner-header scroll buttons is returned;
                // null for controls that are not month views.
                return cCtrl.GetOwnerHeaderScrollButtonAccessibleObject( previous );
            }

            private AccessibleObject GetActivitiesAccessibleObject()
            {
                UltraMonthViewSingle cCtrl = this.ownerUIElement.Control as UltraMonthViewSingle;
                if ( null == cCtrl )
                    return null;

                // Target of Next from the last column; null when the control is not a month view.
                return cCtrl.ActivitiesAccessibleObject;
            }

            #endregion // Private Methods
        }
        #endregion // OwnerAccessibleObject
    }
}
