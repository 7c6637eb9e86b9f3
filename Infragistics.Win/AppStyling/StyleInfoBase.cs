using System.Xml;

using Infragistics.Win;
using Infragistics.Win.AppStyling.Runtime;

namespace Infragistics.Win.AppStyling
{
	/// <summary>
	/// Defines the base class for all style-related objects (style sets, resources and target components)
	/// which persist their data using the .isl format.
	/// </summary>
	internal abstract class StyleInfoBase : Infragistics.Shared.DisposableObject
	{
		/// <summary>
		/// Subclasses say whether they have data for the given categories and how to write
		/// themselves under a name.
		/// </summary>
		protected StyleInfoBase() 
		{
		}

		#region Methods

		/// <summary>
		/// Returns a value that determines if the property should be serialized.
		/// </summary>
		/// <remarks>This method is a convenience wrapper around <see cref="ShouldSerialize(StyleLibraryCategories)"/>.</remarks>
		internal bool ShouldSerialize()
		{
			// With all categories, any data in any category counts.
			return ShouldSerialize(StyleLibraryCategories.All);
		}

		/// <summary>
		/// Returns a value that determines if the property should be serialized.
		/// </summary>
		protected internal abstract bool ShouldSerialize(StyleLibraryCategories categories);

		/// <summary>
		/// Saves the object's data to the specified XmlWriter.
		/// </summary>
		protected internal abstract void Save(StyleSaveInfo saveInfo, string name);

		#endregion //Methods
	}
}
