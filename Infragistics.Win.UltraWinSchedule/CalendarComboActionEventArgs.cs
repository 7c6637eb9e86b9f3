using System;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// Event arguments for the BeforeCalendarComboPerformAction event.
    /// </summary>
	public class BeforeCalendarComboPerformActionEventArgs : CancelEventArgs
	{
		private CalendarCombo.CalendarComboAction action;

        /// <summary>
        /// Constructor.
        /// </summary>
		public BeforeCalendarComboPerformActionEventArgs( CalendarCombo.CalendarComboAction action )
		{
			this.action = action;
		}

		#region Action
        /// <summary>
        /// Retrieves the <see cref="Infragistics.Win.UltraWinSchedule.CalendarCombo.CalendarComboAction"/> that is being performed.
        /// </summary>
		public CalendarCombo.CalendarComboAction Action
		{
			get
			{
				return this.action;
			}
		}
		#endregion
	}

    /// <summary>
    /// Event arguments for the AfterCalendarComboPerformActionEvent.
    /// </summary>
	public class AfterCalendarComboPerformActionEventArgs : EventArgs
	{
		private CalendarCombo.CalendarComboAction action;

        /// <summary>
        /// Constructor.
        /// </summary>
		public AfterCalendarComboPerformActionEventArgs( CalendarCombo.CalendarComboAction action )
		{
			this.action = action;
		}

		#region Action
        /// <summary>
        /// Retrieves the <see cref="Infragistics.Win.UltraWinSchedule.CalendarCombo.CalendarComboAction"/> that was performed.
        /// </summary>
		public CalendarCombo.CalendarComboAction Action
		{
			get
			{
				return this.action;
			}
		}
		#endregion
	}
}
