using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule
{
	#region BeforeSpinEventArgs
	/// <summary>
	/// Event arguments for the BeforeSpin event.
	/// </summary>
	public class BeforeSpinEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		public BeforeSpinEventArgs( object currentValue, DateTime newDate, ScrollButton direction )
		{
			this.currentValue	= currentValue;
			this.newDate		= newDate;
			this.direction		= direction;
		}
		
		#region CurrentValue
		/// <summary>
		/// Retrieves the current cell value.
		/// </summary>
		public object CurrentValue
		{
			get
			{
				return this.currentValue;
			}				
		}
		#endregion // CurrentValue	
	
		#region NewDate
		/// <summary>
		/// Retrieves the new date.
		/// </summary>
		public DateTime NewDate
		{
			get
			{
				return this.newDate;
			}				
		}
		#endregion // NewDate
		
		#region SpinDirection
		/// <summary>
		/// Retrieves the direction of the spin.
		/// </summary>
		public ScrollButton SpinDirection
		{
			get
			{
				return this.direction;
			}				
		}
		#endregion // SpinDirection

		private object		currentValue;
		private DateTime	newDate;
		private ScrollButton direction;
	}
	#endregion // BeforeSpinEventArgs

	#region AfterSpinEventArgs
	/// <summary>
	/// Event arguments for the AfterSpin event.
	/// </summary>
	public class AfterSpinEventArgs : EventArgs
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		public AfterSpinEventArgs( ScrollButton direction )
		{
			this.direction = direction;
		}

		#region SpinDirection
		/// <summary>
		/// Retrieves the direction of the spin.
		/// </summary>
		public ScrollButton SpinDirection
		{
			get
			{
				return this.direction;
			}
		}
		#endregion // SpinDirection

		private ScrollButton direction;
	}
	#endregion // AfterSpinEventArgs
}
