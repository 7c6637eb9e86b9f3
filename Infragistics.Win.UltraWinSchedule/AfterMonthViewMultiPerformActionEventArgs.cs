using System;

namespace Infragistics.Win.UltraWinSchedule {
    /// <summary>
    /// The event args that are passed after a MonthViewMulti action has been performed
    /// </summary>
    public class AfterMonthViewMultiPerformActionEventArgs : EventArgs {
        /// <summary>
        /// Set once by the constructor and exposed read-only, so handlers cannot change which
        /// action is reported.
        /// </summary>
        private MonthViewMulti.MonthViewMultiAction action;

        /// <summary>
        /// Instantiates a new instance of <see cref="AfterMonthViewMultiPerformActionEventArgs"/>.
        /// </summary>
        /// <param name="action">The MonthViewMultiAction that was executed</param>
        public AfterMonthViewMultiPerformActionEventArgs(MonthViewMulti.MonthViewMultiAction action) {
            // Any action value is accepted without validation.
            this.action = action;
        }

        /// <summary>
        /// The <see cref="MonthViewMulti.MonthViewMultiAction"/> that has been performed.
        /// </summary>
        public MonthViewMulti.MonthViewMultiAction Action {
            get {
                return this.action;
            }
        }
    }
}
