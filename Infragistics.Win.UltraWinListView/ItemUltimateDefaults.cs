namespace Infragistics.Win.UltraWinListView
{
	/// <summary>
	/// Contains the Ultimate default values which need to be modified for Ultimate.
	/// </summary>
	internal class ItemUltimateDefaults
	{
		/// <summary>
		/// The default for the MaxLines property of the Item.
		/// </summary>
		public static readonly int MaxLines = 1;

		/// <summary>
		/// The default for the AllowEdit property of the Item.
		/// </summary>
		public static readonly bool AllowEdit = false;
        
		/// <summary>
		/// the default for the SelectionType of the item.
		/// </summary>
		public static readonly SelectionType SelectionType = SelectionType.Extended;
	}
}
