namespace Infragistics.Win.AppStyling
{
	/// <summary>
	/// Key names used to represent the corresponding shared object.
	/// </summary>
	/// <seealso cref="SharedObjectControlNames"/>
	public class SharedObjectNames
	{
		#region Constants

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraScrollBar"/> object
		/// </summary>
		public const string ScrollBar = "ScrollBar";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraProgressBarEditor"/> object
		/// </summary>
		public const string ProgressBarEditor = "ProgressBarEditor";

		 /// <summary>
		/// Specifies keyname for sharing an <see cref="UltraDateTimeEditor"/> object
		/// </summary>
		public const string DateTimeEditor = "DateTimeEditor";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraEmbeddableImageRenderer"/> object
		/// </summary>
		public const string EmbeddableImageRenderer = "EmbeddableImageRenderer";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraCheckEditor"/> object
		/// </summary>
		public const string CheckEditor = "CheckEditor";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraColorPickerEditor"/> object
		/// </summary>
		public const string ColorPickerEditor = "ColorPickerEditor";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraEditorWithCombo"/> object
		/// </summary>
		public const string EditorWithCombo = "EditorWithCombo";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraFontNameEditor"/> object
		/// </summary>
		public const string FontNameEditor = "FontNameEditor";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraFormattedLinkEditor"/> object
		/// </summary>
		public const string FormattedLinkEditor = "FormattedLinkEditor";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraOptionSetEditor"/> object
		/// </summary>
		public const string OptionSetEditor = "OptionSetEditor";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraTimeZoneEditor"/> object
		/// </summary>
		public const string TimeZoneEditor = "TimeZoneEditor";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraEditorWithText"/> object
		/// </summary>
		public const string EditorWithText = "EditorWithText";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraEditorWithMask"/> object
		/// </summary>
		public const string EditorWithMask = "EditorWithMask";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraValueList"/> object
		/// </summary>
		public const string ValueList = "ValueList";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="UltraToolTipManager"/> object
		/// </summary>
		public const string ToolTip = "ToolTip";

		/// <summary>
		/// Specifies keyname for sharing an <see cref="DragDropIndicatorManager"/> object
		/// </summary>
		public const string DragDropIndicatorManager = "DragDropIndicatorManager";




		// prevent creation of this class
		private SharedObjectNames ()
		{
		}







		#endregion Constants
	}
}
