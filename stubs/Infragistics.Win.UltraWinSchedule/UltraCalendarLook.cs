// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// calendar look component, which keeps the appearances the schedule controls share (days, headers,
// appointments, holidays, all-day events), and resolves them: the most particular appearance first
// (selected, today), then the general one, the style's role, then the control's defaults. A change of
// an appearance is told to the controls through CalendarLookChanged.

using System;
using System.ComponentModel;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinSchedule
{
    public class UltraCalendarLook : Component
    {
        private Appearance dayAppearance;
        private Appearance dayHeaderAppearance;
        private Appearance todayHeaderAppearance;
        private Appearance appointmentAppearance;
        private Appearance selectedAppointmentAppearance;
        private Appearance holidayAppearance;
        private Appearance selectedHolidayAppearance;
        private Appearance allDayEventAppearance;
        private Appearance ownerHeaderAppearance;
        private ScrollBarLook scrollBarLook;
        private ViewStyle viewStyle = ViewStyle.Default;

        public event CalendarLookChangedEventHandler CalendarLookChanged;

        public ViewStyle ViewStyle
        {
            get { return viewStyle; }
            set { viewStyle = value; OnChanged(PropertyIds.Appearance, null); }
        }

        public ScrollBarLook ScrollBarLook
        {
            get
            {
                if (scrollBarLook == null)
                    scrollBarLook = new ScrollBarLook();
                return scrollBarLook;
            }
        }

        private Appearance Get(ref Appearance appearance)
        {
            if (appearance == null)
            {
                appearance = new Appearance();
                appearance.Changed += delegate { OnChanged(PropertyIds.Appearance, null); };
            }
            return appearance;
        }

        public Appearance DayAppearance { get { return Get(ref dayAppearance); } }
        public Appearance DayHeaderAppearance { get { return Get(ref dayHeaderAppearance); } }
        public Appearance TodayHeaderAppearance { get { return Get(ref todayHeaderAppearance); } }
        public Appearance AppointmentAppearance { get { return Get(ref appointmentAppearance); } }
        public Appearance SelectedAppointmentAppearance { get { return Get(ref selectedAppointmentAppearance); } }
        public Appearance HolidayAppearance { get { return Get(ref holidayAppearance); } }
        public Appearance SelectedHolidayAppearance { get { return Get(ref selectedHolidayAppearance); } }
        public Appearance AllDayEventAppearance { get { return Get(ref allDayEventAppearance); } }
        public Appearance OwnerHeaderAppearance { get { return Get(ref ownerHeaderAppearance); } }

        public bool HasDayAppearance { get { return dayAppearance != null; } }
        public bool HasDayHeaderAppearance { get { return dayHeaderAppearance != null; } }
        public bool HasTodayHeaderAppearance { get { return todayHeaderAppearance != null; } }
        public bool HasAppointmentAppearance { get { return appointmentAppearance != null; } }
        public bool HasSelectedAppointmentAppearance { get { return selectedAppointmentAppearance != null; } }
        public bool HasHolidayAppearance { get { return holidayAppearance != null; } }
        public bool HasSelectedHolidayAppearance { get { return selectedHolidayAppearance != null; } }
        public bool HasAllDayEventAppearance { get { return allDayEventAppearance != null; } }
        public bool HasOwnerHeaderAppearance { get { return ownerHeaderAppearance != null; } }

        private static void Merge(Appearance appearance, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (appearance != null)
                appearance.MergeData(ref appData, ref requestedProps);
        }

        private static void Apply(UIRole role, RoleState state, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (role != null)
                role.ResolveAppearance(ref appData, ref requestedProps, state);
        }

        public void ResolveDayOfWeekHeaderAppearance(UltraScheduleControlRoleBase role, DayOfWeekEnum dayOfWeek, ref AppearanceData appData,
            ref AppearancePropFlags requestedProps, ref AppearanceData defaultAppData)
        {
            Apply(role != null ? role.GetRole(ScheduleControlBaseApplicationStylingRole.ScheduleDayOfWeekHeader) : null, RoleState.Normal, ref appData, ref requestedProps);
            AppearanceData.Merge(ref appData, ref defaultAppData, ref requestedProps);
        }

        public void ResolveDayAppearance(UltraScheduleControlRoleBase role, DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps,
            bool isSelected, bool isActive, bool isWeekend, bool isAlternateMonth, UltraCalendarInfo calendarInfo)
        {
            AppearanceData none = new AppearanceData();
            ResolveDayAppearance(role, date, ref appData, ref requestedProps, isSelected, isActive, isWeekend, isAlternateMonth, calendarInfo, ref none, null);
        }

        // The day appearance, the style's day role, then the defaults.
        public void ResolveDayAppearance(UltraScheduleControlRoleBase role, DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps,
            bool isSelected, bool isActive, bool isWeekend, bool isAlternateMonth, UltraCalendarInfo calendarInfo, ref AppearanceData defaultAppData, Owner owner)
        {
            // In this stub the day's look comes only from the day appearance, the style's current
            // or non-current day role in its selected or normal state, and the defaults; isActive,
            // isWeekend, isAlternateMonth, calendarInfo and owner are taken but never read,
            // whereas in the library these arguments select further appearances for such days.
            Merge(dayAppearance, ref appData, ref requestedProps);
            if (role != null)
            {
                ScheduleControlBaseApplicationStylingRole token = date.Date == DateTime.Today
                    ? ScheduleControlBaseApplicationStylingRole.DayCurrent : ScheduleControlBaseApplicationStylingRole.DayNonCurrent;
                Apply(role.GetRole(token), isSelected ? RoleState.Selected : RoleState.Normal, ref appData, ref requestedProps);
            }
            AppearanceData.Merge(ref appData, ref defaultAppData, ref requestedProps);
        }

        // Today's header appearance for today, then the day header appearance, the style's role, then the defaults.
        public void ResolveDayHeaderAppearance(UltraScheduleControlRoleBase role, DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps,
            bool isSelected, bool isActive, bool isAlternateMonth, UltraCalendarInfo calendarInfo, ref AppearanceData defaultAppData)
        {
            if (date.Date == DateTime.Today)
                Merge(todayHeaderAppearance, ref appData, ref requestedProps);
            Merge(dayHeaderAppearance, ref appData, ref requestedProps);
            if (role != null)
            {
                ScheduleControlBaseApplicationStylingRole token = date.Date == DateTime.Today
                    ? ScheduleControlBaseApplicationStylingRole.ScheduleCurrentDayHeader : ScheduleControlBaseApplicationStylingRole.ScheduleDayHeader;
                Apply(role.GetRole(token), isSelected ? RoleState.Selected : RoleState.Normal, ref appData, ref requestedProps);
            }
            AppearanceData.Merge(ref appData, ref defaultAppData, ref requestedProps);
        }

        public void ResolveWeekHeaderAppearance(UltraScheduleControlRoleBase role, int weekNumber, int year, ref AppearanceData appData,
            ref AppearancePropFlags requestedProps, ref AppearanceData defaultAppData)
        {
            Apply(role != null ? role.GetRole(ScheduleControlBaseApplicationStylingRole.ScheduleWeekHeader) : null, RoleState.Normal, ref appData, ref requestedProps);
            AppearanceData.Merge(ref appData, ref defaultAppData, ref requestedProps);
        }

        // The day view's per-date header settings: today's header appearance on today.
        public void ResolveDayViewDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (date.Date == DateTime.Today)
                Merge(todayHeaderAppearance, ref appData, ref requestedProps);
        }

        internal void OnChanged(PropertyIds id, PropChangeInfo trigger)
        {
            CalendarLookChangedEventHandler handler = CalendarLookChanged;
            if (handler != null)
                handler(this, new CalendarLookChangedEventArgs(new PropChangeInfo(this, id, trigger)));
        }
    }

    public delegate void CalendarLookChangedEventHandler(object sender, CalendarLookChangedEventArgs e);

    public class CalendarLookChangedEventArgs : EventArgs
    {
        private readonly PropChangeInfo propChangeInfo;

        public CalendarLookChangedEventArgs(PropChangeInfo propChangeInfo)
        {
            this.propChangeInfo = propChangeInfo;
        }

        public PropChangeInfo PropChangeInfo
        {
            get { return propChangeInfo; }
        }
    }

    // Lists the calendar looks of the form in a property grid.
    public class CalendarLookConverter : ReferenceConverter
    {
        public CalendarLookConverter() : base(typeof(UltraCalendarLook))
        {
        }
    }
}
