// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// enumerations that the schedule pieces use. The values are the ones the callers name; where a count
// of values matters to a caller (the data binding ids, the event ids), the enumeration has that count.

using System;

namespace Infragistics.Win.UltraWinSchedule
{
    // Ids of the properties whose changes the calendar objects tell their listeners of.
    public enum PropertyIds
    {
        ActiveDay,
        AlternateSelectedDays,
        Appointment,
        Appointments,
        Date,
        DateButtonAction,
        DateButtonCaption,
        DateButtonType,
        DateTimeFormatInfo,
        DateTimeFormatString,
        DateMembersSerializationMode,
        Day,
        DaysOfMonth,
        DaysOfWeek,
        DaysOfYear,
        FirstDayOfWeek,
        Holidays,
        Note,
        Notes,
        Owners,
        ScrollBarLook,
        SelectTypeActivity,
        SelectTypeDay,
        SelectedAppointments,
        SelectedDays,
        SelectedHolidays,
        SelectedNotes,
        ToolTip,
        Visible,
        YearsList,
        AllDayEventMember,
        AllPropertiesMember,
        DataKeyMember,
        DateMember,
        DescriptionMember,
        EndDateTimeMember,
        OriginalStartDateTimeMember,
        OwnerKeyMember,
        RecurrenceIdMember,
        RecurrenceMember,
        ReminderEnabledMember,
        ReminderIntervalMember,
        ReminderUnitsMember,
        StartDateTimeMember,
        SubjectMember,
        DataSource,
        DataMember,
        Appearance
    }

    // The members an appointment's fields are bound to; the first ones are the member names (in the
    // order of AppointmentsDataBinding's notifications), the last four the binding's other settings.
    public enum AppointmentsDataBindingPropertyId
    {
        StartDateTimeMember,
        EndDateTimeMember,
        SubjectMember,
        DescriptionMember,
        AllDayEventMember,
        ReminderEnabledMember,
        ReminderIntervalMember,
        ReminderUnitsMember,
        OwnerKeyMember,
        DataKeyMember,
        RecurrenceMember,
        RecurrenceIdMember,
        OriginalStartDateTimeMember,
        AllPropertiesMember,
        DataSource,
        DataMember,
        DateTimeFormatString,
        DateTimeFormatInfo
    }

    // The members a note's fields are bound to (as NotesDataBinding orders them), then the binding's other settings.
    public enum NotesDataBindingPropertyId
    {
        AllPropertiesMember,
        DateMember,
        DescriptionMember,
        OwnerKeyMember,
        DataKeyMember,
        DataSource,
        DataMember,
        DateTimeFormatString,
        DateTimeFormatInfo
    }

    public enum DateSerializationMode
    {
        SerializeDatesAsLocalTime,
        SerializeDatesAsUniversalTime
    }

    // The days of the week, numbered as System.DayOfWeek; Others is none of them.
    public enum DayOfWeekEnum
    {
        Sunday,
        Monday,
        Tuesday,
        Wednesday,
        Thursday,
        Friday,
        Saturday,
        Others
    }

    // The day the calendar's weeks start on; Default takes the culture's.
    public enum FirstDayOfWeek
    {
        Default,
        Sunday,
        Monday,
        Tuesday,
        Wednesday,
        Thursday,
        Friday,
        Saturday
    }

    [Flags]
    public enum ActivityDisplayStyleEnum
    {
        None = 0,
        Appointments = 1,
        Holidays = 2,
        Notes = 4,
        All = Appointments | Holidays | Notes
    }

    public enum TimeDisplayStyleEnum
    {
        None,
        Clock,
        Time12Hour,
        Time24Hour,
        AlwaysUse12Hour,
        UseSystemSetting
    }

    public enum DayDisplayStyleEnum
    {
        Default,
        Auto,
        Full,
        Medium,
        Short
    }

    public enum WeekendDisplayStyleEnum
    {
        Full,
        Compressed
    }

    public enum YearDisplayStyleEnum
    {
        FirstDayOfYear,
        FirstDayOfMonth,
        OnlyOnFirstDayOfFirstMonth
    }

    public enum ViewStyle
    {
        Default,
        Standard,
        Office2003,
        VisualStudio2005
    }

    public enum OwnerDisplayStyle
    {
        Merged,
        Separate
    }

    public enum OwnerNavigationStyle
    {
        Scrollbar,
        DropDown,
        DropDownAndScrollbar,
        ScrollButtons
    }

    public enum SelectType
    {
        Default,
        None,
        Single,
        Extended
    }

    public enum SchedulePrintStyle
    {
        Daily,
        Weekly,
        Monthly
    }

    [Flags]
    public enum CalendarInfoCategories
    {
        None = 0,
        Appointments = 1,
        Holidays = 2,
        Notes = 4,
        Owners = 8,
        All = Appointments | Holidays | Notes | Owners
    }

    public enum DayViewGroupingStyle
    {
        DateWithinOwner,
        OwnerWithinDate
    }

    public enum DateButtonType
    {
        Today,
        ActiveDay,
        MinDate,
        MaxDate,
        NullDate,
        Custom
    }

    public enum DateButtonAction
    {
        SelectDay,
        ActivateDay,
        ScrollToDate
    }

    public enum DateValidationError
    {
        UnableToParseValue,
        DateOutOfRange
    }

    // The events of the calendar combo, 0 to 15 (CalendarComboEventManager indexes them by number).
    public enum CalendarComboEventIds
    {
        BeforeDropDown,
        AfterDropDown,
        AfterCloseUp,
        Validating,
        BeforeSpin,
        BeforeMonthScroll,
        AfterMonthScroll,
        AfterSpin,
        BeforePerformAction,
        AfterPerformAction,
        BeforeDateButtonClick,
        AfterDateButtonClick,
        ValueChanged,
        DateValidationError,
        BeforeSelectedDateRangeChange,
        AfterSelectedDateRangeChange
    }

    public enum CalendarComboEventGroups
    {
        AllEvents,
        BeforeEvents,
        AfterEvents
    }

    public enum UltraMonthViewSingleEventIds
    {
        BeforePerformAction,
        AfterPerformAction,
        DayOfWeekHeaderClicked
    }

    public enum UltraMonthViewSingleAction
    {
        NextDay,
        PreviousDay,
        SameDayOfWeekInNextWeek,
        SameDayOfWeekInPreviousWeek,
        FirstDayInWeek,
        LastDayInWeek,
        ToggleDaySelection,
        ScrollDownByLargeChange,
        ScrollUpByLargeChange,
        NextActivityByTab,
        PreviousActivityByTab,
        EnterEditMode,
        ExitEditModeAndSaveChanges,
        ExitEditModeAndCancelChanges,
        RemoveSelectedActivities,
        DisplayAppointmentDialog,
        AddNewAppointment
    }

    // The state bits the key action mappings of the month view are checked against.
    [Flags]
    public enum UltraMonthViewSingleState : long
    {
        HasActiveDay = 1L << 0,
        InEditMode = 1L << 1,
        ActivitySelected = 1L << 2,
        DaySelected = 1L << 3,
        IsFirstVisibleDay = 1L << 4,
        IsFirstVisibleDayInWeek = 1L << 5,
        IsLastVisibleDay = 1L << 6,
        IsSaturday = 1L << 7,
        IsSunday = 1L << 8,
        AppointmentSelected = 1L << 9,
        NoActivitiesSelected = 1L << 10,
        AutoAppointmentDialog = 1L << 11,
        HasLockedActivitySelected = 1L << 12,
        NextDayIsInMinMaxRange = 1L << 13,
        PreviousDayIsInMinMaxRange = 1L << 14,
        AppointmentInEditMode = 1L << 15,
        NoteSelected = 1L << 16
    }

    // The roles of the elements of the schedule controls in an application style.
    public enum ScheduleControlBaseApplicationStylingRole
    {
        Appointment,
        AllDayAppointment,
        MultiDayAppointment,
        Date,
        DayCurrent,
        DayNonCurrent,
        ScheduleAllDayEvent,
        ScheduleCurrentDayHeader,
        ScheduleDayHeader,
        ScheduleDayOfWeekHeader,
        ScheduleHoliday,
        ScheduleOwner,
        ScheduleWeekHeader,
        TodaysDate
    }

    public enum MonthViewSingleApplicationStylingRole
    {
        MonthViewSingleControlArea
    }

    public enum DayViewApplicationStylingRole
    {
        DayViewAllDayEventArea,
        DayViewTimeSlotDescriptor
    }

    public enum CalendarComboApplicationStylingRole
    {
        CalendarComboDateButtonArea,
        CalendarComboDropDown
    }

    public enum MonthViewMultiBaseApplicationStylingRole
    {
        MonthViewMultiMonthPopupItem,
        MonthViewMultiScrollButton
    }
}

namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
    public enum CalendarComboAction
    {
        DropDown,
        CloseUp,
        ActivateToday
    }
}

namespace Infragistics.Win.UltraWinSchedule.MonthViewMulti
{
    public enum MonthViewMultiAction
    {
        NextDay,
        PreviousDay,
        ScrollToNextMonth,
        ScrollToPreviousMonth
    }
}

namespace Infragistics.Win.UltraWinSchedule.WeekView
{
    // Where a day sits in its row of the week view: the whole row, or half of it (the compressed weekend).
    public enum DaySizeAndPositionInfo
    {
        FullRow,
        TopHalfOfRow,
        BottomHalfOfRow
    }
}
