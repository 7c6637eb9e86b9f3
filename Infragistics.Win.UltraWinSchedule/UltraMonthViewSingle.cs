namespace Infragistics.Win.UltraWinSchedule
{
	using System;
	using System.Drawing;
    using System.Drawing.Text;
	using System.Windows.Forms;
	using System.ComponentModel;
	using System.Drawing.Design;
    using System.Globalization;
    using System.Drawing.Drawing2D;
    using Infragistics.Shared;
	using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinScrollBar;
    using Infragistics.Win.UltraWinSchedule.MonthViewSingle;
    using Infragistics.Win.AppStyling;

	/// <summary>
	/// Displays a calendar based on the Outlook month view.
	/// </summary>
	[ DefaultProperty( "Name" ) ]
	[ DefaultEvent( "Click" ) ]
	[ LocalizedDescription("LD_UltraMonthViewSingle")]
	[ LicenseProvider( typeof( Infragistics.Shared.UltraLicenseProvider ) )]
	[ Infragistics.Shared.UltraLicense( "UltraMonthViewSingle" ) ]
    [ToolboxBitmap(typeof(UltraCalendarInfo), "ToolboxBitmaps.CLR2.UltraMonthViewSingle.bmp")]
    [Designer(typeof(UltraMonthViewSingleDesigner))]
	public class UltraMonthViewSingle : UltraMonthViewSingleBase, IUltraLicensedComponent
	{
        #region Private Members
        private const DayDisplayStyleEnum defaultDayOfWeekHeaderDisplayStyle = DayDisplayStyleEnum.Auto;
        private const UIElementBorderStyle defaultBorderStyleDayOfWeekHeader = UIElementBorderStyle.Default;
        private const bool defaultDayOfWeekHeadersVisible = true;
        private const int defaultScrollChangeLarge = 5;
        private const UIElementBorderStyle defaultBorderStyleWeekNumber = UIElementBorderStyle.Default;
        private const YearDisplayStyleEnum defaultYearDisplayStyle = YearDisplayStyleEnum.FirstDayOfYear;
        private const bool defaultWeekNumbersVisible = false;

		private bool recalcFirstVisibleDay = true;
		private UltraMonthViewSingleUIElement mainElement = null;
		private UIElementBorderStyle borderStyleDayOfWeekHeader = UIElementBorderStyle.Default;
		private UIElementBorderStyle borderStyleWeekNumber = UIElementBorderStyle.Default;
		private DayDisplayStyleEnum dayOfWeekHeaderDisplayStyle = DayDisplayStyleEnum.Auto;
		private bool dayOfWeekHeadersVisible = true;
		private const int defaultVisibleWeeks = 5;
		private int scrollChangeLarge = 5;
		private bool weekNumbersVisible = false;
		private int visibleWeeks = defaultVisibleWeeks;
        private KeyActionMappings keyActionMappings = null;
		private DateTime firstVisibleDay;
		private const WeekendDisplayStyleEnum defaultWeekendDisplayStyle = WeekendDisplayStyleEnum.Compressed;
		/// <summary>
		/// Specifies clearly the scroll date. This date is the same as the initial value of the 
		/// vertical thumb. In other words, this is the starting date to be used for scroll calcuations.
		/// </summary>
		private DateTime scrollDate = new DateTime();
		private WeekendDisplayStyleEnum weekendDisplayStyle = defaultWeekendDisplayStyle;
		private YearDisplayStyleEnum yearDisplayStyle = defaultYearDisplayStyle;

		private bool sendAccessibilityFocusEventOnPaint = false;

        private AccessibleObject activitiesAccessibleObject = null;

        private MonthViewSingleBorderStyleCache borderStyleCache = null;
        #endregion Private Members

        #region Lifetime Management
		/// <summary>
		/// Initializes a new instance of the <see cref="UltraMonthViewSingle"/> class.
		/// </summary>
		public UltraMonthViewSingle()
		{
			// A missing license file is tolerated. license then stays null, which Dispose and the
			// License property allow for.
			try
			{
				license = LicenseManager.Validate( typeof( UltraMonthViewSingle ), this ) as UltraLicense;
			}
			catch ( System.IO.FileNotFoundException )
			{
			}
			mainElement = new UltraMonthViewSingleUIElement( this );
			// This sets the default size for a new control, 300 by 225 pixels.
			this.SetBoundsCore( 0, 0, 300, 225, BoundsSpecified.All );
		}
        #endregion Lifetime Management

        #region Appearance

        /// <summary>
        /// Resolves the appearance of the specified day of week header.
        /// </summary>
        /// <param name="dayOfWeek">Day of the week for the header.</param>
        /// <param name="appData">The structure to pass into</param>
        /// <param name="requestedProps">The flags indicating which properties in appData are being requested.</param>
        internal protected override void ResolveDayOfWeekHeaderAppearance(ref DayOfWeek dayOfWeek, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            UltraCalendarLook calendarLook = this.CalendarLook;
            ViewStyle viewStyle = this.ViewStyleResolved;
            bool vs2005 = ViewStyle.VisualStudio2005 == viewStyle;

            AppearanceData defaultAppData = new AppearanceData( );

            defaultAppData.ForeColor = SystemColors.ControlText;
            defaultAppData.TextHAlign = Infragistics.Win.HAlign.Center;
            defaultAppData.TextVAlign = Infragistics.Win.VAlign.Middle;
            defaultAppData.BorderColor = Color.Black;
            defaultAppData.BorderAlpha = Alpha.Opaque;			
			if ( vs2005 )
			{
                defaultAppData.BackColor = VisualStudio2005ColorTable.Colors.ToolbarGradientLight;
                defaultAppData.BackColor2 = VisualStudio2005ColorTable.Colors.ToolbarGradientDark;
			}
			else
			{
				defaultAppData.BackColor = SystemColors.ControlLight;
			}
            
            // Only real weekdays are resolved through the calendar look. Values from Others on
            // fall back to the font settings alone.
            if ( null != calendarLook && null !=dayOfWeek && dayOfWeek.DayOfTheWeek < DayOfWeekEnum.Others )
            {
                CalendarLook.ResolveDayOfWeekHeaderAppearance(this.ScheduleControlRole,
                    dayOfWeek.DayOfTheWeek, ref appData, ref requestedProps, ref defaultAppData);
            }
            
            this.ResolveRemainingFontSettings( ref appData, ref requestedProps );
        }

        /// <summary>
        /// Resolves the appearance for the specified date.
        /// </summary>
        /// <param name="date">The specified date.</param>
        /// <param name="appData">The settings to resolve into.</param>
        /// <param name="requestedProps">The flags indicating which properties in appData are being requested.</param>
        /// <param name="owner">The owner whose day is being resolved.</param>
        internal protected override void ResolveDayAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps, Owner owner)
        {
            UltraCalendarLook calendarLook = this.CalendarLook;
            ViewStyle viewStyle = this.ViewStyleResolved;
            bool vs2005 = ViewStyle.VisualStudio2005 == viewStyle;
			bool o2003 = ViewStyle.Office2003 == viewStyle;

            // Alternate months get a different background from the current style's color table, so
            // adjacent months are told apart.
            bool alternateMonth = this.IsDayInAlternateMonth( date );

            AppearanceData defaultAppData;
            defaultAppData = new AppearanceData();
            defaultAppData.BorderColor = SystemColors.ControlText;
            defaultAppData.BorderAlpha = Alpha.Opaque;
            defaultAppData.TextHAlign = Infragistics.Win.HAlign.Right;
            defaultAppData.TextVAlign = Infragistics.Win.VAlign.Middle;
            
            defaultAppData.ForeColor = SystemColors.ControlText;
            defaultAppData.TextHAlign = Infragistics.Win.HAlign.Right;
            defaultAppData.TextVAlign = Infragistics.Win.VAlign.Middle;

			if ( o2003 )
			{
				defaultAppData.BackColor = alternateMonth
					? Outlook2003Colors.NonWorkingHourTimeSlotBackColor
					: Outlook2003Colors.WorkingHourTimeSlotBackColor;
			}
			else if ( vs2005 )
			{
                defaultAppData.BackColor = 
					alternateMonth ? VisualStudio2005ColorTable.Colors.DockManagerTabAreaGradientDark
					: VisualStudio2005ColorTable.Colors.DockManagerTabAreaGradientLight;
			}
			else
			{
				defaultAppData.BackColor = alternateMonth ? SystemColors.ControlLight : SystemColors.Window;
			}

            // Pass the active day flag.
            //
            calendarLook.ResolveDayAppearance(
                this.ScheduleControlRole, date, ref appData, ref requestedProps, false, this.IsDayActive( date ), false, alternateMonth, this.CalendarInfo, ref defaultAppData, owner );

            this.ResolveRemainingFontSettings( ref appData, ref requestedProps );

            // The font and the fore color are not requested any further at this stage.
            requestedProps = requestedProps & ~( AppearancePropFlags.FontData | AppearancePropFlags.ForeColor );

        }

        /// <summary>
        /// Resolves the appearance for the header of the specified date.
        /// </summary>
        /// <param name="date"></param>
        /// <param name="appData"></param>
        /// <param name="requestedProps"></param>
        internal protected override void ResolveDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            UltraCalendarLook calendarLook = this.CalendarLook;
            ViewStyle viewStyle = this.ViewStyleResolved;
            bool vs2005 = ViewStyle.VisualStudio2005 == viewStyle;
			bool o2003 = ViewStyle.Office2003 == viewStyle;

            bool alternateMonth = this.IsDayInAlternateMonth( date );
            AppearanceData defaultAppData;
            defaultAppData = new AppearanceData();
            defaultAppData.BorderColor = SystemColors.ControlText;
            defaultAppData.BorderAlpha = Alpha.Opaque;
            defaultAppData.TextHAlign = Infragistics.Win.HAlign.Right;
            defaultAppData.TextVAlign = Infragistics.Win.VAlign.Middle;
            defaultAppData.ImageHAlign = Infragistics.Win.HAlign.Left;
            defaultAppData.ImageVAlign = Infragistics.Win.VAlign.Middle;

            // The header needs to be transparent so the 3D background can be painted.
            // 
            defaultAppData.BackColor = Color.Transparent;

            defaultAppData.ForeColor = SystemColors.ControlText;

            if ( o2003 || vs2005 )
            {
                // Only today's header gets a vertical gradient background in Office2003 and
                // VisualStudio2005 views. Other headers stay transparent over the day's
                // background.
                if ( date.Date == DateTime.Today )
                {
                    if ( o2003 )
                    {
                        defaultAppData.BackColor = alternateMonth
                            ? Outlook2003Colors.NonWorkingHourTimeSlotBackColor
                            : Outlook2003Colors.WorkingHourTimeSlotBackColor;
                    }
                    else
                    {
                        defaultAppData.BackColor = alternateMonth
                            ? VisualStudio2005ColorTable.Colors.DockManagerTabAreaGradientDark
                            : VisualStudio2005ColorTable.Colors.DockManagerTabAreaGradientLight;
                    }

                    // Without themes, the gradient ends in the plain control color.
                    if ( ThemesActive )
                    {
                        if ( o2003 )
                            defaultAppData.BackColor2 = Outlook2003Colors.GetTodayHeaderBackColor2( defaultAppData.BackColor );
                        else
                        {
                            defaultAppData.BackColor2 = VisualStudio2005ColorTable.Colors.HighlightNotPressedGradientLight;
                        }
                    }
                    else
                        defaultAppData.BackColor2 = SystemColors.Control;

                    defaultAppData.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
                }
                else
                {
                    defaultAppData.BackColor = Color.Transparent;
                }
            }

            calendarLook.ResolveDayHeaderAppearance(
                this.ScheduleControlRole, date, ref appData, ref requestedProps, false, this.IsDayActive( date ), alternateMonth, this.CalendarInfo, ref defaultAppData );

            this.ResolveRemainingFontSettings( ref appData, ref requestedProps );
        }

        /// <summary>
        /// Resolves the appearance of the selected day.
        /// </summary>
        /// <param name="date"></param>
        /// <param name="appData"></param>
        /// <param name="requestedProps"></param>
        internal protected override void ResolveSelectedDayAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            this.CalendarLook.ResolveDayAppearance(
                this.ScheduleControlRole, date, ref appData, ref requestedProps, true, this.IsDayActive( date ), false, this.IsDayInAlternateMonth( date ), this.CalendarInfo );
        }

        /// <summary>
        /// Resolves the appearance of the selected day header.
        /// </summary>
        /// <param name="date"></param>
        /// <param name="appData"></param>
        /// <param name="requestedProps"></param>
        internal protected override void ResolveSelectedDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            UltraCalendarLook calendarLook = this.CalendarLook;
            ViewStyle viewStyle = this.ViewStyleResolved;
            bool vs2005 = ViewStyle.VisualStudio2005 == viewStyle;
			bool o2003 = ViewStyle.Office2003 == viewStyle;
			bool standard = ViewStyle.Standard == viewStyle;

            bool alternateMonth = this.IsDayInAlternateMonth( date );

            AppearanceData defaultAppData;
            defaultAppData = new AppearanceData();
            defaultAppData.ImageHAlign = Infragistics.Win.HAlign.Left;
            defaultAppData.ImageVAlign = Infragistics.Win.VAlign.Middle;

			// With HideSelection on, the selected header looks unselected: transparent background,
			// highlight text.
			bool isVisible = ! this.HideSelection;

			if ( ! isVisible )
			{
				defaultAppData.BackColor = Color.Transparent;
				defaultAppData.ForeColor = SystemColors.HighlightText;
			}
			else if ( o2003 || standard )
			{
				defaultAppData.BackColor = SystemColors.Highlight;
				defaultAppData.ForeColor = SystemColors.HighlightText;
			}
			else if ( vs2005 )
			{
				defaultAppData.BackColor = this.DefaultSelectedDateBackColor;
				defaultAppData.ForeColor = SystemColors.WindowText;
			}

            calendarLook.ResolveDayHeaderAppearance(
                this.ScheduleControlRole, date, ref appData, ref requestedProps, isVisible, this.IsDayActive( date ), alternateMonth, this.CalendarInfo, ref defaultAppData );
        }

        internal void ResolveWeekHeaderAppearance(DateTime date, ref AppearanceData appData, 
                                                 ref AppearancePropFlags requestedProps)
		{
            UltraCalendarLook calendarLook = this.CalendarLook;
            ViewStyle viewStyle = this.ViewStyleResolved;
            bool vs2005 = ViewStyle.VisualStudio2005 == viewStyle;

            AppearanceData defaultAppData;
            defaultAppData = new AppearanceData();
			if ( vs2005 )
			{
				defaultAppData.BackColor = VisualStudio2005ColorTable.Colors.ToolbarGradientLight;
				defaultAppData.BackColor2 = VisualStudio2005ColorTable.Colors.ToolbarGradientDark;
				defaultAppData.BackGradientStyle = GradientStyle.Horizontal;
            }
			else
			{
				defaultAppData.BackColor = SystemColors.Control;
				defaultAppData.BorderAlpha = Alpha.Opaque;
			}

            Week week = this.CalendarInfo.GetWeek( date );
            calendarLook.ResolveWeekHeaderAppearance(
                this.ScheduleControlRole, week.WeekNumber, date.Year, ref appData, ref requestedProps, ref defaultAppData );

            this.ResolveRemainingFontSettings( ref appData, ref requestedProps );
        }

        #endregion Appearance

        #region Non-Browsable Properties

        #region PivotItem

        /// <summary>
        /// Gets a value indicating the current state of the control.
        /// </summary>
        [Browsable( false ) ] 
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ] 
		public UltraMonthViewSingleState CurrentState
		{
			get
			{
				// The flags are combined in a long to match the state mask KeyActionMappings
				// compares against. Each mapping becomes available only when its required state
				// bits are set.
				long state = (long)0;

				if ( this.CalendarInfo.ActiveDay != null )
					state |= (long)UltraMonthViewSingleState.HasActiveDay;

				if ( this.EditorInfoProvider.IsInEditMode )
					state |= (long)UltraMonthViewSingleState.InEditMode;

				if ( ! (this.pivotItem is Day) &&
					! (this.pivotItem is Week ) &&
					this.pivotItem != null )
					state |= (long)UltraMonthViewSingleState.ActivitySelected;

				if ( this.pivotItem is Day )
					state |= (long)UltraMonthViewSingleState.DaySelected;

				// These comparisons read ActiveDay.Date without a null check, even though the
				// HasActiveDay bit above tests for null.
				if ( this.RemoveTime( this.GetFirstVisibleDayAsDateTime() ) ==
					this.RemoveTime( this.CalendarInfo.ActiveDay.Date ) )
					state |= (long)UltraMonthViewSingleState.IsFirstVisibleDay;

                DateTime firstDateInWeek = this.GetFirstVisibleDateInWeekFromDate(CalendarInfo.ActiveDay.Date);
                if (firstDateInWeek.Date == CalendarInfo.ActiveDay.Date.Date)
                    state |= (long)UltraMonthViewSingleState.IsFirstVisibleDayInWeek;

                if ( this.RemoveTime( this.GetLastVisibleDayAsDateTime() ) ==
					this.RemoveTime( this.CalendarInfo.ActiveDay.Date ) )
					state |= (long)UltraMonthViewSingleState.IsLastVisibleDay;

				if ( this.pivotItem is Day )
				{
					Day day = this.pivotItem as Day;

                    // The Saturday and Sunday bits are only set when the weekend is compressed, so
                    // key mappings can treat the shared weekend cell specially.
                    if ( day.DayOfWeek.DayOfTheWeek == DayOfWeekEnum.Saturday && 
						WeekendDisplayStyleEnum.Compressed == this.WeekendDisplayStyle )
						state |= (long)UltraMonthViewSingleState.IsSaturday;
				}

				if ( this.pivotItem is Day )
				{
					Day day = this.pivotItem as Day;
							
					if ( day.DayOfWeek.DayOfTheWeek == DayOfWeekEnum.Sunday && 
						WeekendDisplayStyleEnum.Compressed == this.WeekendDisplayStyle )
						state |= (long)UltraMonthViewSingleState.IsSunday;
				}

				if ( this.CalendarInfo.SelectedAppointments.Count > 0 )
					state |= (long)UltraMonthViewSingleState.AppointmentSelected;

				// This bit is set only when no appointments, holidays or notes are selected.
				if ( (	this.CalendarInfo.SelectedAppointments.Count == 0 ) &&
                    ( this.CalendarInfo.SelectedHolidays.Count == 0 ) &&
					( this.CalendarInfo.SelectedNotes.Count == 0 ) )					
				{
					state |= (long)UltraMonthViewSingleState.NoActivitiesSelected;
				}
	
				if ( this.AutoAppointmentDialog )
					state |= (long)UltraMonthViewSingleState.AutoAppointmentDialog;

				// Flag a selected locked appointment or note.
				// 
				if ( this.pivotItem is Appointment && ((Appointment)this.pivotItem).LockedResolved )
					state |= (long)UltraMonthViewSingleState.HasLockedActivitySelected;
				if ( this.pivotItem is Note && ((Note)this.pivotItem).LockedResolved )
					state |= (long)UltraMonthViewSingleState.HasLockedActivitySelected;


				if ( null != this.CalendarInfo && this.CalendarInfo.NextDayIsInMinMaxRange )
					state |= (long)UltraMonthViewSingleState.NextDayIsInMinMaxRange;

				if ( null != this.CalendarInfo && this.CalendarInfo.PreviousDayIsInMinMaxRange )
					state |= (long)UltraMonthViewSingleState.PreviousDayIsInMinMaxRange;

				// A note being edited sets NoteSelected, not a separate edit-mode bit.
				if ( this.EditorInfoProvider.IsInEditMode && null != this.editModeActivity )
				{
					if ( this.editModeActivity is Appointment )
						state |= (long)UltraMonthViewSingleState.AppointmentInEditMode;
					else if ( this.editModeActivity is Note )
						state |= (long)UltraMonthViewSingleState.NoteSelected;
				}

				return (UltraMonthViewSingleState)state;
			}
		}
		#endregion PivotItem

        #region PerformAction

        /// <summary>
        /// Used internally to process the message pump.
        /// </summary>
        /// <param name="actionCode"></param>
        /// <param name="shiftKeyDown"></param>
        /// <param name="ctlKeyDown"></param>
        /// <returns></returns>
        protected internal virtual bool PerformKeyAction( Enum actionCode, bool shiftKeyDown, bool ctlKeyDown )
        {
            // This mapping check is repeated in PerformAction. PerformAction is public and must
            // also reject actions that the current state does not allow.
            bool isAllowed = this.KeyActionMappings.IsActionAllowed(
                actionCode, (long)this.CurrentState );

            return isAllowed && this.PerformAction( (UltraMonthViewSingleAction)actionCode,
                shiftKeyDown, ctlKeyDown );
        }

        /// <summary>
        /// Perform the specified action.
        /// </summary>
        /// <param name="actionCode">The action to take.</param>
        /// <param name="shift">Is the shift key down.</param>
        /// <param name="control">Is the control key down.</param>
        /// <returns>True if the action was successful.</returns>
        public virtual bool PerformAction( UltraMonthViewSingleAction actionCode, bool shift, bool control )
        {
            bool isAllowed = this.KeyActionMappings.IsActionAllowed(
                actionCode, (long)this.CurrentState );

            if ( !isAllowed )
            {
                return false;
            }

            // fire the before perform action event to allow the end user
            // to take over handling of any action
            // 
            BeforeMonthViewSinglePerformActionEventArgs beforePerformActionEventArgs = new BeforeMonthViewSinglePerformActionEventArgs( actionCode );
            // A handler can cancel here. In that case nothing runs and AfterPerformAction is not
            // raised.
            this.OnBeforePerformAction( beforePerformActionEventArgs );

            if ( beforePerformActionEventArgs.Cancel )
            {
                return false;
            }	

            // figure out what to do next
            //
            bool ret = this.PerformKeyActionHelper( actionCode, shift, control );

            // fire the after perform action event to allow the end user 
            // to take over handling of any action result
            // 
            AfterMonthViewSinglePerformActionEventArgs afterPerformActionEventArgs = new AfterMonthViewSinglePerformActionEventArgs( actionCode );
            this.OnAfterPerformAction( afterPerformActionEventArgs );

            return ret;
		}

        private bool PerformKeyActionHelper( UltraMonthViewSingleAction actionCode, bool shift, bool control )
        {
            ISelectableItem selectableItem = null;

            switch ( actionCode )
            {
                case UltraMonthViewSingleAction.ScrollDownByLargeChange:
                    this.ScrollControl(this.ScrollChangeLarge, false, ScrollEventType.LargeIncrement, true);
                    return true;

                case UltraMonthViewSingleAction.ScrollUpByLargeChange:
                    this.ScrollControl(this.ScrollChangeLarge, true, ScrollEventType.LargeDecrement, true);
                    return true;

                case UltraMonthViewSingleAction.NextActivityByTab:
                    
                    //get the next activity
                    selectableItem = this.GetNextVisibleActivity( false );

                    // The previous activity is unselected first, so tabbing moves a single
                    // selection instead of adding to it.
                    if ( ( this.pivotItem is Appointment ||
                        this.pivotItem is Note ||
                        this.pivotItem is Holiday ) &&
                        this.pivotItem.IsSelected ) this.GetSelectionManager().UnselectItem( this.pivotItem,false );

                    // If nothing comes after the current activity, the search wraps to the first
                    // visible day.
                    if ( null == selectableItem )
                    {
                        //search from beginning
                        selectableItem = this.GetNextVisibleActivity( this.GetFirstVisibleDayAsDateTime(), false );                        
                    }

                    if ( null != selectableItem )
                    {
                        this.GetSelectionManager().SelectItem( selectableItem, true );
                        this.GetSelectionManager().SetPivotItem( selectableItem, false );
                        if ( !( selectableItem is Holiday ) )
                        {
                            //if locked, select but don't edit
                            Note note = selectableItem as Note;
                            // Locked activities are selected but never put into edit mode.
                            if ( note != null && note.LockedResolved )
                            {
                                note.Selected = true;
                                return true;
                            }
                            Appointment appointment = selectableItem as Appointment;
                            if ( appointment != null && appointment.LockedResolved )
                            {
                                appointment.Selected = true;
                                return true;
                            }
                            this.EditActivity( selectableItem );
                        }
						else
						{
							// A holiday cannot be edited, so any open editor is closed. If it
							// refuses to close, the action reports failure.
							this.EditorInfoProvider.ExitEditMode( false, true );
							if ( this.EditorInfoProvider.IsInEditMode )
								return false;
						}
                    }
                    else
                    {
                        this.EditorInfoProvider.ExitEditMode( false, true );

                        if ( this.EditorInfoProvider.IsInEditMode )
                            return false;
                    }
                    return true;

                case UltraMonthViewSingleAction.PreviousActivityByTab:

                    selectableItem = this.GetNextVisibleActivity( true );

                    if ( ( this.pivotItem is Appointment ||
                        this.pivotItem is Note ||
                        this.pivotItem is Holiday ) &&
                        this.pivotItem.IsSelected ) this.GetSelectionManager().UnselectItem( this.pivotItem, false );

                    if ( null == selectableItem )
                    {
                        //search from end
                        selectableItem = this.GetNextVisibleActivity( this.GetLastVisibleDayAsDateTime(), true );
                    }

                    if ( null != selectableItem )
                    {
                        this.GetSelectionManager().SelectItem( selectableItem, true );
                        this.GetSelectionManager().SetPivotItem( selectableItem, false );
                        if ( !( selectableItem is Holiday ) )
                        {
                            //if locked, select but don't edit
                            Note note = selectableItem as Note;
                            if ( note != null && note.LockedResolved )
                            {
                                note.Selected = true;
                                return true;
                            }
                            Appointment appointment = selectableItem as Appointment;
                            if ( appointment != null && appointment.LockedResolved )
                            {
                                appointment.Selected = true;
                                return true;
                            }
                            this.EditActivity( selectableItem );
                        }
						else
						{
							this.EditorInfoProvider.ExitEditMode( false, true );
							if ( this.EditorInfoProvider.IsInEditMode )
								return false;
						}
                    }
                    else
                    {
                        this.EditorInfoProvider.ExitEditMode( false, true );

                        if ( this.EditorInfoProvider.IsInEditMode )
                            return false;
                    }
                    return true;

                case UltraMonthViewSingleAction.EnterEditMode:
                    // Holidays are not editable, so EnterEditMode does nothing for them but still
                    // reports success.
                    if ( null != this.pivotItem && !( this.pivotItem is Holiday ) )
                        this.EditActivity( this.pivotItem );
					return true;

                case UltraMonthViewSingleAction.ExitEditModeAndSaveChanges:
					this.EditorInfoProvider.ExitEditMode( false, true );
					// Success means the editor actually closed. A refusal leaves edit mode on and
					// returns false.
					return ! this.EditorInfoProvider.IsInEditMode;

                case UltraMonthViewSingleAction.ExitEditModeAndCancelChanges:
					this.EditorInfoProvider.ExitEditMode( false, false );
					return ! this.EditorInfoProvider.IsInEditMode;

                case UltraMonthViewSingleAction.RemoveSelectedActivities:
                    this.RemoveSelectedActivities();
                    return true;

                case UltraMonthViewSingleAction.DisplayAppointmentDialog:
                    this.DisplayAppointmentDialog();
                    return true;

                case UltraMonthViewSingleAction.AddNewAppointment:
                    this.AddNewAppointmentForSelectedDays();
                    return true;

				default:

					selectableItem = this.GetSelectableItem( actionCode, shift, control );

					if ( null != selectableItem )
					{
						ISelectionStrategy selectionStrategy = this.GetSelectionManager().GetSelectionStrategy( selectableItem );
						if ( null != selectionStrategy )
						{
							bool affectMultipleSelection = 
								false;

							// Only ToggleDaySelection with Control held adds to the existing
							// selection. Every other key replaces it.
							if ( 
								actionCode == UltraMonthViewSingleAction.ToggleDaySelection )
								affectMultipleSelection = true;

							if ( ! control ) 
								affectMultipleSelection = false;

							bool ret = selectionStrategy.ProcessKeyBoardItem( selectableItem, shift, control, affectMultipleSelection );

							if ( ret )
							{
								// Update so that the navigation buttons refresh their states.
								// 
								this.Update();
							}

							return ret;
						}
					}

					return false;
            }
        }
		#endregion PerformAction

		#region border styles
		/// <summary>
		/// Enables you to override the default border style for day of week headers.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_BorderStyleDayOfWeekHeader")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStyleDayOfWeekHeader
		{
			get
			{
				return this.borderStyleDayOfWeekHeader;
			}
			set
			{
				if ( ! Enum.IsDefined(typeof(UIElementBorderStyle), value) )
					throw new ArgumentOutOfRangeException( SR.GetString("LE_ArgumentOutOfRangeException_91") );

				if ( this.borderStyleDayOfWeekHeader != value )
				{
					this.borderStyleDayOfWeekHeader = value;

                    MonthViewSingleBorderStyleCache cache = this.BorderStyleCache as MonthViewSingleBorderStyleCache;
					// Resetting the cache entry to Default makes
					// BorderStyleDayOfWeekHeaderResolved resolve the border style again on next
					// read.
					cache.borderStyleDayOfWeekHeader = UIElementBorderStyle.Default;

                    this.mainElement.DirtyChildElements( true );
				}
			}
		}

        /// <summary>
		/// <p class="body">Enables you to override the default border style for week number labels.</p>
        /// <p class="body">The default value for this property is <b>UIElementBorderStyle.Default</b>.</p>
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_BorderStyleWeekNumber")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStyleWeekNumber
		{
			get
			{
				return this.borderStyleWeekNumber;
			}
			set
			{
				if ( ! Enum.IsDefined( typeof(UIElementBorderStyle), value ) )
					throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_92" ) );

				this.borderStyleWeekNumber = value;

                MonthViewSingleBorderStyleCache cache = this.BorderStyleCache as MonthViewSingleBorderStyleCache;
				// The week number border is cached under borderStyleWeekHeader, so that entry is
				// cleared to force a new resolution.
				cache.borderStyleWeekHeader = UIElementBorderStyle.Default;

                this.mainElement.DirtyChildElements( true );
			}
		}
		#endregion border styles

		#region vs displayStyles


		/// <summary>
		/// Determines how the year is to be displayed.
		/// </summary>
		/// <remarks>
		/// <b>FirstDayOfYear</b> will display first day of the year in the calendar.
		/// <b>FirstDayOfFirstWeekOfYear</b> displays first day of the first week of the year in the calendar.
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_YearDisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public YearDisplayStyleEnum YearDisplayStyle
		{
			get
			{
				return this.yearDisplayStyle;
			}

			set
			{
				if ( value == this.yearDisplayStyle )
					return;

				if ( ! System.Enum.IsDefined( typeof( YearDisplayStyleEnum ), value ) )
					throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_93" ) );

				this.yearDisplayStyle = value;

				// bounce it to all (for AfterUcPropChanged)
				//
				this.ControlUIElement.DirtyChildElements( true );
			}
		}
		#endregion vs displayStyles

		#region show stuff

		/// <summary>
		/// Determines how to display day of week headers (Sunday, Monday, and so on).
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_DayOfWeekHeaderDisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public DayDisplayStyleEnum DayOfWeekHeaderDisplayStyle
		{
			get
			{
				return this.dayOfWeekHeaderDisplayStyle;
			}
			set
			{
				if ( value != this.dayOfWeekHeaderDisplayStyle )
				{
					if ( ! Enum.IsDefined( typeof( DayDisplayStyleEnum ), value ) )
						throw new ArgumentOutOfRangeException( SR.GetString("LE_ArgumentOutOfRangeException_94") );

					this.dayOfWeekHeaderDisplayStyle = value;

					// bounce it to all (for AfterUcPropChanged)
					//
					this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

        /// <summary>
		/// <p class="body">Determines whether or not to display day of week headers (Sunday, Monday, and so on).</p>
        /// <p class="body">The default value for this property is <b>True</b>.</p>
        /// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_DayOfWeekHeadersVisible")]
		[LocalizedCategory("LC_Appearance")]
		public bool DayOfWeekHeadersVisible
		{
			get
			{
				return this.dayOfWeekHeadersVisible;
			}
			set
			{
				if ( this.dayOfWeekHeadersVisible != value )
				{
					this.dayOfWeekHeadersVisible = value;

                    // Verify the child elements right away so that the editor stays
                    // in sync with the elements while in edit mode.
                    //
                    this.ControlUIElement.DirtyChildElements( );
                    // Verifying right away rebuilds the elements now instead of at the next paint,
                    // so an open editor stays positioned over the right element.
                    this.ControlUIElement.VerifyChildElements( );
				}
			}
		}

		/// <summary>
		/// <p class="body">Determines whether or not to display week number labels in the calendar. </p>
        /// <p class="body">The default value for this property is <b>False</b>.</p>
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_WeekNumbersVisible")]
		[LocalizedCategory("LC_Appearance")]
		public bool WeekNumbersVisible
		{
			get
			{
				return this.weekNumbersVisible;
			}
			set
			{
				if ( this.weekNumbersVisible != value )
				{
					this.weekNumbersVisible = value;

					// bounce it to all (for AfterUcPropChanged)
					//
					this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		#endregion show stuff


		#region visible etc


		/// <summary>
		/// <p class="body">Determines how weekends are to be displayed. </p>
		/// <p class="body">The default value for this property is <b>Compressed.</b></p>
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_WeekendDisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public WeekendDisplayStyleEnum WeekendDisplayStyle
		{ 
			get
			{
				return weekendDisplayStyle;
			}
			set
			{
				if ( weekendDisplayStyle == value )
					return;

				if ( ! Enum.IsDefined( typeof(  WeekendDisplayStyleEnum ), value ) )
					throw new ArgumentOutOfRangeException( SR.GetString("LE_ArgumentOutOfRangeException_95") );

				weekendDisplayStyle = value;
				// Changing the weekend style can change which weekday starts a row, so the cached
				// first visible day must be recalculated.
				this.recalcFirstVisibleDay = true;

				// bounce it to all (for AfterUcPropChanged)
				//
				this.ControlUIElement.DirtyChildElements( true );

                sendAccessibilityReorderEventOnPaint = true;
			}
		}

		/// <summary>
		/// <p class="body">Determines the number of weeks to display in the control. </p>
        /// <p class="body">The default value for this property is <b>5</b>.</p>
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_VisibleWeeks")]
		[LocalizedCategory("LC_Appearance")]
		public int VisibleWeeks
		{
			get
			{
				return this.visibleWeeks;
			}
			set
			{
				if ( this.VisibleWeeks == value )
					return;

				// At least one week row is required. Zero or negative counts are rejected.
				if ( value < 1 )
					throw new ArgumentOutOfRangeException( SR.GetString("LE_ArgumentOutOfRangeException_96") );

				this.visibleWeeks = value;

				// bounce it to all (for AfterUcPropChanged)
				//
				this.ControlUIElement.DirtyChildElements( true );

                sendAccessibilityReorderEventOnPaint = true;
			}
		}
		#endregion visible etc


        /// <summary>
        /// Returns the first visible day.
        /// </summary>
        [Browsable( false ) ] 
		public override Day FirstVisibleDay
		{
			get
			{
				DateTime date = this.GetFirstVisibleDayAsDateTime();
                
				if ( null != this.CalendarInfo )
					return this.CalendarInfo.GetDay( date, true );
				return null;
			}
		}

        /// <summary>
        /// Provides access to the keyActionMappings collection.
        /// </summary>
        [Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public KeyActionMappings KeyActionMappings
        {
            get
            {
                if ( null == this.keyActionMappings )
                    this.keyActionMappings = new KeyActionMappings();
                return this.keyActionMappings;
            }
		}

        /// <summary>
        /// Provides access to the main UIElement for the control.
        /// </summary>
        [Browsable(false)]
        [LocalizedDescription("LD_UltraMonthViewSingle_P_UIElement")]
		[LocalizedCategory("LC_Data")]		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UltraMonthViewSingleUIElement UIElement
		{
			get
			{
				return (UltraMonthViewSingleUIElement)this.ControlUIElement;
			}
		}

		// This is a placeholder so it shows up in the property browser.
		/// <summary>
		/// Returns reference to the object that implements the <see cref="IUltraLicensedComponent"/> interface.
		/// </summary>
        [ParenthesizePropertyName( true ) ]
		[Editor( typeof( Infragistics.Shared.AboutDialogEditor),typeof( System.Drawing.Design.UITypeEditor) ) ]
		[EditorBrowsable( EditorBrowsableState.Never )]
		[LocalizedDescription("LD_UltraMonthViewSingle_P_About")]
		[LocalizedCategory("LC_Design")]
		[DesignOnly(true) ]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public object About
		{
			get
			{
				return null;
			}
		}

		#endregion Non-Browsable Properties

		#region Properties

        /// <summary>
        /// Specifies the numbers of calendar weeks that are vertically 'jumped' when a user clicks scrolling arrows.
        /// </summary>
        [LocalizedDescription("LD_UltraMonthViewSingle_P_ScrollChangeLarge")]
		[LocalizedCategory("LC_Behavior")]
		public override int ScrollChangeLarge
		{
			get
			{
				return this.scrollChangeLarge;
			}
			set
			{
				// The large change must be at least one week, because the same value drives
				// scrolling and the scroll bar's LargeChange.
				if ( value < 1 )
					throw new ArgumentOutOfRangeException( SR.GetString("LE_ArgumentOutOfRangeException_109") );

				this.scrollChangeLarge = value;
				// The scroll bar's LargeChange is kept in step so clicking the track moves the
				// same number of weeks as the keyboard action.
				this.vScrollBar.LargeChange = this.scrollChangeLarge;
			}
		}

        /// <summary>
        /// Gets the area within which the control's client area is displayed..
        /// </summary>
        [LocalizedDescription("LD_UltraMonthViewSingle_P_DisplayRectangle")]
		[LocalizedCategory("LC_Data")]
		public override System.Drawing.Rectangle DisplayRectangle
		{
			get
			{
				// When appointments are grouped by owner, return the owner area rect.
				// 
				if ( this.IsAppointmentGroupingInEffect )
				{
					OwnerAreaUIElement ownerArea = this.ControlUIElement.GetDescendant( typeof( OwnerAreaUIElement ) )
						as OwnerAreaUIElement;

					if ( null != ownerArea )
					{
						Rectangle rect = ownerArea.RectInsideBorders;

						// The owner area's horizontal scroll bar is removed from the usable
						// height.
						if ( this.ShouldDisplayHorizontalScrollBar )
							rect.Height -= SystemInformation.HorizontalScrollBarHeight;

						return rect;
					}
				}


				MonthAreaUIElement monthAreaUIElement = this.ControlUIElement.GetDescendant( 
					typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;

				if ( null == monthAreaUIElement )
					return new Rectangle(0, 0, 0, 0);

				int left = monthAreaUIElement.Rect.Left;
				int top = monthAreaUIElement.Rect.Top;
				int width = monthAreaUIElement.Rect.Width;
				int height = monthAreaUIElement.Rect.Height;
       
				if ( this.DayOfWeekHeadersVisible )
				{
					Rectangle dayHeaderAreaUIElementRect = this.ControlUIElement.GetDescendant( 
						typeof( DayOfWeekHeaderAreaUIElement ) ).Rect;
            
					top = dayHeaderAreaUIElementRect.Top;
					// The day-of-week header sits above the month area, so the display rectangle
					// starts at the header and includes its height.
					height = height + dayHeaderAreaUIElementRect.Height;
				}

				PreWeekAreaUIElement preWeekArea = this.ControlUIElement.GetDescendant( typeof(PreWeekAreaUIElement) ) as PreWeekAreaUIElement;
                
				if ( null != preWeekArea && this.WeekNumbersVisible )
				{
					Rectangle preWeekAreaRect = preWeekArea.Rect;
					// The week number column is to the left of the month area, so the rectangle is
					// widened to include it.
					left = preWeekAreaRect.Left;
					width = width + preWeekAreaRect.Width;
				}

				return new Rectangle( left, top, width, height );
			}

		}
		#endregion Specific Properties


        #region methods

		/// <summary>
		/// Returns the day at the specified point.
		/// </summary>
		/// <param name="point">The point from which the day is to be returned.</param>
		/// <returns>The day from the point.</returns>
        public Day GetDayFromPoint( Point point )
        {
            return this.GetDayFromPoint( point.X, point.Y );
        }

        /// <summary>
        /// Returns the day at the specified point.
        /// </summary>
        /// <param name="x">x-coordinate of the point</param>
        /// <param name="y">y-coordinate of the point</param>
        /// <returns></returns>
        public override Day GetDayFromPoint( int x, int y )
        {
            DayUIElement dayUIElement = this.GetDayUIElementFromPoint( x, y );

            if ( null != dayUIElement )
                return dayUIElement.Day;

            return null;
        }

		/// <summary>
		/// Returns the week at the specified point.
		/// </summary>
		/// <param name="point">The point from which the week is to be returned.</param>
		/// <returns>The week from the point.</returns>
        public Week GetWeekFromPoint( Point point )
        {
            return this.GetWeekFromPoint( point.X, point.Y );
        }

        /// <summary>
        /// Returns the week at the specified point.
        /// </summary>
        /// <param name="x">x-coordinate of the point</param>
        /// <param name="y">y-coordinate of the point</param>
        /// <returns></returns>
        public override Week GetWeekFromPoint( int x, int y )
        {
            DayUIElement dayElement = this.GetDayUIElementFromPoint( x, y );

            if ( null != dayElement )
                return this.CalendarInfo.GetWeek( dayElement.Date );

            WeekNumberUIElement weekElement = this.GetWeekNumberUIElementFromPoint( x, y );

            if ( null != weekElement )
                return this.CalendarInfo.GetWeek( weekElement.FirstVisibleDayInWeek );

            return null;
        }

		/// <summary>
		/// Returns the appointment at the specified point.
		/// </summary>
		/// <param name="point">The point from which the appointment is to be returned</param>
		/// <returns>The appointment at the given point.</returns>
        public Appointment GetAppointmentFromPoint( Point point )
        {
            return this.GetAppointmentFromPoint( point.X, point.Y );
        }

        /// <summary>
        /// Returns the appointment at the given point.
        /// </summary>
        /// <param name="x">x-coordinate of the point</param>
        /// <param name="y">y-coordinate of the point</param>
        /// <returns></returns>
        public override Appointment GetAppointmentFromPoint( int x, int y )
        {
            UIElement appUIElement = this.GetAppointmentUIElementFromPoint( x, y );

            if ( null != appUIElement )
            {
                if ( appUIElement is SingleDayAppointmentUIElement )
                {
                    SingleDayAppointmentUIElement sdau = (SingleDayAppointmentUIElement)appUIElement;
                    return sdau.Appointment;
                }
                else if ( appUIElement is MultiDayAppointmentUIElement )
                {
                    MultiDayAppointmentUIElement mdau = (MultiDayAppointmentUIElement)appUIElement;
                    return mdau.Appointment;
                }
            }
            return null;
        }

		/// <summary>
		/// Returns the holiday at the specified point.
		/// </summary>
		/// <param name="point">The point from which the holiday is to be returned</param>
		/// <returns>The holiday at the given point.</returns>
        public Holiday GetHolidayFromPoint( Point point )
        {
            return this.GetHolidayFromPoint( point.X, point.Y );
        }

        /// <summary>
        /// Returns the holiday at the given point.
        /// </summary>
        /// <param name="x">x-coordinate of the point</param>
        /// <param name="y">y-coordinate of the point</param>
        /// <returns></returns>
        public override Holiday GetHolidayFromPoint( int x, int y )
        {
            UIElement holUIElement = this.GetHolidayUIElementFromPoint( x, y );

            if ( null != holUIElement )
            {
                if ( holUIElement is SingleDayHolidayUIElement )
                {
                    SingleDayHolidayUIElement sdhu = (SingleDayHolidayUIElement)holUIElement;
                    return sdhu.Holiday;
                }
                else if ( holUIElement is MultiDayHolidayUIElement )
                {
                    MultiDayHolidayUIElement mdhu = (MultiDayHolidayUIElement)holUIElement;
                    return mdhu.Holiday;
                }
            }
            return null;
        }

		/// <summary>
		/// Returns the note at the specified point.
		/// </summary>
		/// <param name="point">The point from which the note is to be returned.</param>
		/// <returns>The note at the given point.</returns>
        public Note GetNoteFromPoint( Point point )
        {
            return this.GetNoteFromPoint( point.X, point.Y );
        }

        /// <summary>
        /// Returns the note at the given point.
        /// </summary>
        /// <param name="x">x-coordinate of the point</param>
        /// <param name="y">y-coordinate of the point</param>
        /// <returns></returns>
        public override Note GetNoteFromPoint( int x, int y )
        {
            UIElement noteUIElement = this.GetNoteUIElementFromPoint( x, y );

            if ( null != noteUIElement && noteUIElement is NoteUIElement )
            {
                NoteUIElement nauUIElement = (NoteUIElement)noteUIElement;
                return nauUIElement.Note;
            }
            return null;
        }

		/// <summary>
		/// Scrolls the specified date into view.
		/// </summary>
		/// <param name="date">Date to scroll into view.</param>
		public void ScrollDayIntoView ( DateTime date )
		{
			this.ScrollDayIntoView( date, false );
		}

		/// <summary>
		/// Scrolls the specified date into view.
		/// </summary>
		/// <param name="date">Date to scroll into view.</param>
		/// <param name="firstVisibleWeek">if true, it will cause the date 
		/// to scroll into view as the first week.  Otherwise it must appear 
		/// somewhere within the current view.</param>
		public void ScrollDayIntoView ( DateTime date, bool firstVisibleWeek )
		{
			// Initialize the scroll bar when the control is not created yet so that
			// the scroll date is available for the calculations below.
			//
			if ( !this.Created )
				this.InitializeScrollbar( );

			// If the day is already visible and need not be the first week, no scrolling happens.
			DayUIElement dayElement =  this.FindDayUIElement( date, true );

			// if it's already present and they don't want the first week, just return, they're done
			//
			if ( null != dayElement && ! firstVisibleWeek )
				return;

			// Don't scroll to a date outside the allowed range.
			//
			if ( date < this.CalendarInfo.MinDate || date > this.CalendarInfo.MaxDate )
				return;

			// Respect the first day of week setting.
			//
			DayOfWeek firstDOW = this.GetFirstVisibleDay();

			// With a compressed weekend, Saturday and Sunday share one cell, so a week row cannot
			// start on either of them. The row starts on the next visible day after Sunday
			// instead.
			if ( firstDOW.DayOfTheWeek == DayOfWeekEnum.Saturday || firstDOW.DayOfTheWeek == DayOfWeekEnum.Sunday )
			{
				if ( this.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed )
				{
					// weekdays so use monday
					//
					firstDOW = CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday];
					firstDOW = this.GetNextVisibleDay(firstDOW.DayOfTheWeek);
				}
			}

			DateTime visibleDateOfDow = date;
			TimeSpan ts = new TimeSpan(1,0,0,0,0);
			int attempts = 0;

			// This walks back at most six days to the first visible weekday at or before the date,
			// so the target week starts on the same weekday as the displayed rows.
			for( ; attempts < 7; attempts++ )
			{
				if ( visibleDateOfDow.DayOfWeek == ((System.DayOfWeek)firstDOW.DayOfTheWeek))
					break;

				visibleDateOfDow = visibleDateOfDow.Subtract(ts);
			}

            DateTime firstVisibleDateTime = this.GetFirstVisibleDayAsDateTime();
			TimeSpan diff = firstVisibleDateTime.Subtract( visibleDateOfDow );

			// This rounds up to whole weeks. If the first visible day is 10 days after the target
			// week start, the result is Ceiling(10 / 7.0) = 2 weeks.
			double difference = Math.Ceiling( diff.Days / 7.0 );

			// A negative result says the target lies after the current first visible day. The
			// direction flag passed to ScrollControl below carries the same information.
			if ( visibleDateOfDow > firstVisibleDateTime )
				difference *= -1;

			this.ScrollControl( (int)difference, visibleDateOfDow < firstVisibleDateTime, ScrollEventType.ThumbPosition, true );

            if ( this.IsAppointmentGroupingInEffect )
            {
                OwnerAreaUIElement ownerArea = (OwnerAreaUIElement)this.ControlUIElement.GetDescendant(typeof(OwnerAreaUIElement));

                if ( null != ownerArea )
                    ownerArea.DirtyChildElements( true );
            }
            else
            {                
                MonthAreaUIElement monthAreaUIElement = this.ControlUIElement.GetDescendant(typeof(MonthAreaUIElement)) 
                    as MonthAreaUIElement;
                if (monthAreaUIElement != null) 
                    monthAreaUIElement.DirtyChildElements(true);
			}
		}

		/// <summary>
		/// Returns the day of the week from the specified point.
		/// </summary>
		/// <param name="point">The point from which the day of the week is returned.</param>
		/// <returns>The day of the week from the specified point.</returns>
        public DayOfWeek GetDayOfWeekFromPoint( Point point )
        {
            return this.GetDayOfWeekFromPoint( point.X, point.Y );
        }

        /// <summary>
        /// Returns the day of the week from the specified point.
        /// </summary>
        /// <param name="x">x-coordinate of the point</param>
        /// <param name="y">y-coordinate of the point</param>
        /// <returns></returns>
        public override DayOfWeek GetDayOfWeekFromPoint( int x, int y )
        {
            DayUIElement dayElement = GetDayUIElementFromPoint( x, y );

            if ( null != dayElement )
            {
                DayOfWeekEnum dowe = (DayOfWeekEnum)(int)dayElement.Date.DayOfWeek;
                return this.CalendarInfo.DaysOfWeek[dowe];
            }

            DayOfWeekHeaderUIElement weekElement = GetDayOfWeekHeaderUIElementFromPoint( x, y );

            if ( null != weekElement )
                return weekElement.DayOfWeek;

            return null;
        }

        #endregion methods

        #region Events

		#region DayOfWeekHeaderClicked

		/// <summary>
		/// Occurs when a user clicks in a day of the week header.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_E_DayOfWeekHeaderClicked")]
		public event DayOfWeekHeaderClickedEventHandler DayOfWeekHeaderClicked;
            
		/// <summary>
		/// Raises the DayOfWeekHeaderClicked event
		/// </summary>
		/// <param name="e">An DayOfWeekHeaderClickedEventArgs that contains the event data.</param>
		protected internal virtual void OnDayOfWeekHeaderClicked( DayOfWeekHeaderClickedEventArgs e )
		{
			if ( this.DayOfWeekHeaderClicked == null )
				return;

			if ( !EventManager.CanFireEvent(UltraMonthViewSingleEventIds.DayOfWeekHeaderClicked) )
				return;

			EventManager.IncrementInProgress(UltraMonthViewSingleEventIds.DayOfWeekHeaderClicked);

			try
			{
				this.DayOfWeekHeaderClicked( this, e );
			}
			finally
			{
				EventManager.DecrementInProgress(UltraMonthViewSingleEventIds.DayOfWeekHeaderClicked);
			}
		}
		#endregion DayOfWeekHeaderClicked

        #region AfterPerformAction

        /// <summary>
        /// Occurs after the PerformAction method has performed the requested action.
        /// </summary>
        [LocalizedDescription("LD_UltraMonthViewSingle_E_AfterPerformAction")]
		public event AfterMonthViewSinglePerformActionEventHandler AfterPerformAction;
            
        /// <summary>
        /// Raises the PerformAction event
        /// </summary>
        /// <param name="e">An AfterperformActionEventArgs that contains the event data.</param>
        protected virtual void OnAfterPerformAction( AfterMonthViewSinglePerformActionEventArgs e )
        {
            if ( e == null )
            {
                throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_59"));
			}

			if ( this.AfterPerformAction == null )
				return;

			if ( !EventManager.CanFireEvent(UltraMonthViewSingleEventIds.AfterPerformAction) )
				return;

			EventManager.IncrementInProgress(UltraMonthViewSingleEventIds.AfterPerformAction);

			try
			{
				this.AfterPerformAction( this, e );
			}
			finally
			{
				EventManager.DecrementInProgress(UltraMonthViewSingleEventIds.AfterPerformAction);
			}
        }
        #endregion AfterPerformAction

        #region BeforePerformAction

        /// <summary>
        /// Occurs before the PerformAction method performs the requested action. 
        /// </summary>
        [LocalizedDescription("LD_UltraMonthViewSingle_E_BeforePerformAction")]
		public event BeforeMonthViewSinglePerformActionEventHandler BeforePerformAction;
            
        /// <summary>
        /// Raises the PerformAction event
        /// </summary>
        /// <param name="e">An BeforePerformActionEventArgs that contains the event data.</param>
        protected virtual void OnBeforePerformAction( BeforeMonthViewSinglePerformActionEventArgs e )
        {
            if ( e == null )
            {
                throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_59"));
			}

			if ( this.BeforePerformAction == null )
				return;

			if ( !EventManager.CanFireEvent(UltraMonthViewSingleEventIds.BeforePerformAction) )
				return;

			EventManager.IncrementInProgress(UltraMonthViewSingleEventIds.BeforePerformAction);

			try
			{
				this.BeforePerformAction( this, e );
			}
			finally
			{
				EventManager.DecrementInProgress(UltraMonthViewSingleEventIds.BeforePerformAction);
			}
        }
        #endregion BeforePerformAction

        #endregion Events

        #region Private Methods

        /// <summary>
        /// Returns the UIElement representing the appointment from the specified point.
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        private UIElement GetAppointmentUIElementFromPoint( int x, int y )
        {
            Point point = new Point( x, y );

            UIElement element = this.ControlUIElement.ElementFromPoint( point );

            if ( null == element )
                return null;

            if ( element is SingleDayAppointmentUIElement || element is MultiDayAppointmentUIElement )
                return element;

            UIElement parent = element.Parent;
            while ( null != parent )
            {
                if ( parent is SingleDayAppointmentUIElement || parent is MultiDayAppointmentUIElement )
                    return parent;

                parent = parent.Parent;
            }

            return null;
        }

        /// <summary>
        /// Performs a hit test to see if a holiday is at the specified cooridates.
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        private UIElement GetHolidayUIElementFromPoint( int x, int y )
        {
            Point point = new Point( x, y );

            UIElement element = this.ControlUIElement.ElementFromPoint( point );

            if ( null == element )
                return null;

            if ( element is SingleDayHolidayUIElement || element is MultiDayHolidayUIElement )
                return element;

            UIElement parent = element.Parent;
            while ( null != parent )
            {
                if ( parent is SingleDayHolidayUIElement || parent is MultiDayHolidayUIElement )
                    return parent;

                parent = parent.Parent;
            }

            return null;
        }

        /// <summary>
        /// Performs a hit test to see if a note is at the specified cooridates.
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        private UIElement GetNoteUIElementFromPoint( int x, int y )
        {
            Point point = new Point( x, y );

            UIElement element = this.ControlUIElement.ElementFromPoint( point );

            if ( null == element )
                return null;

            if ( element is NoteUIElement )
                return element;

            UIElement parent = element.Parent;
            while ( null != parent )
            {
                if ( parent is NoteUIElement )
                    return parent;

                parent = parent.Parent;
            }

            return null;
        }

        /// <summary>
        /// Initializes the vertical scroll bar.
        /// </summary>
        protected override void InitializeScrollbar()
        {
            this.vScrollBar.SmallChange = this.ScrollChangeSmall;
            this.vScrollBar.LargeChange = this.ScrollChangeLarge;
            // The range 0..109 never changes. The value starts at the middle, (109 - 0) / 2 = 54,
            // and each step away from it is one week from FirstScrollDate. For example, a value of
            // 57 means three weeks after FirstScrollDate and 50 means four weeks before it.
            this.vScrollBar.Maximum = 109;
            this.vScrollBar.Minimum = 0;
            this.vScrollBar.Value = (this.vScrollBar.Maximum - this.vScrollBar.Minimum) / 2;

            // Set the last scroll value
            //
            this.lastScrollValue = this.vScrollBar.Value;

			// If the scroll date is not set yet, then set it to first visible day. If it is already
			// set via scrolling the control, then it doesn't have to be re-initialized.
			// 
			if ( scrollDate.Year == 1 && scrollDate.Month == 1 && scrollDate.Day == 1 )
			{
				// An all-default scrollDate (year 1, January 1) marks "not set yet". Once set,
				// FirstScrollDate stays the anchor that every thumb value is measured from, so
				// re-initializing does not move the calendar.
				FirstScrollDate = GetFirstVisibleDayAsDateTime( );
				scrollDate = FirstScrollDate;
			}
        }

		/// <summary>
		/// Returns the last visible day. If the day elements are not available, the
		/// first visible day is returned instead.
		/// </summary>
		private DateTime GetLastVisibleDayAsDateTime()
		{
			if ( null == this.ControlUIElement )
				return GetFirstVisibleDayAsDateTime( );

			MonthAreaUIElement monthArea = this.ControlUIElement.GetDescendant( typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;

			if ( null == monthArea )
				return GetFirstVisibleDayAsDateTime( );

			for ( int i = monthArea.ChildElements.Count - 1; i >= 0; i-- )
			{
				if ( monthArea.ChildElements[i] is WeekUIElement )
				{
					WeekUIElement weekElement = (WeekUIElement)monthArea.ChildElements[i];

					for ( int j = weekElement.ChildElements.Count - 1; j >= 0; j-- )
					{
						if ( weekElement.ChildElements[j] is DayUIElement )
						{
							DayUIElement dayElement = (DayUIElement)weekElement.ChildElements[j];

							return dayElement.Date;
						}
					}
				}
			}

			return GetFirstVisibleDayAsDateTime( );
		}

        /// <summary>
        /// Returns the UIElement representing the appointment specified.
        /// </summary>
        /// <param name="appointment"></param>
        /// <returns></returns>
        protected override UIElement GetUIElementFromAppointment( Appointment appointment )
        {
			MonthAreaUIElement monthArea = this.GetCalendarContainerElement().GetDescendant( typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;

			if ( null == monthArea )
				return null;

			foreach ( UIElement element in monthArea.ChildElements )
			{
				if ( element is WeekUIElement )
				{
					WeekUIElement weekElement = (WeekUIElement)element;

					foreach ( UIElement childElement in weekElement.ChildElements )
					{
						if ( childElement is MultiDayAppointmentUIElement )
						{
							MultiDayAppointmentUIElement multiDayElement = (MultiDayAppointmentUIElement)childElement;

							if ( multiDayElement.Appointment == appointment )
								return childElement;
						}
						if ( childElement is DayUIElement )
						{
							DayUIElement dayElement = (DayUIElement)childElement;

							foreach ( UIElement appChildElement in dayElement.ChildElements )
							{
								if ( appChildElement is SingleDayAppointmentUIElement )
								{
									SingleDayAppointmentUIElement singleDayElement = (SingleDayAppointmentUIElement)appChildElement;
									if ( singleDayElement.Appointment == appointment )
										return appChildElement;
								}
							}
						}
					}
				}
			}

            return null;
        }

        /// <summary>
        /// Returns the UIElement representing the holiday specified.
        /// </summary>
        /// <param name="holiday"></param>
        /// <returns></returns>
        protected override UIElement GetUIElementFromHoliday( Holiday holiday )
        {
            MonthAreaUIElement monthArea = this.GetCalendarContainerElement().GetDescendant( typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;

			if ( null == monthArea )
				return null;

			foreach ( UIElement element in monthArea.ChildElements )
			{
				if ( element is WeekUIElement )
				{
					WeekUIElement weekElement = (WeekUIElement)element;

					foreach ( UIElement childElement in weekElement.ChildElements )
					{
						if ( childElement is MultiDayHolidayUIElement )
						{
							MultiDayHolidayUIElement multiDayElement = (MultiDayHolidayUIElement)childElement;

							if ( multiDayElement.Holiday == holiday )
								return childElement;
						}
						if ( childElement is DayUIElement )
						{
							DayUIElement dayElement = (DayUIElement)childElement;

							foreach ( UIElement holChildElement in dayElement.ChildElements )
							{
								if ( holChildElement is SingleDayHolidayUIElement )
								{
									SingleDayHolidayUIElement singleDayElement = (SingleDayHolidayUIElement)holChildElement;
									if ( singleDayElement.Holiday == holiday )
										return holChildElement;
								}
							}
						}
					}
				}
			}

            return null;
        }

        /// <summary>
        /// Returns the UIElement representing the note specified.
        /// </summary>
        /// <param name="note"></param>
        /// <returns></returns>
        protected override UIElement GetUIElementFromNote( Note note )
        {
			MonthAreaUIElement monthArea = this.GetCalendarContainerElement().GetDescendant( typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;

			if ( null == monthArea )
				return null;

			foreach ( UIElement element in monthArea.ChildElements )
			{
				if ( element is WeekUIElement )
				{
					WeekUIElement weekElement = (WeekUIElement)element;

					foreach ( UIElement childElement in weekElement.ChildElements )
					{
						if ( childElement is DayUIElement )
						{
							DayUIElement dayElement = (DayUIElement)childElement;

							foreach ( UIElement appChildElement in dayElement.ChildElements )
							{
								if ( appChildElement is NoteUIElement )
								{
									NoteUIElement noteUIElement = (NoteUIElement)appChildElement;
									if ( noteUIElement.Note == note )
										return appChildElement;
								}
							}
						}
					}
				}
			}

            return null;
        }

        /// <summary>
        /// Returns true if date is within range.
        /// </summary>
        /// <param name="date"></param>
        /// <param name="backward"></param>
        /// <returns></returns>
        protected override bool IsScrollDateWithinRange( DateTime date, bool backward )
        {
			// The first visible day of the week containing the date is compared with the
			// first visible day of the week containing the min or max date.
			// 
			if ( backward )
			{
				DateTime firstVisibleDateInWeek = this.GetFirstVisibleDateInWeekFromDate( date );
				DateTime minDateInOneOfTheVisibleWeeks = this.GetFirstVisibleDateInWeekFromDate( this.CalendarInfo.MinDate );

				if ( firstVisibleDateInWeek < minDateInOneOfTheVisibleWeeks )
					return false;
			}
			else
			{
				DateTime firstVisibleDateInWeek = this.GetFirstVisibleDateInWeekFromDate( date );
				DateTime maxDateInOneOfTheVisibleWeeks = this.GetFirstVisibleDateInWeekFromDate( this.CalendarInfo.MaxDate );

				if ( firstVisibleDateInWeek > maxDateInOneOfTheVisibleWeeks )
					return false;
			}
			
			return true;
        }

		/// <summary>
		/// Returns the starting date of visible week.
		/// </summary>
		/// <param name="date">Any date in the week. That will be used to figure out the appropriate first visible date in the week.</param>
		/// <returns>A new DateTime object representing the first visible day.</returns>
		protected internal override DateTime GetFirstVisibleDateInWeekFromDate( DateTime date )
		{
			// We may need to adjust the visible display style, which is calculated in 
			// GetFirstVisibleDay.
			//
			DayOfWeek firstDOW = this.GetFirstVisibleDay();

			// This follows the same rule as ScrollDayIntoView and GetFirstVisibleDayAsDateTime. A
			// compressed weekend cannot begin a row, so the day after Sunday is used.
			if ( firstDOW.DayOfTheWeek == DayOfWeekEnum.Saturday || firstDOW.DayOfTheWeek == DayOfWeekEnum.Sunday )
			{
				if ( this.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed )
				{
					// weekdays so use monday
					//
					firstDOW = CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday];
					firstDOW = this.GetNextVisibleDay(firstDOW.DayOfTheWeek);
				}
			}

			// Iterate backwards for at most seven days.
			//
			TimeSpan ts = new TimeSpan(1,0,0,0,0);

			// The loop runs at most seven times. If no day matches the first visible weekday, the
			// date ends up six days earlier than passed in.
			for( int i = 0; i < 7; i++ )
			{
				if ( date.DayOfWeek == ((System.DayOfWeek)firstDOW.DayOfTheWeek))
					break;

				date = date.Subtract(ts);
			}

			return date;
		}

        /// <summary>
        /// Returns the UIElement which is a time range holder for appointments.
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        protected override UIElement GetAppointmentTimeFromPoint( int x, int y )
        {
            Point point = new Point( x, y );

            UIElement hitElement = this.ControlUIElement.ElementFromPoint( point );

            if ( null != hitElement )
            {
                UIElement parent = hitElement.Parent;
                while ( null != parent )
                {
                    if ( parent is SingleDayAppointmentTimeRangeUIElement || parent is MultiDayAppointmentTimeUIElement )
                        return parent;

                    parent = parent.Parent;
                }
            }
            return null;
        }

        /// <summary>
        /// Scrolls the control.
        /// </summary>
        /// <param name="numberOfWeeks">Number of weeks to scroll.</param>
        /// <param name="backward">True to scroll backward.</param>
        /// <param name="scrollEventType">The type of the scroll operation.</param>
        /// <param name="fireEvents">True to fire the scroll events.</param>
        internal protected override bool ScrollControl( int numberOfWeeks, bool backward, ScrollEventType scrollEventType, 
            bool fireEvents )
        {
			// Exit the edit mode before scrolling so the editor doesn't get out of
			// sync with the scrolled elements.
			// 
			if ( this.EditorInfoProvider.IsInEditMode )
			{
				this.EditorInfoProvider.ExitEditMode( false, true );
				if ( this.EditorInfoProvider.IsInEditMode )
					return false;
			}

            int initialScrollValue = this.vScrollBar.Value;

			int weeks = numberOfWeeks * 7;
			// The target is computed from the cached first visible day, not the thumb, so
			// scrolling by weeks stays exact even after the thumb has been clamped to its ends.
			DateTime firstVisibleDate = this.firstVisibleDay;
			
			if (!backward)
				firstVisibleDate = firstVisibleDate.AddDays ( weeks);
			else
				firstVisibleDate = firstVisibleDate.Subtract ( System.TimeSpan.FromDays( weeks ) );

			// Check scroll range...
			// Stop If you can't.
			//
			if ( ! this.IsScrollDateWithinRange( firstVisibleDate, backward ) )
			{
				// This flag makes the next OnScrollValueChanged put the thumb back at
				// lastScrollValue instead of showing a date outside the allowed range.
				this.scrollActionCanceled = true;
				return false;
			}


            if (fireEvents)
            {
                if (!backward)
                {
                    BeforeScrollEventArgs e = new BeforeScrollEventArgs(this, scrollEventType);
                    this.OnBeforeScroll(e);

                    if (e.Cancel)
                        return false;

                    // Once the target reaches the date shown at the thumb's minimum, the thumb
                    // pins to Minimum. Otherwise it moves by the week count, clamped to the scroll
                    // bar range.
                    if ( firstVisibleDate <= this.GetEarliestThumbDate() )
                        this.vScrollBar.Value = this.vScrollBar.Minimum;					
                    else if ((this.vScrollBar.Value + numberOfWeeks) <= this.vScrollBar.Maximum)
                        this.vScrollBar.Value += numberOfWeeks;
                    else
                        this.vScrollBar.Value = this.vScrollBar.Maximum;
                }
                else
                {
                    BeforeScrollEventArgs e = new BeforeScrollEventArgs(this, scrollEventType);
                    this.OnBeforeScroll(e);

                    if (e.Cancel)
                        return false;

					// This mirrors the forward case: at or past the date shown at Maximum the
					// thumb pins there.
					if ( firstVisibleDate >= this.GetLatestThumbDate() )
						this.vScrollBar.Value = this.vScrollBar.Maximum;
					else if ((this.vScrollBar.Value - numberOfWeeks) >= this.vScrollBar.Minimum)
						this.vScrollBar.Value -= numberOfWeeks;
					else
						this.vScrollBar.Value = this.vScrollBar.Minimum;
                }
			}
            else
            {
                if ( !backward )
                {
                    if ( firstVisibleDate <= this.GetEarliestThumbDate() )
                        this.vScrollBar.Value = this.vScrollBar.Minimum;					
                    else if ((this.vScrollBar.Value + numberOfWeeks) <= this.vScrollBar.Maximum)
                        this.vScrollBar.Value += numberOfWeeks;
                    else
                        this.vScrollBar.Value = this.vScrollBar.Maximum;
                }
                else
                {
                    if ( firstVisibleDate >= this.GetLatestThumbDate() )
                        this.vScrollBar.Value = this.vScrollBar.Maximum;
                    else if ((this.vScrollBar.Value - numberOfWeeks) >= this.vScrollBar.Minimum)
                        this.vScrollBar.Value -= numberOfWeeks;
                    else
                        this.vScrollBar.Value = this.vScrollBar.Minimum;
                }
            }
            
            // The value from before this scroll is kept so that a later cancellation can restore
            // it.
            this.lastScrollValue = initialScrollValue;

			this.InternalSetFirstVisibleDay( firstVisibleDate );

            this.ControlUIElement.DirtyChildElements(true);


            if ( fireEvents )
			{
				AfterScrollEventArgs e = new AfterScrollEventArgs( this, scrollEventType );
				this.OnAfterScroll( e );
			}

			return true;
		}

        /// <summary>
        /// Scrolls to a place that stil maintains the actual calendar position.
        /// </summary>
        /// <param name="firstVisibleDate"></param>
        private void SetThumbPositionFromDate( DateTime firstVisibleDate )
        {
            TimeSpan diff = firstVisibleDate.Subtract( this.FirstScrollDate );

            int mid = (this.vScrollBar.Maximum - this.vScrollBar.Minimum) / 2;

            // Integer division truncates toward zero, so only whole weeks move the thumb. A
            // difference of -10 days gives -1 week, and 6 days gives 0, which leaves the value
            // unchanged.
            int visOffsetActuals = diff.Days / 7;

            // A zero difference falls through both branches, so the thumb keeps its current value.
            if (diff.Days > 0)
            {
                // The result is clamped to the scroll bar range, so dates more than 55 weeks past
                // the anchor pin the thumb at Maximum instead of throwing.
                this.vScrollBar.Value = Math.Min(mid + visOffsetActuals, this.vScrollBar.Maximum);
            }
            else if (diff.Days < 0)
            {
                this.vScrollBar.Value = Math.Max(mid + visOffsetActuals, this.vScrollBar.Minimum);
            }
        }


        /// <summary>
        /// Resets BorderStyleDayOfWeekHeader to UIElementBorderStyle.Default.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetBorderStyleDayOfWeekHeader()
        {
            this.borderStyleDayOfWeekHeader = UIElementBorderStyle.Default;
            this.mainElement.DirtyChildElements( );
        }

        /// <summary>
        /// Determines whether BorderStyleDayOfWeekHeader should be persisted.
        /// </summary>
        /// <returns></returns>
        protected bool ShouldSerializeBorderStyleDayOfWeekHeader()
        {
            return UIElementBorderStyle.Default != this.borderStyleDayOfWeekHeader;
        }

        /// <summary>
        /// Resets BorderStyleWeekNumber to UIElementBorderStyle.Default.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetBorderStyleWeekNumber()
        {
            this.borderStyleWeekNumber = UIElementBorderStyle.Default;
            this.mainElement.DirtyChildElements( );
        }

        /// <summary>
        /// Determines whether BorderStyleWeekNumber should be persisted.
        /// </summary>
        /// <returns></returns>
        protected bool ShouldSerializeBorderStyleWeekNumber()
        {
            return UIElementBorderStyle.Default != this.borderStyleWeekNumber;
        }
		
        /// <summary>
        /// Resets the YearDisplayStyle to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetYearDisplayStyle()
		{
			this.yearDisplayStyle = defaultYearDisplayStyle;                
			this.mainElement.DirtyChildElements( );
		}

        /// <summary>
        /// Determines whether YearDisplayStyle should be persisted.
        /// </summary>
        /// <returns></returns>
        protected bool ShouldSerializeYearDisplayStyle()
		{
			return this.yearDisplayStyle != defaultYearDisplayStyle;
		}

        /// <summary>
        /// Determines if the DayOfWeekHeaderDisplayStyle property should be serialized.
        /// </summary>
        /// <returns></returns>
		protected bool ShouldSerializeDayOfWeekHeaderDisplayStyle()
		{
			return this.dayOfWeekHeaderDisplayStyle != defaultDayOfWeekHeaderDisplayStyle;
		}

        /// <summary>
        /// Resets DayOfWeekHeaderDisplayStyle.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetDayOfWeekHeaderDisplayStyle()
		{
			this.dayOfWeekHeaderDisplayStyle = defaultDayOfWeekHeaderDisplayStyle;
			this.mainElement.DirtyChildElements( );
		}

        /// <summary>
        /// Determines if the property should be serialized.
        /// </summary>
        /// <returns></returns>
        protected bool ShouldSerializeDayOfWeekHeadersVisible()
		{
			return this.dayOfWeekHeadersVisible != defaultDayOfWeekHeadersVisible;
		}
        /// <summary>
        /// ResetS the default DayOfWeekHeaders property.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetDayOfWeekHeadersVisible()
		{
			this.dayOfWeekHeadersVisible = defaultDayOfWeekHeadersVisible;
			this.mainElement.DirtyChildElements( );
		}

        /// <summary>
        /// Determines if the property should be serialized.
        /// </summary>
        /// <returns></returns>
        protected bool ShouldSerializeScrollChangeLarge()
		{
			return this.scrollChangeLarge != defaultScrollChangeLarge;
		}

        /// <summary>
        /// Resets the property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetScrollChangeLarge()
		{
			this.scrollChangeLarge = defaultScrollChangeLarge;
            this.mainElement.DirtyChildElements();
		}

        /// <summary>
        /// Resets the WeekendDisplayStyle to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetWeekendDisplayStyle()
        {
            this.weekendDisplayStyle = defaultWeekendDisplayStyle;
            this.mainElement.DirtyChildElements();
        }

        /// <summary>
        /// Determines if the property should be serialized.
        /// </summary>
        /// <returns></returns>
        protected bool ShouldSerializeWeekendDisplayStyle()
		{
			return this.weekendDisplayStyle != defaultWeekendDisplayStyle;
		}

		/// <summary>
		/// Resets the WeekNumberVisible property to its default value.
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetWeekNumbersVisible()
		{
			this.weekNumbersVisible = defaultWeekNumbersVisible;                
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Determines if the property should be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeWeekNumbersVisible()
		{
			// The default is false, so persisting only when true is the same as comparing with the
			// default.
			return this.weekNumbersVisible;
		}

		/// <summary>
		/// Resets the visible weeks property to the default value.
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetVisibleWeeks()
		{
			this.visibleWeeks = defaultVisibleWeeks;                
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Determines if the property should be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeVisibleWeeks()
		{
			return this.visibleWeeks != defaultVisibleWeeks;
		}
       #endregion Private Methods

		#region Visible Day Helpers

		internal int GetNumberOfVisibleHeaders( )
		{
			// Returning 0 means no headers can be laid out while the calendar info or its days of
			// week are unavailable.
			if ( null == this.CalendarInfo || null == this.CalendarInfo.DaysOfWeek || null == this.GetFirstVisibleDay( ) )
				return 0;

			int count = 0;
			for ( int i = 0; i < 7; i++ )
			{
				if ( this.IsDayOfWeekVisible( (DayOfWeekEnum)i ) )
					count++;
			}

			// Saturday and Sunday share a single header when the weekend is compressed.
			//
			if ( WeekendDisplayStyleEnum.Compressed == this.WeekendDisplayStyle &&
				this.IsDayOfWeekVisible( DayOfWeekEnum.Saturday ) &&
				this.IsDayOfWeekVisible( DayOfWeekEnum.Sunday ) )
				count--;

			return count;
		}

		internal System.DayOfWeek GetActualFirstVisibleDayOfWeek( )
		{
			return this.firstVisibleDay.DayOfWeek;
		}

		/// <summary>
		/// Returns the first visible day. The day is recalculated from the active day only
		/// when it has been invalidated, otherwise the tracked first visible day is returned.
		/// </summary>
		internal DateTime GetFirstVisibleDayAsDateTime( )
		{
			// The first visible day is cached. It is only recalculated after something sets
			// recalcFirstVisibleDay, such as the weekend style or a days-of-week change.
			if ( ! this.recalcFirstVisibleDay )
				return this.firstVisibleDay;

			DateTime activeDate;

			if ( null != this.CalendarInfo )
				activeDate = this.CalendarInfo.ActiveDay.Date;
			else
			{
				this.InternalSetFirstVisibleDay( DateTime.Today );
				return DateTime.Today;
			}

			// The month display is anchored on the first of the active day's month. For example,
			// an active day of 2007-03-20 with Monday first and 2007-03-01 on a Thursday goes back
			// to Monday 2007-02-26.
			DateTime date = new DateTime( activeDate.Year, activeDate.Month, 1 );

			DayOfWeek firstDOW = this.GetFirstVisibleDay( );

			if ( null == firstDOW )
				return this.CalendarInfo.ActiveDay.Date;

			System.DayOfWeek firstDayOfWeek = (System.DayOfWeek)firstDOW.DayOfTheWeek;

			if ( WeekendDisplayStyleEnum.Compressed == this.InternalGetWeekendDisplayStyle( ) )
			{
				if ( firstDayOfWeek == System.DayOfWeek.Saturday || firstDayOfWeek == System.DayOfWeek.Sunday )
				{
					firstDOW = this.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday];
					firstDOW = this.GetNextVisibleDay( firstDOW.DayOfTheWeek );

					// If no weekday after Sunday is visible, there is no valid row start, so the
					// active date itself is used and cached.
					if ( null == firstDOW )
					{
						this.InternalSetFirstVisibleDay( activeDate );
						return activeDate;
					}

					firstDayOfWeek = (System.DayOfWeek)firstDOW.DayOfTheWeek;
				}
			}

			// Go back to the first visible day of the week containing the first of the month.
			//
			for ( int i = 1; i <= 7; i++ )
			{
				if ( date.DayOfWeek == firstDayOfWeek )
					break;

				date = date.Subtract( TimeSpan.FromDays( 1 ) );
			}

			// Caching here clears the recalculation flag and schedules an accessibility reorder
			// notification for the next paint.
			this.InternalSetFirstVisibleDay( date );
			return date;
		}

		internal void InternalSetFirstVisibleDay( DateTime date )
		{
			// This is the single point where the first visible day is stored. Every caller gets
			// the recalculation flag cleared and a reorder notification on the next paint.
			this.firstVisibleDay = date;
			this.recalcFirstVisibleDay = false;
			this.sendAccessibilityReorderEventOnPaint = true;
		}

		internal bool IsDayInAlternateMonth( DateTime date )
		{
			// A date counts as "alternate" when its month parity differs from today's month. For
			// example, if today is in March (odd), April and June dates are alternate and May
			// dates are not. The shading therefore alternates month by month relative to today.
			int todayParity = DateTime.Today.Month % 2;
			int dateParity = date.Month % 2;

			if ( todayParity != dateParity )
				return true;

			return false;
		}

		internal bool IsWeekendDay( DateTime date )
		{
			if ( date.DayOfWeek == System.DayOfWeek.Sunday || date.DayOfWeek == System.DayOfWeek.Saturday )
				return true;

			return false;
		}

		#endregion Visible Day Helpers

		#region Element Lookup

		internal DayUIElement FindDayUIElement( DateTime date )
		{
			return this.FindDayUIElement( date, false );
		}

		internal DayUIElement FindDayUIElement( DateTime date, bool verifyUIElements )
		{
			if ( null == this.ControlUIElement )
				return null;

			Day day = this.CalendarInfo.GetDay( date, true );

			// When the control isn't visible the elements may not have been created yet.
			//
			if ( verifyUIElements && ! this.Visible )
				this.GetCalendarContainerElement( ).VerifyChildElements( );

			return this.GetCalendarContainerElement( ).GetDescendant( typeof( DayUIElement ), day ) as DayUIElement;
		}

		internal DayUIElement GetDayUIElementFromPoint( int x, int y )
		{
			Point point = new Point( x, y );

			MonthAreaUIElement monthArea = this.GetCalendarContainerElement( x, y ).GetDescendant( typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;

			if ( null == monthArea )
				return null;

			foreach ( UIElement element in monthArea.ChildElements )
			{
				if ( element is WeekUIElement )
				{
					WeekUIElement weekElement = (WeekUIElement)element;

					foreach ( UIElement childElement in weekElement.ChildElements )
					{
						if ( childElement is DayUIElement )
						{
							DayUIElement dayElement = (DayUIElement)childElement;

							if ( dayElement.PointInElement( point, false ) )
								return dayElement;
						}
					}
				}
			}

			return null;
		}

		internal WeekNumberUIElement GetWeekNumberUIElementFromPoint( int x, int y )
		{
			Point point = new Point( x, y );

			PreWeekAreaUIElement preWeekArea = this.mainElement.GetDescendant( typeof( PreWeekAreaUIElement ) ) as PreWeekAreaUIElement;

			if ( null == preWeekArea )
				return null;

			foreach ( UIElement element in preWeekArea.ChildElements )
			{
				if ( element is WeekNumberUIElement )
				{
					WeekNumberUIElement weekNumberElement = (WeekNumberUIElement)element;

					if ( weekNumberElement.PointInElement( point ) )
						return weekNumberElement;
				}
			}

			return null;
		}

		internal DayOfWeekHeaderUIElement GetDayOfWeekHeaderUIElementFromPoint( int x, int y )
		{
			Point point = new Point( x, y );

			DayOfWeekHeaderAreaUIElement headerArea = this.mainElement.GetDescendant( typeof( DayOfWeekHeaderAreaUIElement ) ) as DayOfWeekHeaderAreaUIElement;

			if ( null == headerArea )
				return null;

			foreach ( UIElement element in headerArea.ChildElements )
			{
				if ( element is DayOfWeekHeaderUIElement )
				{
					DayOfWeekHeaderUIElement headerElement = (DayOfWeekHeaderUIElement)element;

					if ( headerElement.PointInElement( point ) )
						return headerElement;
				}
			}

			return null;
		}

		#endregion Element Lookup

		#region Keyboard Navigation Helpers

		internal ISelectableItem GetSelectableItem( UltraMonthViewSingleAction action, bool controlKeyDown, bool ShiftKeyDown )
		{
			DateTime date = this.CalendarInfo.ActiveDay.Date;

			switch ( action )
			{
				case UltraMonthViewSingleAction.NextDay:
					date = this.GetNextVisibleDay( date );
					break;

				case UltraMonthViewSingleAction.PreviousDay:
					date = this.GetPreviousVisibleDay( date );
					break;

				case UltraMonthViewSingleAction.SameDayOfWeekInNextWeek:
					date = date.AddDays( 7 );
					break;

				case UltraMonthViewSingleAction.SameDayOfWeekInPreviousWeek:
					date = date.Subtract( new TimeSpan( 7, 0, 0, 0, 0 ) );
					break;

				case UltraMonthViewSingleAction.FirstDayInWeek:
				{
					System.DayOfWeek firstDayOfWeek = this.GetActualFirstVisibleDayOfWeek( );
					TimeSpan oneDay = new TimeSpan( 1, 0, 0, 0, 0 );

					// The date always moves at least one day back before comparing. Starting on
					// the first visible weekday therefore reaches the same weekday one week
					// earlier.
					for ( int i = 0; i < 7; i++ )
					{
						date = date.Subtract( oneDay );
						if ( date.DayOfWeek == firstDayOfWeek )
							break;
					}
				}
					break;

				case UltraMonthViewSingleAction.LastDayInWeek:
				{
					System.DayOfWeek lastDayOfWeek = this.GetLastVisibleDayAsDateTime( ).DayOfWeek;

					// As with FirstDayInWeek, the date moves at least one day forward before
					// comparing, up to seven days.
					for ( int i = 0; i < 7; i++ )
					{
						date = date.AddDays( 1 );
						if ( date.DayOfWeek == lastDayOfWeek )
							break;
					}
				}
					break;

				case UltraMonthViewSingleAction.ToggleDaySelection:
					// The active day itself is returned, so the selection strategy toggles it
					// instead of moving the cursor.
					return this.CalendarInfo.ActiveDay;

				default:
					return null;
			}

			return this.CalendarInfo.GetDay( date, true );
		}

		internal ISelectableItem GetNextVisibleActivity( bool previous )
		{
			// Make sure the first visible day is up to date.
			//
			this.GetFirstVisibleDayAsDateTime( );
			this.GetLastVisibleDayAsDateTime( );

			if ( this.pivotItem is Day )
			{
				Day day = this.pivotItem as Day;
				return this.GetNextVisibleActivity( day.Date, previous );
			}

			UIElement element = null;

			if ( this.pivotItem is Appointment )
			{
				Appointment appointment = this.pivotItem as Appointment;

				element = this.ControlUIElement.GetDescendant( typeof( MultiDayAppointmentUIElement ), appointment );
				if ( null == element )
					element = this.ControlUIElement.GetDescendant( typeof( SingleDayAppointmentUIElement ), appointment );

				if ( null != element )
				{
					if ( previous )
						return this.GetPreviousVisibleActivity( appointment.StartDateTime, new Point( element.Rect.Left, element.Rect.Top - 1 ) );

					return this.GetNextVisibleActivity( appointment.StartDateTime, new Point( element.Rect.Left, element.Rect.Bottom + 1 ) );
				}
			}
			else if ( this.pivotItem is Holiday )
			{
				Holiday holiday = this.pivotItem as Holiday;

				element = this.ControlUIElement.GetDescendant( typeof( MultiDayHolidayUIElement ), holiday );
				if ( null == element )
					element = this.ControlUIElement.GetDescendant( typeof( SingleDayHolidayUIElement ), holiday );

				if ( null != element )
				{
					if ( previous )
						return this.GetPreviousVisibleActivity( holiday.StartDate, new Point( element.Rect.Left, element.Rect.Top - 1 ) );

					return this.GetNextVisibleActivity( holiday.StartDate, new Point( element.Rect.Left, element.Rect.Bottom + 1 ) );
				}
			}
			else if ( this.pivotItem is Note )
			{
				Note note = this.pivotItem as Note;

				element = this.ControlUIElement.GetDescendant( typeof( NoteUIElement ), note );

				if ( null != element )
				{
					if ( previous )
						return this.GetPreviousVisibleActivity( note.Date, new Point( element.Rect.Left, element.Rect.Top - 1 ) );

					return this.GetNextVisibleActivity( note.Date, new Point( element.Rect.Left, element.Rect.Bottom + 1 ) );
				}
			}

			return null;
		}

		internal ISelectableItem GetNextVisibleActivity( DateTime startDate, bool previous )
		{
			DayUIElement dayElement = this.FindDayUIElement( startDate );

			if ( null == dayElement )
				return null;

			Point startPoint = new Point( dayElement.Rect.Left, dayElement.Rect.Top );

			if ( previous )
				return this.GetPreviousVisibleActivity( startDate, startPoint );

			return this.GetNextVisibleActivity( startDate, startPoint );
		}

		internal ISelectableItem GetNextVisibleActivity( DateTime startDate, Point startPoint )
		{
			DateTime date = this.RemoveTime( startDate );
			DateTime lastDate = this.RemoveTime( this.GetLastVisibleDayAsDateTime( ) );

			while ( date <= lastDate )
			{
				if ( this.CalendarInfo.DoesDateRangeHaveVisibleActivity( date ) )
				{
					DayUIElement dayElement = this.FindDayUIElement( date );

					if ( null != dayElement )
					{
						int x = dayElement.Rect.Left + dayElement.Rect.Width / 2;
						int y = dayElement.Rect.Top;

						// Only on the starting day does the scan begin at the given point. Later
						// days are scanned from their top edge.
						if ( this.RemoveTime( startDate ) == this.RemoveTime( date ) )
							y = startPoint.Y;

						// Walk down the center of the day looking for an activity.
						//
						for ( ; y < dayElement.Rect.Bottom; y++ )
						{
							ISelectableItem activity = this.GetActivityFromPointOnDay( x, y, dayElement.Date );
							if ( null != activity )
								return activity;
						}
					}
				}

				date = this.GetNextVisibleDay( date );
			}

			return null;
		}

		internal ISelectableItem GetPreviousVisibleActivity( DateTime startDate, Point startPoint )
		{
			DateTime date = this.RemoveTime( startDate );
			DateTime firstDate = this.RemoveTime( this.GetFirstVisibleDayAsDateTime( ) );

			while ( date >= firstDate )
			{
				if ( this.CalendarInfo.DoesDateRangeHaveVisibleActivity( date ) )
				{
					DayUIElement dayElement = this.FindDayUIElement( date );

					if ( null != dayElement )
					{
						int x = dayElement.Rect.Left + dayElement.Rect.Width / 2;
						int y = dayElement.Rect.Bottom;

						if ( this.RemoveTime( startDate ) == this.RemoveTime( date ) )
							y = startPoint.Y;

						// Walk up the center of the day looking for an activity.
						//
						for ( ; y > dayElement.Rect.Top; y-- )
						{
							ISelectableItem activity = this.GetActivityFromPointOnDay( x, y, dayElement.Date );
							if ( null != activity )
								return activity;
						}
					}
				}

				date = this.GetPreviousVisibleDay( date );
			}

			return null;
		}

		/// <summary>
		/// Returns the appointment, holiday or note at the specified point that starts on the
		/// specified day and is not the current pivot item.
		/// </summary>
		private ISelectableItem GetActivityFromPointOnDay( int x, int y, DateTime dayDate )
		{
			Appointment appointment = this.GetAppointmentFromPoint( x, y );
			// The current pivot item is skipped, and activities are only matched on their start
			// day. A multi-day activity is therefore visited once and not again on each day it
			// spans.
			if ( null != appointment && appointment != this.pivotItem &&
				this.RemoveTime( appointment.StartDateTime ) == this.RemoveTime( dayDate ) )
				return appointment;

			Holiday holiday = this.GetHolidayFromPoint( x, y );
			if ( null != holiday && holiday != this.pivotItem &&
				this.RemoveTime( holiday.StartDate ) == this.RemoveTime( dayDate ) )
				return holiday;

			Note note = this.GetNoteFromPoint( x, y );
			if ( null != note && note != this.pivotItem &&
				this.RemoveTime( note.Date ) == this.RemoveTime( dayDate ) )
				return note;

			return null;
		}

		#endregion Keyboard Navigation Helpers

		#region Overrides

		#region IsInputKey

		/// <summary>
		/// Determines if the specified key the container or the associated
		/// controls should process as an input key.
		/// </summary>
		/// <param name="keyData">Key code.</param>
		/// <returns>Returns true if it is an input key.</returns>
		protected override bool IsInputKey(Keys keyData)
		{
			if ( ! this.ContainsFocus )
				return false;

			if ( this.KeyActionMappings.IsKeyMapped( keyData, (long)this.CurrentState) )
				return true;
			else
				return base.IsInputKey(keyData);
		}
		#endregion IsInputKey

		#region IsKeyMapped

		/// <summary>
		/// Determines whether the specified key is mapped to an action in the current state.
		/// </summary>
		/// <param name="keyData">Key code.</param>
		/// <returns>True if the key is mapped.</returns>
		protected internal override bool IsKeyMapped( Keys keyData )
		{
			return this.KeyActionMappings.IsKeyMapped( keyData, (long)this.CurrentState );
		}
		#endregion IsKeyMapped


		#region Dispose
		/// <summary>
		/// disposes of the ultraMonthViewSingle.
		/// Releases the license
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing )
		{
			// Release the license
			//
			if ( disposing && null != this.license )
			{
				this.license.Dispose();
				this.license = null;
			}

			base.Dispose( disposing );
		}

		/// <summary>Gets the element representing the entire ultraMonthView.</summary>
        protected override ControlUIElementBase ControlUIElement
		{
			get 
			{
				return this.mainElement;
			}
		}
		
		#endregion Dispose

		#endregion Overrides

        #region License Management

        Infragistics.Shared.UltraLicense IUltraLicensedComponent.License
        {
            get
            {
                return this.license;
            }
        }
        #endregion License Management
    
        #region InternalGetWeekendDisplayStyle

        internal WeekendDisplayStyleEnum InternalGetWeekendDisplayStyle()
        {
            // If either weekend day is hidden there is nothing to compress, so the style resolves
            // to Full regardless of the WeekendDisplayStyle property.
            if ( !this.IsDayOfWeekVisible(DayOfWeekEnum.Saturday) ||
                !this.IsDayOfWeekVisible(DayOfWeekEnum.Sunday) )
                return WeekendDisplayStyleEnum.Full;

            return this.WeekendDisplayStyle;        
        }
        #endregion

		#region DirtyControlChildElements
		/// <summary>
		/// Called whenever the display titles font changed notifications are send
		/// out. Since ui elements do not monitor any extra events on the control apart
		/// from ui role and similar events, this method is called in response to
		/// those notifications to give control a chance to dirty the child elements.
		/// </summary>
		protected override void DirtyControlChildElements( bool invalidate )
		{
			this.mainElement.DirtyChildElements( invalidate );
		}
		#endregion DirtyControlChildElements

		#region GetDayPortionOfDisplayString

		/// <summary>
		/// Returns localized date portion of longdatepattern -- not showing day of week
		/// </summary>
		/// <param name="dayNumber"></param>
		/// <returns></returns>
		internal string GetDayPortionOfDisplayString(int dayNumber)
		{
			string monthDayPattern = null;

			// Use the CurrentCulture.DateTimeFormat instead of the UI culture.
			//
			monthDayPattern = CultureInfo.CurrentCulture.DateTimeFormat.MonthDayPattern;

			// If the month-day pattern has no quoted literal, there is no suffix to copy, so the
			// plain day number is returned.
			if ( -1 == monthDayPattern.IndexOf( '\'' ) )
				return dayNumber.ToString();
            
			try
			{
				char escapeChar = '\'';
				string longDatePattern = null;

				longDatePattern = CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;
				
				string dayPortion = dayNumber.ToString();

				// this is extra to see if this has been localized
				//				
				if ( ! UltraScheduleControlBase.ContainsChar( longDatePattern, escapeChar ) )
					return dayPortion;

				// get rid of day of week
				// 
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "dddd", String.Empty, ref longDatePattern );
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "ddd", String.Empty, ref longDatePattern );

				// extra check to see if simple localization had been done
				// 
				if ( ! UltraScheduleControlBase.ContainsChar( longDatePattern, 'd' ) )
					return dayPortion;

				// replace double d with single
				// 
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "dd", "d", ref longDatePattern );
			
				// get position of d
				// 
				int dIndex = -1;
				int i = 0;
				for ( i = 0; i < longDatePattern.Length; i++ )
				{
					if ( 'd' == longDatePattern[i] && ! this.IsPartOfLiteralString( longDatePattern, 'd', i ) )
					{
						dIndex = i;
						break;
					}
				}

				// determine placement of escape characters around that d
				// 
				int preEscIndex = -1;
				int postEscIndex = -1;

				if ( dIndex < longDatePattern.Length - 1 )
				{
					// d in middle or front of string -- check next character(s)
					// bias for post text over pre text
					//
					for ( i = dIndex + 1; i < longDatePattern.Length; i++ )
					{
						// Searching forward, the first quote after the day opens the literal and
						// the next one closes it.
						if ( escapeChar == longDatePattern[i] && preEscIndex < 0 )
							preEscIndex = i;

						if ( escapeChar == longDatePattern[i] && i > preEscIndex )
						{
							postEscIndex = i;
							break;
						}
					}
				
					if ( preEscIndex > -1 && postEscIndex > -1 )
					{
						// might be some bogus data in there
						// 
						if ( dIndex != preEscIndex - 1 && dIndex != postEscIndex + 1 )
							return dayPortion;

						// For a pattern of "d'.' MMMM yyyy", dIndex is 0 and the quotes are at 1
						// and 3. The substring is ".", so day 5 becomes "5.".
						string escapedEdit = longDatePattern.Substring( preEscIndex + 1 , postEscIndex - preEscIndex - 1 ); 

						return dayPortion + escapedEdit;
					}

					if ( preEscIndex < 0 && postEscIndex < 0 )
					{
						// make sure there's at least one character to come
						// 
						if ( dIndex < 2 )
							return dayPortion;

						// ok, do a search in opposite direction
						//
						for ( i = dIndex - 1; i >= 0; i-- )
						{
							if ( escapeChar == longDatePattern[i] && postEscIndex < 0 )
								postEscIndex = i;

							if ( escapeChar == longDatePattern[i] && i < postEscIndex )
							{
								preEscIndex = i;
								break;
							}
						}
				
						if ( preEscIndex > -1 && postEscIndex > -1 )
						{
							// might be some bogus data in there
							// 
							if ( dIndex != preEscIndex - 1 && dIndex != postEscIndex + 1 )
								return dayPortion;

							string escapedEdit = longDatePattern.Substring( preEscIndex + 1, postEscIndex - preEscIndex - 1 );

							// The same example with the text in front, "MMMM 'x'd", returns the
							// literal followed by the day number.
							return escapedEdit + dayPortion;
						}
					}
				}

				// the approach did not work, just return plain number
				// 
				return dayPortion;
			}   
			catch
			{
				return dayNumber.ToString();
			}

		}
		#endregion GetDayPortionOfDisplayString

		#region IsPartOfLiteralString

		internal bool IsPartOfLiteralString( string text, char character, int pos )
		{
			char escapeChar = '\'';

			int startEscapedString = -1;
			int endEscapedString = -1;
				
			// Quotes are paired from left to right. For "d 'de' MMMM", the quotes at 2 and 5
			// enclose positions 3 and 4, so a 'd' at 3 is literal.
			for ( int i = 0; i < text.Length; i++ )
			{
				if ( escapeChar == text[i] && startEscapedString < 0 )
					startEscapedString = i;

				if ( escapeChar == text[i] && i > startEscapedString )
					endEscapedString = i;

				if ( startEscapedString > -1 && endEscapedString > -1 )
				{
					if ( startEscapedString < pos && endEscapedString > pos )
						return true;
					else
					{
						// After each closed pair the search restarts, so later literals are
						// checked separately.
						startEscapedString = -1;
						endEscapedString = -1;
					}
				}
			}

			return false;
		}
		#endregion IsDInLiteralString

		#region OnCalendarLookChanged

		/// <summary>
		/// This is called whenever the associated calendar look changes.
		/// </summary>
		/// <param name="sender">The object whose calendar look changed.</param>
		/// <param name="args">Specifies the property that changed.</param>
		protected override void OnCalendarLookChanged( object sender, CalendarLookChangedEventArgs args )
		{
			base.OnCalendarLookChanged( sender, args );
            
			if ( args.PropChangeInfo.PropId is Infragistics.Win.UltraWinSchedule.PropertyIds )
			{
				switch ( (Infragistics.Win.UltraWinSchedule.PropertyIds)args.PropChangeInfo.PropId )
				{
					case Infragistics.Win.UltraWinSchedule.PropertyIds.ScrollBarLook:

						// The scroll bar look is only copied when the change came directly from
						// ScrollBarLook, not from a nested property.
						if ( null == args.PropChangeInfo.Trigger && null != this.vScrollBar )
							this.vScrollBar.ScrollBarLook = this.CalendarLook.ScrollBarLook;

						break;
				}
			}

			this.ControlUIElement.DirtyChildElements( true );
		}		
		#endregion OnCalendarLookChanged
        
  		#region OnCalendarInfoChanged

		/// <summary>
		/// This is called whenever the associated calendarinfo is changed.
		/// </summary>
		/// <param name="sender">The ultrascheduleview object whose CalendarInfo object changed.</param>
		/// <param name="args">Specifies the property that changed.</param>
		protected override void OnCalendarInfoChanged( object sender, CalendarInfoChangedEventArgs args )
		{
			base.OnCalendarInfoChanged( sender, args );

			if ( null == this.ControlUIElement )
				return;

			// The elements are built on demand so the lookups below can find the month or owner
			// area.
			if ( this.ControlUIElement.ChildElements.Count == 0 )
				this.ControlUIElement.VerifyChildElements();

			UIElement uie = null;
			
			if ( this.IsAppointmentGroupingInEffect )
				uie = this.ControlUIElement.GetDescendant( typeof(OwnerAreaUIElement) );
			else
				uie = this.ControlUIElement.GetDescendant( typeof(MonthAreaUIElement) );

			if ( null == uie )
				return;
			
			switch ( (Infragistics.Win.UltraWinSchedule.PropertyIds)args.PropChangeInfo.PropId )
			{
				case Infragistics.Win.UltraWinSchedule.PropertyIds.Appointments:
				case Infragistics.Win.UltraWinSchedule.PropertyIds.Holidays:
				case Infragistics.Win.UltraWinSchedule.PropertyIds.Notes:

					// Dirty the child elements so the calendar is redrawn when activities
					// are added or removed, also at design time.
					//
					this.ControlUIElement.DirtyChildElements( );

					break;

				case Infragistics.Win.UltraWinSchedule.PropertyIds.Day:
					break;

				case Infragistics.Win.UltraWinSchedule.PropertyIds.DaysOfWeek:
					this.recalcFirstVisibleDay = true;
                    
					// The weekday that starts a row may have changed, so the first visible day and
					// the scroll anchor are recalculated together.
					this.FirstScrollDate = this.GetFirstVisibleDayAsDateTime();

					this.ControlUIElement.DirtyChildElements( true );
					break;

				case Infragistics.Win.UltraWinSchedule.PropertyIds.FirstDayOfWeek:
					this.recalcFirstVisibleDay = true;

					this.FirstScrollDate = this.GetFirstVisibleDayAsDateTime();

					this.ControlUIElement.DirtyChildElements( true );
					break;

				case Infragistics.Win.UltraWinSchedule.PropertyIds.SelectedAppointments:
				case Infragistics.Win.UltraWinSchedule.PropertyIds.SelectedHolidays:
				case Infragistics.Win.UltraWinSchedule.PropertyIds.SelectedNotes:


					this.ControlUIElement.DirtyChildElements( true );
					break;

				case Infragistics.Win.UltraWinSchedule.PropertyIds.YearsList:
				case Infragistics.Win.UltraWinSchedule.PropertyIds.DaysOfYear:
				case Infragistics.Win.UltraWinSchedule.PropertyIds.DaysOfMonth:
				{
					Day day = null;
					day = (Day)args.PropChangeInfo.FindSource(typeof(Day));					

					// if it's a specific date, just dirty it's header
					//
					if ( null != day )
					{
						DayUIElement dayElem = FindDayUIElement ( day.Date, true );

						// If the day element is not found, return.
						//
						if ( null == dayElem )
							break;

						dayElem.DirtyChildElements(true);
						break;
					}
					else
						uie.DirtyChildElements( true );
				}
					break;
				case Infragistics.Win.UltraWinSchedule.PropertyIds.SelectTypeDay:
					// The strategies need to be reset when the SelectType property changes.
					//
					ResetSelectionStrategyDay( );
					break;
				case Infragistics.Win.UltraWinSchedule.PropertyIds.SelectTypeActivity:
					ResetSelectionStrategyActivity( );
					break;

				case Infragistics.Win.UltraWinSchedule.PropertyIds.AlternateSelectedDays:
				case Infragistics.Win.UltraWinSchedule.PropertyIds.SelectedDays:
					uie.DirtyChildElements( true );
					break;
                
				case Infragistics.Win.UltraWinSchedule.PropertyIds.ActiveDay:
 
					// previousActiveDay is updated below on every change. This lets the old active
					// cell repaint without its active look.
					DayUIElement dayElementPrev = this.FindDayUIElement( this.previousActiveDay, true );

					if ( null != dayElementPrev )
						dayElementPrev.DirtyChildElements();
                    
					// Dirty the Active Day as well
					// 
					DayUIElement dayElement = this.FindDayUIElement( this.CalendarInfo.ActiveDay.Date );

					if ( null != dayElement )
						dayElement.DirtyChildElements();
					else
						this.ScrollDayIntoView( this.CalendarInfo.ActiveDay.Date );

					// Keep track of the active day so the element of the previous active day
					// can be found the next time the active day changes.
					// 
					this.previousActiveDay = this.CalendarInfo.ActiveDay.Date;

					break;

				default:
					this.ControlUIElement.DirtyChildElements();
					break;
			}

            // Send the reorder notification when activities are added or removed, and the focus
            // notification when the active day changes. Both are sent when the control paints.
            //
			switch ( (Infragistics.Win.UltraWinSchedule.PropertyIds)args.PropChangeInfo.PropId )
			{
				// Accessibility notifications are not sent right away. The flags hold them until
				// the next paint, when the elements exist.
				case PropertyIds.Appointments:
				case PropertyIds.Holidays:
				case PropertyIds.Notes:
				case PropertyIds.DaysOfWeek:
				case PropertyIds.FirstDayOfWeek:

					this.sendAccessibilityReorderEventOnPaint = true;
					break;

				case PropertyIds.ActiveDay:

					this.sendAccessibilityFocusEventOnPaint = true;
					break;
			}
		}
		#endregion OnCalendarInfoChanged
        
		#region OnScrollValueChanged
		/// <summary>
		/// Called when a propertychanged notification is received from the vscrollbar.
		/// Processes the value to determine how to set a tooltip
		/// </summary>
		/// <param name="sender">The UltraScheduleControlBase object whose designerHelper changed. The scrollbar.</param>
		/// <param name="args">Specifies the property that changed.</param>
		protected override void OnScrollValueChanged (object sender, EventArgs args)
		{
			// If a scroll was canceled, scroll the value back to the "lastScrollValue"
			// and don't process further.
			//
			if ( this.scrollActionCanceled )
			{
                // This restores the thumb after a BeforeScroll cancel or an out-of-range scroll.
                // The flag is cleared so that the restoring change itself is processed normally
                // next time.
                this.vScrollBar.Value = this.lastScrollValue;
				this.scrollActionCanceled = false;
				return;
			}

			DateTime firstVisibleDateTime = this.FirstScrollDate;

            // The thumb position is turned into a date the same way as in OnInternalScroll. The
            // distance from the middle value counts weeks from FirstScrollDate, so a value of 56
            // shows FirstScrollDate plus 14 days in the tooltip.
            int mid = (this.vScrollBar.Maximum - this.vScrollBar.Minimum) / 2;

            int visOffsetActuals = Math.Abs(this.vScrollBar.Value  - mid );
            if (this.vScrollBar.Value  > mid )
            {
				firstVisibleDateTime = firstVisibleDateTime.Add( TimeSpan.FromDays( visOffsetActuals * 7 ) );
            }
            else if  (this.vScrollBar.Value < mid )
            {
				firstVisibleDateTime = firstVisibleDateTime.Subtract( TimeSpan.FromDays(visOffsetActuals * 7) );
            }


			try
			{
				this.scrollTip.ToolTipText = firstVisibleDateTime.ToString("d");
			}
			catch
			{
				this.scrollTip.ToolTipText = firstVisibleDateTime.ToString();
			}
		}
		#endregion OnScrollValueChanged

		#region OnInternalScroll

        /// <summary>
        /// Occurs when the user presses the up/down arrow keys while the control is focused.
        /// </summary>
        /// <param name="sender">The object that represents the sender.</param>
        /// <param name="args">Parameter of ScrollEventArgs that specifies the type of scroll operation along with the new and old scroll handle values.</param>
        protected override void OnInternalScroll(object sender, ScrollEventArgs args)
        {
			switch ( args.Type )
			{
				case ScrollEventType.SmallDecrement:
				case ScrollEventType.SmallIncrement:
                case ScrollEventType.LargeDecrement:
                case ScrollEventType.LargeIncrement:
				case ScrollEventType.ThumbPosition:
				case ScrollEventType.ThumbTrack:
				case ScrollEventType.First:
				case ScrollEventType.Last:					

					BeforeScrollEventArgs e = new BeforeScrollEventArgs(this, args.Type);
					this.OnBeforeScroll(e);

					// Setting the flag here makes the value change that follows roll back, and it
					// also suppresses AfterScroll at the end of this method.
					if (e.Cancel)
					{
						this.scrollActionCanceled = true;
						return;
					}
					else
						this.scrollActionCanceled = false;

					break;
			}

			// Calc the amount to scroll by
			int stepAmount = 0;
			bool backward = false;
			switch ( args.Type ) 
			{
				case ScrollEventType.First:
					{
						stepAmount = this.vScrollBar.Value  - this.vScrollBar.Minimum;
						backward = true;
					}
					break;
				case ScrollEventType.Last:
				{
					stepAmount = this.vScrollBar.Maximum - this.vScrollBar.Value;
					backward = false;
				}
					break;
				case ScrollEventType.SmallIncrement:
				{
					stepAmount = this.ScrollChangeSmall;
					backward = false;
				}
					break;
				case ScrollEventType.SmallDecrement:
				{
					stepAmount = this.ScrollChangeSmall;
					backward = true;
				}
					break;

				case ScrollEventType.LargeDecrement:
				{
					stepAmount = this.ScrollChangeLarge;
					backward = true;
				}
					break;
				case ScrollEventType.LargeIncrement:
				{
					stepAmount = this.ScrollChangeLarge;
					backward = false;
				}
					break;
				case ScrollEventType.ThumbPosition:
				{
					// The thumb position maps to a date as FirstScrollDate plus 7 days for each
					// step from the middle value.
					DateTime positionFromDate = this.FirstScrollDate;

					int mid = (this.vScrollBar.Maximum - this.vScrollBar.Minimum) / 2;

					// The offset is in weeks.
					//
					int visOffsetActuals = Math.Abs(this.vScrollBar.Value  - mid );
					if (this.vScrollBar.Value  > mid )
					{
						positionFromDate = positionFromDate.Add( TimeSpan.FromDays( visOffsetActuals * 7 ) );
					}
					else if  (this.vScrollBar.Value < mid )
					{
						positionFromDate = positionFromDate.Subtract( TimeSpan.FromDays(visOffsetActuals * 7) );
					}
 
					// The first visible day is only taken from the thumb while the date is inside
					// MinDate..MaxDate. Otherwise it snaps to the week of the nearer limit.
					if ( positionFromDate >= this.CalendarInfo.MinDate  &&
						positionFromDate <= this.CalendarInfo.MaxDate ) 
					{
						this.InternalSetFirstVisibleDay( positionFromDate );

						this.recalcFirstVisibleDay = false;

						this.ControlUIElement.DirtyChildElements( true );
					}
					else
					{
						// This stays Today only when neither limit is crossed, which the enclosing
						// condition rules out.
						DateTime newActiveDate = DateTime.Today;

						if ( positionFromDate > this.CalendarInfo.MaxDate )
						{
							newActiveDate = GetFirstVisibleDateInWeekFromDate( this.CalendarInfo.MaxDate );
						}

						if ( positionFromDate < this.CalendarInfo.MinDate )
						{
							newActiveDate = GetFirstVisibleDateInWeekFromDate( this.CalendarInfo.MinDate );
						}
                        
						// Update the first visible day and reset the thumb position.
						// 
						this.InternalSetFirstVisibleDay( newActiveDate );
						// The thumb is moved to match the clamped date before NewValue is
						// overwritten, so the scroll bar does not land on the out-of-range value.
						SetThumbPositionFromDate( newActiveDate );

						// Since the date is outside the range, prevent the actual scrollbar
						// from scrolling by setting the new value.
						//
						args.NewValue = this.vScrollBar.Value;

						this.mainElement.DirtyChildElements( );	
					}
					break;
				}

				case ScrollEventType.ThumbTrack:
				{
					DateTime positionFromDate = this.FirstScrollDate;

					int mid = (this.vScrollBar.Maximum - this.vScrollBar.Minimum) / 2;

					int visOffsetActuals = Math.Abs(this.vScrollBar.Value  - mid );
					if (this.vScrollBar.Value  > mid )
                    {
						positionFromDate = positionFromDate.Add( TimeSpan.FromDays( visOffsetActuals * 7 ) );
                    }
					else if  (this.vScrollBar.Value < mid )
                    {
						positionFromDate = positionFromDate.Subtract( TimeSpan.FromDays(visOffsetActuals * 7) );
                    }


					this.scrollTip.ToolTipText = positionFromDate.ToString("d");

					Point scrollTipPoint = Cursor.Position;

					// The tip is moved 100 pixels left of the cursor so it does not sit under the
					// pointer. Near the left screen edge it stays at the cursor.
					if ( scrollTipPoint.X > 100 )
						scrollTipPoint.X -= 100;

					this.scrollTip.BackColor = SystemColors.Info;

					// Gray out the tip when the date is outside the allowed range.
					//
					if ( positionFromDate < this.CalendarInfo.MinDate || positionFromDate > this.CalendarInfo.MaxDate )
						this.scrollTip.ForeColor = SystemColors.GrayText;
					else
						this.scrollTip.ForeColor = SystemColors.InfoText;

					// The tip is only shown on the first ThumbTrack of a drag. Later tracks just
					// update its text and colors, and EndScroll hides it.
					if ( ! this.isDraggingScrollThumb )
						this.scrollTip.Show( scrollTipPoint );

					this.isDraggingScrollThumb = true;
				}
					break;

				case ScrollEventType.EndScroll:

                    if ( this.isDraggingScrollThumb )
					{
						this.scrollTip.Hide();
						this.isDraggingScrollThumb = false;
					}



					break;
			}

			switch ( args.Type )
			{
				case ScrollEventType.First:
				case ScrollEventType.Last:
					// Calculate the new stepAmount in weeks.
					//
					DateTime firstVisibleDateTime = this.GetFirstVisibleDayAsDateTime(); 

					// For First the gap is current minus target and the backward flag is true. For
					// Last it is target minus current with backward false, so stepAmount is
					// positive in both cases.
					DateTime newDate = new DateTime();
					TimeSpan diff = new TimeSpan();
					if ( System.Windows.Forms.ScrollEventType.First == args.Type )
					{
						// The earliest position is clamped to MinDate and then aligned to the
						// start of that visible week, so First never shows a week before the
						// allowed range.
						newDate = this.GetEarliestThumbDate();
						if ( newDate < this.CalendarInfo.MinDate )
							newDate = this.CalendarInfo.MinDate;
                        
						newDate = GetFirstVisibleDateInWeekFromDate( newDate );

						diff = firstVisibleDateTime.Subtract( newDate );
					}

					if ( System.Windows.Forms.ScrollEventType.Last == args.Type )
					{
						newDate = this.GetLatestThumbDate();
						if ( newDate > this.CalendarInfo.MaxDate )
							newDate = this.CalendarInfo.MaxDate;

						newDate = GetFirstVisibleDateInWeekFromDate( newDate );

						diff = newDate.Subtract( firstVisibleDateTime );
					}
                
					// Only whole weeks are scrolled. A 20-day gap to the earliest thumb date moves
					// 2 weeks.
					stepAmount = diff.Days / 7;

					// Now scroll
					//
					this.ScrollControl (stepAmount, backward, args.Type, false );

					break;

				case ScrollEventType.SmallDecrement:
				case ScrollEventType.SmallIncrement:
                case ScrollEventType.LargeDecrement:
                case ScrollEventType.LargeIncrement:
					this.ScrollControl ( stepAmount, backward, args.Type, false );
					break;
			}
            
					
			// EndScroll raises no AfterScroll, and a cancelled scroll resets the flag and forces
			// the scroll bar to keep its current value.
			if ( !this.scrollActionCanceled && args.Type != ScrollEventType.EndScroll )					
			{
				AfterScrollEventArgs e = new AfterScrollEventArgs( this, args.Type );
				this.OnAfterScroll(e);	
			}
			else
			{
				this.scrollActionCanceled = false;
				args.NewValue = this.vScrollBar.Value;
			}
        }
        #endregion OnInternalScroll

		#region GetGenericDayOfWeekHeaderRect
		/// <summary>
		/// Computes the general Day of week header rect.
		/// </summary>
		/// <returns></returns>
		protected internal override Rectangle GetGenericDayOfWeekHeaderRect()
		{
			Rectangle rect = new Rectangle( 0, 0, this.Width, this.GetRequiredDayOfWeekHeaderHeight() );
			return rect;
		}
		#endregion GetGenericDayOfWeekHeaderRect

		#region GetRequiredDayOfWeekHeaderHeight

		/// <summary>
		/// Calculates the height of the day of week header.
		/// </summary>
		/// <returns></returns>
		protected internal override int GetRequiredDayOfWeekHeaderHeight()
		{
			int fontHeight = 0;
			int imageHeight = 0;

			AppearanceData appearance = new AppearanceData();
			AppearancePropFlags requestedProps = (AppearancePropFlags)0L;
			requestedProps = (
				AppearancePropFlags.FontData | AppearancePropFlags.ForeColor | AppearancePropFlags.Image
				);

			for( int i = 0; i < 7; i++ )
			{
				DayOfWeek d = this.CalendarInfo.DaysOfWeek[(DayOfWeekEnum)i];

				this.ResolveDayOfWeekHeaderAppearance( ref d, ref appearance, ref requestedProps );
                
				// The height is taken from a header whose font point size is larger than the pixel
				// height measured so far. Each line of text is measured with its own appearance.
				if ( appearance.FontData.SizeInPoints > fontHeight )
				{
					Size stringSize = this.MeasureString(d.LongDescriptionResolved, d);
					fontHeight = stringSize.Height;
				}

				// include the image in our calculation
				//
				if ( appearance.HasPropertyBeenSet( AppearancePropFlags.Image ) )
				{
					Image img = appearance.Image as Image;

					if ( null != img && img.Height > imageHeight )
						imageHeight = img.Height;
				}
			}

			int height = Math.Max( fontHeight, imageHeight);

			if ( height > 0 )
			{
				// Padding is only added to heights under 20 pixels, so large fonts or images are
				// not padded further.
				if ( height < 20 )
					height += headerPadding;

				return height;
			}

			// When neither text nor images give a height, "Wj" measures a line with both a tall
			// letter and a descender in the control font.
			Size size = this.MeasureString( "Wj", this );
			height = size.Height;
			
			if ( height < 20 )
				height += headerPadding;

			return height;
		}
		#endregion GetRequiredDayOfWeekHeaderHeight

		#region GetPreWeekAreaWidth
		/// <summary>
		/// Calculates the width of the preweek area
		/// </summary>
		/// <returns>Returns the width of the preweek area</returns>
		protected internal override int GetPreWeekAreaWidth()
		{
			if ( ! this.WeekNumbersVisible )
				return 0;

			Graphics graphics = this.GetCachedGraphics();

			// The week number column is sized to fit two wide characters in the control font.
			int wd = this.MeasureStringF(graphics, "WW", this.Font).ToSize().Width;

			this.ReleaseCachedGraphics( graphics );

			return wd;	
		}
		#endregion GetPreWeekAreaWidth

        #region OnGotFocus

        /// <summary>
        /// Called when the control has focus.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnGotFocus( System.EventArgs e )
        {
            if ( this.ContainsFocus )
            {
                //Send the focus events to our clients..
                this.AccessibilityNotifyClientsInternal( AccessibleEvents.Focus, 0 );
            }

            base.OnGotFocus( e );
        }
        #endregion OnGotFocus

		#region OnPaint

		/// <summary>
		/// Called at end to paint anything that needs to be painted after all the elements are painted.
		/// </summary>
		/// <param name="pe"></param>
		protected override void OnPaint( PaintEventArgs pe )
		{
			base.OnPaint( pe );

            // The accessibility notifications are sent during paint when it's safe
            // to reference the already painted elements.
            //
            if ( this.sendAccessibilityFocusEventOnPaint )
            {
                this.AccessibilityNotifyClientsInternal( AccessibleEvents.Focus, 0 );
                this.sendAccessibilityFocusEventOnPaint = false;
            }

			if ( this.sendAccessibilityReorderEventOnPaint )
			{
				this.AccessibilityNotifyClientsInternal( AccessibleEvents.Reorder, -1 );
				this.sendAccessibilityReorderEventOnPaint = false;
			}
		}

		#endregion // OnPaint

		internal Owner GetFirstVisibleOwner( )
		{
			// Index 0 is the leftmost owner in view.
			Owner owner = this.GetOwnersInView()[ 0 ];
			if ( null == owner )
				return null;
			return owner;
		}

		internal Owner GetLastVisibleOwner( )
		{
			// The last owner in view is at VisibleOwnerCountResolved - 1.
			Owner owner = this.GetOwnersInView()[ this.VisibleOwnerCountResolved - 1 ];
			if ( null == owner )
				return null;
			return owner;
		}
		
		internal AccessibleObject GetOwnerAccessibleObject( Owner owner )
		{
			UIElement element = this.UIElement.GetDescendant(
				typeof( OwnerUIElement ), owner );

			if ( null == element )
				return null;

			return element.AccessibilityInstance;
		}

		internal AccessibleObject GetFirstVisibleOwnerAccessibleObject( )
		{
			Owner owner = this.GetFirstVisibleOwner();
			if ( null == owner )
				return null;

			return this.GetOwnerAccessibleObject( owner );
		}

		internal AccessibleObject GetLastVisibleOwnerAccessibleObject( )
		{
			Owner owner = this.GetLastVisibleOwner();
			if ( null == owner )
				return null;

			return this.GetOwnerAccessibleObject( owner );
		}
		
		internal AccessibleObject GetOwnerHeaderScrollButtonAccessibleObject( bool previous )
		{
			Owner owner = null;

			if ( previous )
				owner = this.GetFirstVisibleOwner( );
			else
				owner = this.GetLastVisibleOwner( );
			if ( null == owner )
				return null;

			UIElement ownerUIElement = this.UIElement.GetDescendant(
				typeof( OwnerUIElement ), owner );
			if ( null == ownerUIElement )
				return null;

			UIElement scrollButtonUIElement = ownerUIElement.GetDescendant( typeof(
				OwnerHeaderScrollButtonUIElement ) );

			if ( null == scrollButtonUIElement )
				return null;

			return scrollButtonUIElement.AccessibilityInstance;
		}

		internal int GetVisibleDayOfWeekCount( )
		{
			int visibleDowCount = 0;
            foreach ( DayOfWeek dow in this.CalendarInfo.DaysOfWeek )
			{
				if ( dow.Visible )
					visibleDowCount++;
			}
			return visibleDowCount;
		}
		
		internal AccessibleObject GetRelativeDayAccessibleObject(
			MonthAreaUIElement monthAreaUIElement,
			DateTime start,
			int dayOffset )
		{
			DateTime day = start.AddDays( dayOffset );
            // A hidden weekday is replaced by the nearest visible day in the direction of the
            // offset. Only one step is taken.
            if ( !this.CalendarInfo.DaysOfWeek[day.DayOfWeek].Visible )
			{
				if ( dayOffset < 0 )
					day = this.GetPreviousVisibleDay( day );
				else
					day = this.GetNextVisibleDay( day );
			}

			DayUIElement dayElement = monthAreaUIElement.GetDescendant(
				typeof( DayUIElement ), day ) as DayUIElement;

			if ( null == dayElement )
				return null;

			return dayElement.AccessibilityInstance;			
		}

        internal bool SelectItem( ISelectableItem item, bool shift, bool control )
        {
            if ( null != item )
            {
                ISelectionStrategy selStrategy = ((ISelectionManager)this).GetSelectionStrategy( item );
                if ( null != selStrategy )
                {                       
						// Single-select strategies take the three-argument overload. Other
						// strategies use Control both as the control key and as the multi-select
						// flag.
						if ( selStrategy.GetType() == typeof( SelectionStrategySingle ) 
							||  selStrategy.GetType() == typeof( SelectionStrategySingleAutoDrag ) )
							return selStrategy.ProcessKeyBoardItem(item, shift, control);
						else
							return selStrategy.ProcessKeyBoardItem(item, shift, control, control);
                }
            }
            return false;
        }

        #region AccessibilityInstance

		/// <summary>
		/// Creates the accessible object for the control.
		/// </summary>
		/// <returns>The accessible object for the control.</returns>
		protected override AccessibleObject CreateAccessibilityInstance( )
		{
			return new MonthViewSingleAccessibleObject( this );
		}

		internal AccessibleObject CreateAccessibilityInstance( object relatedObject )
		{
			return this.CreateAccessibilityInstance( new object[] { relatedObject } );
		}

		/// <summary>
		/// Creates the accessible object for the specified related objects.
		/// </summary>
		/// <param name="relatedObjects">The objects the accessible object is created for.</param>
		/// <returns>The accessible object or null.</returns>
		protected internal virtual AccessibleObject CreateAccessibilityInstance( object[] relatedObjects )
		{
			AccessibleObject retVal = null;

			// The array length chooses the kind of object: 1 for a single element, 2 for the part
			// of a multi-day activity that falls on one day, and 4 for an activity with its
			// control, parent accessible object and child index.
			switch ( relatedObjects.Length )
			{
				case 1:
				{
					object relatedObject = relatedObjects[0];

					if ( relatedObject is DayUIElement )
					{
						retVal = new DayUIElement.DayAccessibleObject( relatedObject as DayUIElement ).AccessibleObject;
					}
					else if ( relatedObject is SingleDayAppointmentUIElement )
					{
						retVal = new SingleDayAppointmentUIElement.SingleDayAppointmentAccessibleObject(
							relatedObject as SingleDayAppointmentUIElement).AccessibleObject;
					}
					else if ( relatedObject is OwnerUIElement )
					{
						retVal = new OwnerUIElement.OwnerAccessibleObject(
							relatedObject as OwnerUIElement ).AccessibleObject;
					}
					else if ( relatedObject is OwnerHeaderScrollButtonUIElement )
					{
						retVal = new OwnerHeaderScrollButtonUIElement.OwnerHeaderScrollButtonAccessibleObject( 
							relatedObject as OwnerHeaderScrollButtonUIElement ).AccessibleObject;
					}
					else if ( relatedObject is OwnerHeaderDropDownButtonUIElement )
					{
						retVal = new OwnerHeaderDropDownButtonUIElement.OwnerHeaderDropDownButtonAccessibleObject(
							relatedObject as OwnerHeaderDropDownButtonUIElement ).AccessibleObject;
					}
					else if ( relatedObject is MonthAreaUIElement )
					{
						retVal = new MonthAreaUIElement.MonthAreaAccessibleObject(
							relatedObject as MonthAreaUIElement ).AccessibleObject;
					}
					else if ( relatedObject is WeekUIElement )
					{
						retVal = new WeekUIElement.WeekAccessibleObject(
							relatedObject as WeekUIElement ).AccessibleObject;
					}
					else if ( relatedObject is SingleDayHolidayUIElement )
					{
						retVal = new SingleDayHolidayUIElement.SingleDayHolidayAccessibleObject(
							relatedObject as SingleDayHolidayUIElement ).AccessibleObject;
					}
					else if ( relatedObject is NoteUIElement )
					{
						retVal = new NoteUIElement.NoteAccessibleObject(
							relatedObject as NoteUIElement ).AccessibleObject;
					}
						// The control itself stands for the accessible object that returns
						// the accessible objects of the activities.
						// 
					else if ( relatedObject is UltraMonthViewSingle )
					{
						retVal = new MonthViewSingleActivitiesAccessibleObject(
							relatedObject as UltraMonthViewSingle ).AccessibleObject;
					}
					else if ( null == relatedObject )
					{
						break;
					}
					break;
				}
				case 2:
				{
					if ( relatedObjects[0] is MultiDayAppointmentUIElement && relatedObjects[1] is DayUIElement )
					{
						retVal = new MultiDayAppointmentUIElement.PartialMultiDayAppointmentAccessibleObject( 
							relatedObjects[0] as MultiDayAppointmentUIElement /* multiDayAppElement */, 
							relatedObjects[1] as DayUIElement /* dayElement */ ).AccessibleObject;
					}
					else if ( relatedObjects[0] is MultiDayHolidayUIElement && relatedObjects[1] is DayUIElement )
					{
						retVal = new MultiDayHolidayUIElement.PartialMultiDayHolidayAccessibleObject( 
							relatedObjects[0] as MultiDayHolidayUIElement /* multiDayHolElement */, 
							relatedObjects[1] as DayUIElement /* dayElement */ ).AccessibleObject;
					}
					else if ( null == relatedObjects[0] )
					{
						break;
					}
					break;
				}
				case 4:
				{
					// The four-item form must come as (activity, Control, parent AccessibleObject,
					// int index), the order MonthViewSingleActivitiesAccessibleObject.GetChild
					// uses. Any other shape falls through and returns null.
					if ( relatedObjects[1] is Control 
						&& relatedObjects[2] is AccessibleObject 
						&& relatedObjects[3] is int )
					{						
						if ( relatedObjects[0] is Appointment )
						{
							return new Appointment.AppointmentAccessibleObject( 
								(Appointment)relatedObjects[0],
								(Control)relatedObjects[1], (AccessibleObject)relatedObjects[2], (int)relatedObjects[3] ).AccessibleObject;
						}
						else if ( relatedObjects[0] is Holiday )
						{
							return new Holiday.HolidayAccessibleObject( 
								(Holiday)relatedObjects[0],
								(Control)relatedObjects[1], (AccessibleObject)relatedObjects[2], (int)relatedObjects[3] ).AccessibleObject;
						}
						else if ( relatedObjects[0] is Note )
						{
							return new Note.NoteAccessibleObject( 
								(Note)relatedObjects[0],
								(Control)relatedObjects[1], (AccessibleObject)relatedObjects[2], (int)relatedObjects[3] ).AccessibleObject;
						}
					}
					break;
				}
			}

			return retVal;
		}

		internal AccessibleObject ActivitiesAccessibleObject
        {
            get
            {
                if ( null == this.activitiesAccessibleObject )
                {
					// This is created once and reused, so accessibility clients see the same
					// object for the activities on every call.
					this.activitiesAccessibleObject = this.CreateAccessibilityInstance( this );
                }
				return this.activitiesAccessibleObject;
            }
        }

		/// <summary>
		/// Accessible object for the control.
		/// </summary>
		protected class MonthViewSingleAccessibleObject : UltraControlBase.UltraControlAccessibleObject
		{
			private UltraMonthViewSingle monthViewSingle;

			/// <summary>
			/// Initializes a new instance of the accessible object.
			/// </summary>
			/// <param name="monthViewSingle">The control.</param>
			public MonthViewSingleAccessibleObject( UltraMonthViewSingle monthViewSingle )
				: base( monthViewSingle )
			{
				this.monthViewSingle = monthViewSingle;
			}

			public override AccessibleObject GetChild( int index )
			{
				if( index == 0 )
					return this.GetActiveDayAccessibleInstance( );

				// Index 0 is reserved for the active day. The remaining children are addressed
				// from 0 again, in the order scroll buttons, owners or month area, owner scroll
				// bar, activities, vertical scroll bar. GetChildCount must follow the same order.
				index--;

				// If there is no UIElement, then return null
				// 
				if ( null == this.monthViewSingle.UIElement )
					return null;

				// Prev/next buttons for owners
				//
				if( this.AreOwnerScrollButtonsVisible )
				{
					if (index == 0)
						return this.monthViewSingle.GetOwnerHeaderScrollButtonAccessibleObject(
							true ); // Previous
					if (index == 1)
						return this.monthViewSingle.GetOwnerHeaderScrollButtonAccessibleObject(
							false );	// Next
					// The two owner scroll buttons take indexes 0 and 1 when shown, so the owners
					// start after them.
					index -= 2;
				}

				if ( OwnerDisplayStyle.Merged == this.monthViewSingle.OwnerDisplayStyle )
				{
					if ( index == 0 )
					{
						UIElement element = this.monthViewSingle.UIElement.GetDescendant(
							typeof( MonthAreaUIElement ) );
						if ( null != element )
							return element.AccessibilityInstance;
					}
					index --;
				}
				else
				{
					// Accessible object for each owner
					//
					int ownerCount = this.MonthViewSingle.VisibleOwnerCountResolved;
					if ( index < ownerCount )
					{
						Owner owner = this.MonthViewSingle.GetOwnersInView()[ index ];
						UIElement element = this.monthViewSingle.UIElement.GetDescendant(
							typeof( OwnerUIElement ), owner );
						if ( null != element )
							return element.AccessibilityInstance;
					}
					// The owner scroll bar follows the owners only when shown. Otherwise the
					// activities object moves up into its slot.
					index -= ownerCount;

					if( this.IsOwnerScrollBarVisible )
					{
						if ( index == 0 )
							return this.GetOwnerScrollBarAccessibilityInstance() ;
						index--;
					}
				}


				// Itself is the accessibility object for all of the activities.
				//
				if( index == 0 )
					return this.monthViewSingle.ActivitiesAccessibleObject;

				index--;

				// Vertical now scroll bar accessible instance
				// 
				if (index == 0 )
					return this.GetVerticalScrollBarAccessibilityInstance();

				return null;
			}

			public override int GetChildCount()
			{

				// In merged style the children are fixed: active day, month area, activities and
				// vertical scroll bar. That gives 4.
				if ( OwnerDisplayStyle.Merged == this.monthViewSingle.OwnerDisplayStyle )
					return 4;

				int ownerCount = this.MonthViewSingle.VisibleOwnerCountResolved;
				// The owner scroll bar count includes the vertical scroll bar. That makes it 2
				// when the owner scroll bar is shown and 1 otherwise. The two trailing 1s are the
				// active day and the activities object.
				int ownerScrollBarCount = this.IsOwnerScrollBarVisible ? 2 : 1;
				int scrollButtonsCount = this.AreOwnerScrollButtonsVisible ? 2 : 0;

                // Add 1 for the active day accessibility object.
                //
				return ownerCount + ownerScrollBarCount + scrollButtonsCount + 1 + 1;
			}

			public override AccessibleObject GetFocused()
			{
				AccessibleObject focused = null;
				if ( monthViewSingle.Focused )
				{
					MonthAreaUIElement monthArea = null;
					if ( this.monthViewSingle.OwnerDisplayStyle == OwnerDisplayStyle.Separate )
					{
						OwnerUIElement owner = this.monthViewSingle.UIElement.GetDescendant(
							typeof( OwnerUIElement ), this.monthViewSingle.ActiveOwner ) as OwnerUIElement;
						if ( null != owner &&
							null != owner.AccessibilityInstance )
						{
							focused = owner.AccessibilityInstance.GetFocused();
							if ( null != focused )
								return focused;
						}
					}
					else
					{
						monthArea = this.monthViewSingle.UIElement.GetDescendant(
							typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;
					}

					// Month area
					if ( null != monthArea &&
						null != monthArea.AccessibilityInstance )
					{
						focused = monthArea.AccessibilityInstance.GetFocused( );
						if ( null != focused )
							return focused;
					}
					return this;
				}
				return this.GetFocusedChildControl();
			}

			public override AccessibleObject GetSelected()
			{
				AccessibleObject selected = null;
				if ( monthViewSingle.Focused )
				{
					MonthAreaUIElement monthArea = null;
					if ( this.monthViewSingle.OwnerDisplayStyle == OwnerDisplayStyle.Separate )
					{
						OwnerUIElement owner = this.monthViewSingle.UIElement.GetDescendant(
							typeof( OwnerUIElement ), this.monthViewSingle.ActiveOwner ) as OwnerUIElement;
						if ( null != owner &&
							null != owner.AccessibilityInstance )
						{
							selected = owner.AccessibilityInstance.GetSelected();
							if ( null != selected )
								return selected;
						}
					}
					else
					{
						monthArea = this.monthViewSingle.UIElement.GetDescendant(
							typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;
					}

					// Month area
					if ( null != monthArea &&
						null != monthArea.AccessibilityInstance )
					{
						selected = monthArea.AccessibilityInstance.GetSelected( );
						if ( null != selected )
							return selected;
					}
					return this;
				}
				return this.GetFocusedChildControl();
			}

			public override AccessibleObject HitTest( int x, int y )
			{
				AccessibleObject accessibleObject = this.GetChildControlAccessibleObject( x, y );
				if ( null != accessibleObject )
					return accessibleObject;


				UltraMonthViewSingle ownerMonthView = this.Owner as UltraMonthViewSingle;
				if ( null != ownerMonthView && null != ownerMonthView.UIElement )
				{
					Point pt = ownerMonthView.PointToClient( new Point( x, y ) );

					UIElement element = ownerMonthView.UIElement.ElementFromPoint( pt );

					// Multi-day activities span several day cells. The hit day is found so that
					// only the part on that day is returned.
					MultiDayAppointmentUIElement multiDayAppElement = element.GetAncestor(
						typeof( MultiDayAppointmentUIElement ) ) as MultiDayAppointmentUIElement;

					if ( null != multiDayAppElement )
					{
						Day day = (Day)ownerMonthView.GetDayFromPoint( pt );

						if ( null != day )
						{
							DayUIElement dayElement = multiDayAppElement.Parent.GetDescendant( typeof( DayUIElement ), day )
								as DayUIElement;

							if ( null != dayElement )
								return multiDayAppElement.GetPartialMultiDayAppointmentAccessibleObject( dayElement );
						}
					}
					else 
					{
						MultiDayHolidayUIElement multiDayHolElement = element.GetAncestor(
							typeof( MultiDayHolidayUIElement ) ) as MultiDayHolidayUIElement;

						if ( null != multiDayHolElement )
						{
							Day day = (Day)ownerMonthView.GetDayFromPoint( pt );

							if ( null != day )
							{
								DayUIElement dayElement = multiDayHolElement.Parent.GetDescendant( typeof( DayUIElement ), day )
									as DayUIElement;

								if ( null != dayElement )
									return multiDayHolElement.GetPartialMultiDayHolidayAccessibleObject( dayElement );
							}
						}
					}
				}



				accessibleObject = base.HitTest( x, y );

				// The base result is used unless it resolves to the control itself. Only then do
				// the UI elements do the hit testing.
				if ( accessibleObject != this )
					return accessibleObject;

				// by default, all the other accessibleobjects are either to be found or need
				// to provide our own logic for hittesting
				//
				UIElement uie = this.monthViewSingle.UIElement;

				if ( null == uie )
					return null;

				return uie.HitTest( x, y );

			}

			public override string Name
			{
				get
				{
					string name = base.Name;
					if ( name != null && name.Length > 0)
						return name;
					return null;
				}
				set
				{
					base.Name = value;
				}
			}

			public override AccessibleObject Navigate(AccessibleNavigation navdir)
			{
				switch (navdir)
				{
					// Child 0 is the active day, which only exists while the control has focus.
					// The first navigable child therefore starts at 1.
					case AccessibleNavigation.FirstChild:

						// Zero is reserved for the active day
						//
						return this.GetChild( 1 );

					case AccessibleNavigation.LastChild:
						return this.monthViewSingle.ActivitiesAccessibleObject;

					default:
						return base.Navigate(navdir);
				}
			}

			public override AccessibleRole Role
			{
				get
				{
					// A role set on the control wins. Otherwise the grid of days is exposed as a
					// table.
					if (this.monthViewSingle.AccessibleRole != AccessibleRole.Default)
						return base.Role;
					else
						return AccessibleRole.Table;
				}
			}

			public override AccessibleStates State
			{
				get
				{
					AccessibleStates states = AccessibleStates.None;

					if (!this.monthViewSingle.Enabled)
						states |= AccessibleStates.Unavailable;
					else if (this.monthViewSingle.Visible)
					{
						states |= AccessibleStates.Focusable;

						if (this.monthViewSingle.Focused)
							states |= AccessibleStates.Focused;
					}
					else
						states |= AccessibleStates.Invisible;

					if( this.Bounds.IsEmpty )
						states |= AccessibleStates.Offscreen;

					return states;
				}
			}

			public UltraMonthViewSingle MonthViewSingle
			{
				get
				{
					return this.monthViewSingle;
				}
			}

			private bool IsOwnerScrollBarVisible
			{
				get
				{
					// Only in separate style
					// 
					if ( OwnerDisplayStyle.Merged == this.monthViewSingle.OwnerDisplayStyle )
						return false;

					return ( this.monthViewSingle.OwnerNavigationStyle == OwnerNavigationStyle.DropDownAndScrollbar
						|| this.monthViewSingle.OwnerNavigationStyle == OwnerNavigationStyle.Scrollbar );
				}
			}

			
			private bool AreOwnerScrollButtonsVisible
			{
				get
				{
					// Only in separate style
					// 
					if ( OwnerDisplayStyle.Merged == this.monthViewSingle.OwnerDisplayStyle )
						return false;

					return ( this.monthViewSingle.OwnerNavigationStyle == OwnerNavigationStyle.ScrollButtons );
				}
			}
			
			private AccessibleObject GetVerticalScrollBarAccessibilityInstance()
			{
				foreach ( UIElement element in this.monthViewSingle.UIElement.ChildElements )
				{
					if ( element is ScrollBarUIElement )
						return element.AccessibilityInstance;
				}
				return null;
			}

			private AccessibleObject GetOwnerScrollBarAccessibilityInstance()
			{
				if ( !this.IsOwnerScrollBarVisible )
					return null;

				if ( null == this.monthViewSingle.UIElement )
					return null;

				UIElement ownerAreaUIElement = this.monthViewSingle.UIElement.GetDescendant(
					typeof( OwnerAreaUIElement ) );
				if ( null == ownerAreaUIElement )
					return null;

				UIElement scrollBarUIElement = ownerAreaUIElement.GetDescendant(
					typeof( ScrollBarUIElement ) );
				if ( null == scrollBarUIElement )
					return null;

				return scrollBarUIElement.AccessibilityInstance;
			}

			private AccessibleObject GetActiveDayAccessibleInstance()
			{
				// Without focus there is no active day child, so index 0 yields null.
				if ( !this.monthViewSingle.ContainsFocus )
					return null;

				UIElement startElement = null;

				if ( this.monthViewSingle.OwnerDisplayStyle ==
					OwnerDisplayStyle.Merged )
				{
					// Without an active day, the control itself or the active owner stands in for
					// the focused cell.
					if ( null == this.monthViewSingle.CalendarInfo.ActiveDay )
						return this;
					startElement = this.monthViewSingle.UIElement;
				}
				else
				{
					startElement = this.monthViewSingle.UIElement.GetDescendant(
						typeof( OwnerUIElement ), this.monthViewSingle.ActiveOwner );
					if ( null == this.monthViewSingle.CalendarInfo.ActiveDay )
					{
						if ( null == startElement )
							return null;

						return startElement.AccessibilityInstance;
					}
				}

				// Verify the element...
				//
				if (  null == startElement )
					return null;

				MonthAreaUIElement monthArea = startElement.GetDescendant( 
					typeof( MonthAreaUIElement ) ) as MonthAreaUIElement;

				// Verify the element...
				//
				if (  null == monthArea )
					return null;

				DayUIElement activeDayUI = monthArea.GetDescendant(
					typeof( DayUIElement ), this.monthViewSingle.CalendarInfo.ActiveDay )
					as DayUIElement;

				// Verify the element...
				//
				if ( null == activeDayUI )
					return null;

				return activeDayUI.AccessibilityInstance;
			}
		}

        /// <summary>
        /// Accessible object that exposes the activities displayed in the control.
        /// </summary>
		public class MonthViewSingleActivitiesAccessibleObject : AccessibleObjectWrapper
		{
			private UltraMonthViewSingle monthViewSingle;

			/// <summary>
			/// Initializes a new instance of the accessible object.
			/// </summary>
			/// <param name="monthViewSingle">The control whose activities are exposed.</param>
			public MonthViewSingleActivitiesAccessibleObject( UltraMonthViewSingle monthViewSingle )
			{
				// The object is built around one control for its whole life, so null is refused
				// here.
				if ( null == monthViewSingle )
					throw new ArgumentNullException( "monthViewSingle" );

				this.monthViewSingle = monthViewSingle;
			}

			public override AccessibleObject GetChild( int index )
			{
				ActivitiesArrayList activities = this.GetActivitiesArrayList();
				// Activities are recollected on every call, so an index is only valid against a
				// count taken from the same visible range.
				object activity = activities[ index ];

				return this.monthViewSingle.CreateAccessibilityInstance( new object[] { activity, 
					this.monthViewSingle, this.AccessibleObject, index } );
			}

			public override int GetChildCount()
			{
				return this.GetActivitiesArrayList().Count;
			}

			protected override Control GetMarshallingControl()
			{
				return this.monthViewSingle;
			}

			public override string Name
			{
				get
				{
					string name = base.Name;
					if ( null != name && name.Length > 0 )
						return name;
					return "Activities";
				}
				set
				{
					base.Name = value;
				}
			}

			public override AccessibleObject Navigate(AccessibleNavigation navdir)
			{
				switch ( navdir )
				{
					case AccessibleNavigation.Previous:
					{
						// In merged style, child 1 is the month area, which comes directly before
						// the activities object.
						if ( OwnerDisplayStyle.Merged == this.monthViewSingle.OwnerDisplayStyle )
							return this.Parent.GetChild( 1 );
						else
						{
							Owner owner = this.monthViewSingle.GetLastVisibleOwner();
							UIElement element = this.monthViewSingle.UIElement.GetDescendant(
								typeof(OwnerUIElement), owner );

							if ( null != element )
								return element.AccessibilityInstance;
						}
					}
						break;
					

					case AccessibleNavigation.FirstChild:
						return this.GetChild( 0 );

					case AccessibleNavigation.LastChild:
						return this.GetChild( this.GetChildCount() - 1 );

				}

				return null;
			}

			public override AccessibleObject Parent
			{
				get
				{
					return this.monthViewSingle.AccessibilityObject;
				}
			}

			public override AccessibleRole Role
			{
				get
				{
					return AccessibleRole.Grouping;
				}
			}

			public override AccessibleStates State
			{
				get
				{
					AccessibleStates states = AccessibleStates.None;
					// The activities object has no bounds of its own, so it always reports
					// Offscreen.
					states |= AccessibleStates.Offscreen ;
					return states;
				}
			}

			private Infragistics.Win.UltraWinSchedule.MonthViewSingle.ActivitiesArrayList GetActivitiesArrayList()
			{
				DateTime startDateTime = this.monthViewSingle.GetFirstVisibleDayAsDateTime();
				DateTime endDateTime = this.monthViewSingle.GetLastVisibleDayAsDateTime();

				// Appointments are looked up over the logical day extent of the visible days.
				//
				DateTime realStartDateTime = startDateTime;
				DateTime realEndDateTime = endDateTime;

				// Initialize these values.
				DateTime logicalDayStart = realStartDateTime;
				DateTime logicalDayEnd   = startDateTime;

				// Get the appointments, notes and holidays that are in view.
				UltraCalendarInfo ci = this.monthViewSingle.CalendarInfo;
				Infragistics.Win.UltraWinSchedule.AppointmentsSubsetCollection appointments = null;
				Infragistics.Win.UltraWinSchedule.HolidaysSubsetCollection    holidays     = null;
				Infragistics.Win.UltraWinSchedule.NotesSubsetCollection       notes        = null;

				// Appointments are looked up across the logical day extents of the first and last
				// visible days. Appointments on a logical day that does not match the calendar day
				// then still count. Holidays and notes use the plain visible dates.
				ci.GetLogicalDayExtent( realStartDateTime, out realStartDateTime, out logicalDayEnd );
				ci.GetLogicalDayExtent( realEndDateTime,   out logicalDayStart,   out realEndDateTime );


				appointments = ci.GetAppointmentsInRange( realStartDateTime, realEndDateTime );
				holidays     = ci.GetHolidaysInRange(           startDateTime,     endDateTime );
				notes        = ci.GetNotesInRange(              startDateTime,     endDateTime );

				int count = appointments.Count + holidays.Count + notes.Count;

				ActivitiesArrayList array;
				{
					array = new ActivitiesArrayList( count, ci, startDateTime, endDateTime );

					array.AddAppointments( appointments );
					array.AddHolidays( holidays );
					array.AddNotes( notes );
				}


				// Sorting uses the list as its own comparer, so child indexes follow the list's
				// ordering, not the order items were added.
				if ( array.Count > 0 )
					array.Sort( array );

				return array;
			}
		}
        #endregion AccessibilityInstance

        #region OnCreateVisualStyleManager

        /// <summary>
        /// Creates the control role used by the VisualStyleManager. This will be
        /// called only when the control is parented to a VisualStyleManager or
        /// an AppStyling object.
        /// </summary>
        /// <returns>The ComponentRole to used by the control.</returns>
        protected override ComponentRole CreateComponentRole()
        {
            return new UltraMonthViewSingleRole(this);
        }

		#endregion // OnCreateVisualStyleManager
                		
		#region ControlAreaRole

		/// <summary>
		/// Returns the role of the control area.
		/// </summary>
		protected internal override UIRole ControlAreaRole
		{
			get
			{
                UltraMonthViewSingleRole role = this.ComponentRole as UltraMonthViewSingleRole;

				return role.GetRole(MonthViewSingleApplicationStylingRole.MonthViewSingleControlArea);
			}
		}	

		#endregion // ControlAreaRole		
        
        #region BorderStyleCache

		internal override UltraMonthViewSingleBase.MonthViewSingleBaseBorderStyleCache BorderStyleCache
		{
			get
			{
				if ( null == this.borderStyleCache )
					this.borderStyleCache = new MonthViewSingleBorderStyleCache( );

				return this.borderStyleCache;
			}
		}

		#endregion // BorderStyleCache

        #region BorderStyleResolved's

		internal UIElementBorderStyle BorderStyleDayOfWeekHeaderResolved
		{
			get
			{
                MonthViewSingleBorderStyleCache cache = this.BorderStyleCache as MonthViewSingleBorderStyleCache;

				// Default in the cache means "not resolved yet". The resolved value is stored
				// until a property setter clears it again.
				if ( UIElementBorderStyle.Default == cache.borderStyleDayOfWeekHeader )
				{
					UltraScheduleControlRoleBase scRole = this.ScheduleControlRole;
					// Without a control role, property settings are forced to win over app
					// styling.
					ResolutionOrderInfo roleOrderInfo = null == scRole		
						? new ResolutionOrderInfo( ResolutionOrder.ForcePropertyResolution ) 
						: scRole.GetResolutionOrderInfo();

					Infragistics.Win.AppStyling.UIRole appStylingRole = null != scRole 
						? scRole.GetRole(ScheduleControlBaseApplicationStylingRole.ScheduleDayOfWeekHeader) 
						:	null;
				
					ViewStyle viewStyle = this.ViewStyleResolved;

					// This is the fallback when neither the property nor app styling gives a
					// style: Solid in VisualStudio2005 view, RaisedSoft otherwise.
					UIElementBorderStyle defaultBorderStyle = viewStyle == ViewStyle.VisualStudio2005 ? UIElementBorderStyle.Solid : UIElementBorderStyle.RaisedSoft;

					cache.borderStyleDayOfWeekHeader = UltraScheduleControlBase.GetResolvedBorderStyleHelper(
						appStylingRole, roleOrderInfo, this.BorderStyleDayOfWeekHeader, defaultBorderStyle );
				}

				return cache.borderStyleDayOfWeekHeader;
			}
		}

		internal UIElementBorderStyle BorderStyleWeekNumberResolved
		{
			get
			{
                MonthViewSingleBorderStyleCache cache = this.BorderStyleCache as MonthViewSingleBorderStyleCache;

				if ( UIElementBorderStyle.Default == cache.borderStyleWeekHeader )
				{
					UltraScheduleControlRoleBase scRole = this.ScheduleControlRole;
					ResolutionOrderInfo roleOrderInfo = null == scRole		
						? new ResolutionOrderInfo( ResolutionOrder.ForcePropertyResolution ) 
						: scRole.GetResolutionOrderInfo();

					Infragistics.Win.AppStyling.UIRole appStylingRole = null != scRole 
						? scRole.GetRole(ScheduleControlBaseApplicationStylingRole.ScheduleWeekHeader) 
						:	null;

					ViewStyle viewStyle = this.ViewStyleResolved;

					// Week numbers default to no border in VisualStudio2005 view and RaisedSoft
					// otherwise.
					UIElementBorderStyle defaultBorderStyle = viewStyle == ViewStyle.VisualStudio2005 ? UIElementBorderStyle.None : UIElementBorderStyle.RaisedSoft;
                    
					cache.borderStyleWeekHeader = UltraScheduleControlBase.GetResolvedBorderStyleHelper(
						appStylingRole, roleOrderInfo, this.BorderStyleWeekNumber, defaultBorderStyle );
				}

				return cache.borderStyleWeekHeader;
			}
		}

		#endregion // BorderStyleResolved's


    }
}
