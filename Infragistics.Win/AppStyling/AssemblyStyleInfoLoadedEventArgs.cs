/*
 * Event data that carries an array of AssemblyStyleInfo objects. A null array is stored as an
 * empty one, and GetAssemblyStyleInfos hands out a copy.
 */
using System;
using Infragistics.Win.AppStyling;
using Infragistics.Win.AppStyling.Definitions;


namespace Infragistics.Win.AppStyling
{
	internal class AssemblyStyleInfoLoadedEventArgs : EventArgs
	{
		#region Constructor

		public AssemblyStyleInfoLoadedEventArgs( AssemblyStyleInfo[] assemblyStyleInfos ) : base( ) 
		{
			if ( null != assemblyStyleInfos )
				this.assemblyStyleInfos = assemblyStyleInfos;
			else
				this.assemblyStyleInfos = new AssemblyStyleInfo[ 0 ];
		}

		#endregion Constructor

		#region Public Methods

		public AssemblyStyleInfo[ ] GetAssemblyStyleInfos( ) 
		{
			// Callers get a new array, so replacing its slots cannot change the stored array, but
			// the elements are the same references.
			AssemblyStyleInfo[ ] styleInfos = new AssemblyStyleInfo[ this.assemblyStyleInfos.Length ];

			Array.Copy( this.assemblyStyleInfos, styleInfos, this.assemblyStyleInfos.Length );

			return styleInfos;
		}

		#endregion Public Methods

		#region Private Members

		private AssemblyStyleInfo[ ] assemblyStyleInfos;

		#endregion Private Members
	}
}
