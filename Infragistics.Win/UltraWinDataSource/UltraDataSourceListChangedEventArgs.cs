using System.ComponentModel;

namespace Infragistics.Win.UltraWinDataSource
{
	/// <summary>
	/// Argument for UltraDataSourceListChanged event of UltraDataSource control.
	/// </summary>
	public class UltraDataSourceListChangedEventArgs : ListChangedEventArgs
	{
		/// <summary>
		/// Set only by the constructors that take a PropertyDescriptor; the index-only overloads
		/// leave it null.
		/// </summary>
		private PropertyDescriptor propertyDescriptor;

		#region Constructors
		/// <summary>
		/// Overload of the ListChangedEventArgs class constructor taking list change type and new and old indexes.
		/// </summary>
		public UltraDataSourceListChangedEventArgs(ListChangedType listChangedType, int newIndex, int oldIndex)
			: base(listChangedType, newIndex, oldIndex)
		{
			return;
		}

		/// <summary>
		/// Overload of the ListChangedEventArgs class constructor taking list change type and property description.
		/// </summary>
		public UltraDataSourceListChangedEventArgs(ListChangedType listChangedType, PropertyDescriptor propDesc)
			: base(listChangedType, propDesc)
		{
			// Keeps a copy of the descriptor alongside the one the base class holds, so it is null
			// whenever the base was given none.
			this.propertyDescriptor = propDesc;
			return;
		}

		/// <summary>
		/// Overload of the ListChangedEventArgs class constructor taking list change type and new index.
		/// </summary>
		public UltraDataSourceListChangedEventArgs(ListChangedType listChangedType, int newIndex)
			: base(listChangedType, newIndex)
		{
			return;
		}

		/// <summary>
		/// Overload of the ListChangedEventArgs class constructor taking list change type, new index, and property description.
		/// </summary>
		public UltraDataSourceListChangedEventArgs(ListChangedType listChangedType, int newIndex, PropertyDescriptor propertyDescriptor)
			: base(listChangedType, newIndex, propertyDescriptor)
		{
			// Same as the two-argument descriptor overload: the descriptor is stored here as well
			// as passed to the base.
			this.propertyDescriptor = propertyDescriptor;
			return;
		}
		#endregion

	}
}
