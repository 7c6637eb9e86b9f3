using System;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// Event arguments for the DateValidationError event.
    /// </summary>
	public class DateValidationErrorEventArgs : EventArgs
	{
		private UltraCalendarCombo owningControl;
		private object previousValue;
		private object errorValue;
		private object newValue;
		private DateValidationError errorCode;

        /// <summary>
        /// Constructor.
        /// </summary>
		public DateValidationErrorEventArgs( UltraCalendarCombo owningControl, object previousValue, object errorValue, DateValidationError errorCode )
		{
			if ( null == owningControl )
				throw new ArgumentNullException();

			this.owningControl = owningControl;

			this.previousValue	= previousValue;
			this.errorValue		= errorValue;
			// NewValue starts out equal to the previous value, so if a handler does not change it,
			// the previous value is restored.
			this.newValue		= previousValue;
			this.errorCode		= errorCode;
		}

		#region ErrorCode

        /// <summary>
        /// Retrieves the ErrorCode indicating the error.
        /// </summary>
		public DateValidationError ErrorCode
		{
			get
			{
				return this.errorCode;
			}
		}
		#endregion // ErrorCode	

		#region PreviousValue

        /// <summary>
        /// Retrieves the previous value.
        /// </summary>
		public object PreviousValue
		{
			get
			{
				return this.previousValue;
			}
		}
		#endregion // PreviousValue	

		#region ErrorValue

        /// <summary>
        /// Retrieves the erroneous value.
        /// </summary>
		public object ErrorValue
		{
			get
			{
				return this.errorValue;
			}
		}
		#endregion // ErrorValue	

		#region NewValue

        /// <summary>
        /// Sets or retrieves the new value which will be set in respones to the error.
        /// </summary>
		public object NewValue
		{
			get
			{
				return this.newValue;
			}
			set
			{
				// Reference equality is used, so a boxed DateTime with an equal value still goes
				// through validation.
				if ( value == this.newValue )
					return;
		
				// Null and DBNull are accepted directly only when AllowNull is true; otherwise
				// they fall through to IsDateValid like any other value.
				if (value == null || value == DBNull.Value)
				{
					if (this.owningControl.AllowNull == true)
					{
						this.newValue = value;
						return;
					}
				}
                
				// verify that the month value can be set
				DateValidationError code = DateValidationError.UnableToParseValue;

				// A value that fails validation throws, and the error code is put into the
				// message; newValue stays unchanged.
				if ( this.owningControl.IsDateValid( value, false, ref code ) == false )
					throw new ArgumentException( Infragistics.Shared.SR.GetString("LER_Exception_371", code.ToString() ));

				this.newValue = value;
			}
		}
		#endregion // NewValue	
	}
}
