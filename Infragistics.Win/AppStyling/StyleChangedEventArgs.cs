using System;
using System.Drawing.Design;
using Infragistics.Win.AppStyling.Definitions;


namespace Infragistics.Win.AppStyling
{
	/// <summary>
	/// Provides data for the <see cref="StyleLibrary.StyleChanged"/> event.
	/// </summary>
	public class StyleChangedEventArgs : EventArgs
	{
		#region Constructor

		/// <summary>
		/// Initializes a new StyleChangedEventArgs.
		/// </summary>
		public StyleChangedEventArgs( ) 
			: base( )
		{
		}

		#endregion Constructor
	}
}
