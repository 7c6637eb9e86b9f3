#region Using directives

using System.ComponentModel;
using Infragistics.Win.AppStyling.Definitions;
using Infragistics.Shared;

#endregion // Using directives

namespace Infragistics.Win.AppStyling.Runtime
{
	/// <summary>
	/// Object that can be used to modify the information about a <see cref="Resource"/>.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class ResourceSettings : AppearanceSettings
	{
		#region Private Members

		private string name;
		private ApplicationStyleLibrary owner;

		#endregion // Private Members

		#region	Constructors

		internal ResourceSettings( ApplicationStyleLibrary owner , string name, ResourceInfo resourceInfo )
			: base ( resourceInfo )
		{
			this.owner = owner;
			this.name = name;
		}
		#endregion //Constructors 

		#region Base Class Overrides

		/// <summary>
		/// Returns the string representation of the resource setting.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return this.Name;
		}

		#endregion // Base Class Overrides

		#region Internal Methods

		/// <summary>
		/// Returns the underlying <see cref="ResourceInfo"/>
		/// </summary>
		internal ResourceInfo Info
		{
			get { return (ResourceInfo)base.Info; }
		}
		#endregion Internal Methods

		#region Public Methods

		/// <summary>
		/// Returns or sets the name of the resource
		/// </summary>
		public string Name
		{
			get { return this.name; }
			set 
			{ 
				this.VerifyNotDisposed();

				// Renaming to the same name, by AreEqual, does nothing and sends no notice.
				if ( false == StyleUtilities.AreEqual( this.name, value ) )
				{
					// The library is notified while the old name is still set, so it can find the
					// entry under its previous name.
					this.owner.OnResourceRenaming(this, value);

					this.name = value; 
				}
			}
		}

		/// <summary>
		/// Copy the resource to the clipboard as CODE.
		/// </summary>
		/// <remarks>
		/// <p class="body">You can use this method when designing a library through VisualStudio
		/// and then paste that code within the InitializeComponents event handler associated
		/// with that library.</p>
		/// </remarks>
		public void CopyToClipboard()
		{
			// Make sure we have our info sync'd before we can copy it.
			this.Flush();

			this.Info.CopyToClipboard();
		}

		#endregion // Public Methods 
		#region Internal Methods

		/// <summary>
		/// Sets the name without notifying the library, unlike the Name setter.
		/// </summary>
		internal void SetName( string name )
		{
			this.name = name;
		}
		#endregion Internal Methods
	}
	#region StyleAppearance class
	internal class StyleAppearance : Appearance
	{
		private AppearanceInfo info;
		internal StyleAppearance( AppearanceInfo info )
		{
			this.info = info;
			// Loads the info's values at construction, so the new appearance starts with the
			// stored settings.
			this.info.Initialize( this );
		}

		/// <summary>
		/// Returns or sets the key of this object.
		/// </summary>
		/// <seealso cref="Tag"/>
		[Browsable(false)]
		public override string Key
		{
			get { return base.Key; }
			set { base.Key = value; }
		}

		/// <summary>
		/// Returns or sets a System.Object that stores extra data about the object. Unlike the Key property, the Tag property can be used to store information that is not necessarily unique.
		/// </summary>
		[Browsable(false)]
		public override object Tag
		{
			get { return base.Tag; }
			set { base.Tag = value; }
		}
}
	#endregion // StyleAppearance Class
}
