using System;
using System.ComponentModel;
using Infragistics.Shared;


namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// Class for managing the CalendarCombo events.
    /// </summary>
	public class CalendarComboEventManager : EventManagerBase
	{
		// list of events that have a matching 'Before' and 'After'.  Before
		// events are canceled by setting a 'Cancel' property to true, while
		// cancelling an after event isn't allowed.  After events are typically
		// used to retrieve information about the action just taken
		private static int[] beforeEventIndexes;
		/// <summary>
		/// These arrays are static and built lazily on first access, so all instances share them.
		/// They hold CalendarComboEventIds values as ints.
		/// </summary>
		private static int[] afterEventIndexes;

		private UltraCalendarCombo owningControl;

		#region CalendarComboEventManager

		/// <summary>
		/// Constructor for the calendar combo event manager.
		/// </summary>
		/// <param name="owningControl"></param>
        /// <exclude/>
		public CalendarComboEventManager( UltraCalendarCombo owningControl)
			: base(System.Enum.GetValues( typeof( CalendarComboEventIds ) ).Length )
		{
			if ( null == owningControl )
				throw new ArgumentNullException();

			this.owningControl = owningControl;
		}
		#endregion

		#region CalendarCombo

		/// <summary>
		/// Returns the Control that owns this object.
		/// </summary>
		[Browsable(false)]
		public UltraCalendarCombo CalendarCombo
		{
			get { return this.owningControl; }
		}
		#endregion

		#region IsInProgress
		/// <summary>
		/// If there are calls nested within each other, they will have been incremented multiple times, so it can return true.
		/// </summary>
		/// <param name="eventid"></param>
		/// <returns>Whether the event is nested.</returns>
		public bool InProgress( CalendarComboEventIds eventid )
		{
			return base.InProgress( (int)eventid );
		}
		#endregion

		#region IsEnabled
		/// <summary>
		/// Returns whether the specified event is enabled for firing.
		/// </summary>
		/// <param name="eventid">Item to check to see if enabled.</param>
		/// <returns>Whether the event is enabled.</returns>
		public bool IsEnabled( CalendarComboEventIds eventid )
		{
			return base.IsEnabled( (int)eventid );
		}
		#endregion

		#region SetEnabled
		/// <summary>
		/// Sets whether the specified event is enabled for firing.
		/// </summary>
		/// <param name="eventid">Item to be enabled or disabled for firing.</param>
		/// <param name="enabled">true if the item is enabled.</param>
		public void SetEnabled( CalendarComboEventIds eventid, bool enabled )
		{
			base.SetEnabled( (int)eventid, enabled );
		}
		#endregion

		#region IsEnabled with group

		/// <summary>
		/// Returns whether the Events in the specified group are enabled.
		/// </summary>
		/// <param name="group">The group to check.</param>
		/// <returns>True if any items are not disabled, otherwise false.</returns>
		public bool IsEnabled( CalendarComboEventGroups group )
		{
			// Any group value not handled below reports false.
			switch ( group )
			{
				case CalendarComboEventGroups.AllEvents:
					return base.AllEventsEnabled;
				case CalendarComboEventGroups.BeforeEvents:
					return base.IsEnabled( BeforeEventIndexes );
				case CalendarComboEventGroups.AfterEvents:
					return base.IsEnabled( AfterEventIndexes );
			}

			return false;
		}
		#endregion

		#region SetEnabled with group

		/// <summary>
		/// Sets whether the Events in the specified group are enabled.
		/// </summary>
		/// <param name="group">The group to update.</param>
		/// <param name="enabled">Whether to enable or disable the group.</param>
		public void SetEnabled( CalendarComboEventGroups group, bool enabled )
		{
			// Any group value not handled below is ignored and changes nothing.
			switch ( group )
			{
				case CalendarComboEventGroups.AllEvents:
					base.AllEventsEnabled = enabled;
					return;
				case CalendarComboEventGroups.BeforeEvents:
					base.SetEnabled( BeforeEventIndexes, enabled );
					return;
				case CalendarComboEventGroups.AfterEvents:
					base.SetEnabled( AfterEventIndexes, enabled );
				    return;
			}
		}
		#endregion

		#region AfterEventIndexes
		/// <summary>
		/// List of events that have Before and After events.  Before events can be canceled, while
		/// after events describe that the event occurred.
		/// </summary>
		/// <exclude/>
		protected int[] AfterEventIndexes
		{
			get
			{
				// The indexes are raw ints, so they must be kept in step with the
				// CalendarComboEventIds values if that enum changes.
				if ( null == afterEventIndexes )
				{
					afterEventIndexes = new int[] 
					{
					1,
					2,
					9,
					6,
				    7,
					13,
					12,
					11,
					15};
				}
 
				return afterEventIndexes;
			}
		}
		#endregion // AfterEventIndexes	

		#region BeforeEventIndexes
		/// <summary>
		/// List of events that have Before and After events.  Before events can be canceled, while
		/// after events describe that the event occurred.
		/// </summary>
		/// <exclude/>
		protected int[] BeforeEventIndexes
		{
			get
			{
				// The lazy initialization is not synchronized; concurrent first calls may each
				// build an array, and the last assignment wins.
				if ( null == beforeEventIndexes )
				{
					beforeEventIndexes = new int[] 
					{
					0,
					5,
				    8,
					4,
				    10,
					14};
				}

				return beforeEventIndexes;
			}
		}
		#endregion // BeforeEventIndexes


		/// <summary>
		/// Increments the counter of how many times an event has been fired.
		/// </summary>
		/// <param name="eventid">Id of the event.</param>
		internal void IncrementInProgress( CalendarComboEventIds eventid )
		{
			base.IncrementInProgress( (int)eventid );
		}

		/// <summary>
		/// Decrements the counter of how many times an event has been fired.
		/// </summary>
		/// <param name="eventid"></param>
		internal void DecrementInProgress( CalendarComboEventIds eventid )
		{
			base.DecrementInProgress( (int)eventid );
		}

		/// <summary>
		/// Returns whether the specififed event can be fired.
		/// </summary>
		/// <param name="eventid">The event to check.</param>
		/// <returns>true if event can be fired.</returns>
		public bool CanFireEvent( CalendarComboEventIds eventid )
		{
			return IsEnabled( eventid );
		}
	}
}
