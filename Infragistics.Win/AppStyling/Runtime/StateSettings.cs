#region Using directives

using System;
using System.ComponentModel;

using Infragistics.Win.AppStyling.Definitions;
using Infragistics.Shared;

#endregion // Using directives

namespace Infragistics.Win.AppStyling.Runtime
{
	/// <summary>
	/// Object that can be used to modify the information about a <see cref="State"/>.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class StateSettings : AppearanceSettings
	{
		#region Member Variables

		private RoleState state;
		private StyleSettings owner;
		private StateResourceSettingsCollection resources;

		#endregion // Member Variables

		#region Constructors

		internal StateSettings( StyleSettings owner, RoleState state, StateInfo stateInfo )
			: base( stateInfo )
		{
			this.owner = owner;
			this.state = state;
		}

		#endregion // Constructors

		#region Overriden Methods

		/// <summary>
		/// Resets the state setttings to their default values
		/// </summary>
		public override void Reset()
		{
			base.Reset();
			// Resources are cleared only if the collection was ever created; otherwise there is
			// nothing wrapped to clear.
			if (this.resources != null )
				this.resources.Clear();
		}

		/// <summary>
		/// Returns the string representation of the state.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return this.State.ToString();
		}

		#endregion // Overriden Methods

		#region Base Class Overrides

		internal StateInfo Info
		{
			get { return (StateInfo)base.Info; }
		}

		#endregion Base Class Overrides

		#region Public Methods

		/// <summary>
		/// Returns the owning <see cref="StyleSettings"/>.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public StyleSettings Owner
		{
			get { return this.owner; }
		}

		/// <summary>
		/// Returns the collection of <see cref="ResourceSettings"/>  whose <see cref="ResourceSettings.Source"/> is equal to <b>Custom</b>. Resource settings are used to define resources that can be referenced by roles.
		/// </summary>
		/// <seealso cref="ResourceSettings"/>
		/// <seealso cref="ResetResources"/>
		/// <seealso cref="ResourceSettingsSource"/>
		public StateResourceSettingsCollection Resources
		{
			get 
			{ 
				// The collection is built lazily and filled from the state's resource names on
				// first access.
				if ( this.resources == null )
				{
					this.resources = new StateResourceSettingsCollection( this );

					this.resources.Initialize();
				}
				return this.resources; 
			}
		}
		/// <summary>
		/// Unaccessed resources are treated as having nothing to serialize.
		/// </summary>
		protected bool ShouldSerializeResources()
		{
			return this.resources != null && this.resources.ShouldSerialize();
		}
		/// <summary>
		/// Resets the resource settings.
		/// </summary>
		/// <seealso cref="ResourceSettings"/>
		public void ResetResources()
		{
			if (this.resources != null )
				this.resources.Clear();
		}

		/// <summary>
		/// Returns the state associated with the setting.
		/// </summary>
		public RoleState State
		{
			get { return this.state; }
		}

		#endregion Public Methods 

		#region Create Methods

		/// <summary>
		/// Creates a resource that is owned by the library to which its owner style set belongs.
		/// </summary>
		/// <param name="resourceName">The name of the resource.</param>
		/// <param name="properties">Determines which appearance properties should be defined by the resource.</param>
		/// <param name="useResource">True to have the state use the resource and false to create but not use the resource.</param>
		/// <returns>The resulting <see cref="ResourceSettings"/> object.</returns>
		public ResourceSettings CreateResource( string resourceName, AppearancePropFlags properties, bool useResource )
		{
			this.VerifyNotDisposed();

			// Walks StyleSettings, then StyleSetSettings, then the library that owns the shared
			// resource list.
			ApplicationStyleLibrary owningLibrary = this.Owner.Owner.Owner;
			StyleLibraryInfo libraryInfo = owningLibrary.Info;

			// The resource info is created in the library first and then wrapped and registered in
			// the library's resource collection.
			ResourceInfo resource = this.Info.CreateResource( libraryInfo, resourceName, properties, useResource );
			ResourceSettings settings = owningLibrary.Resources.AddResource( resourceName, resource );

			// Refreshes the cached appearance and the state's resource list only when the state
			// now uses the new resource, since the state info changed.
			if ( useResource )
			{
				this.RefreshAppearanceFromInfo();
				this.Resources.Initialize();
			}

			return settings;
		}

		/// <summary>
		/// Generates an <see cref="AppearanceBase"/> with the appearance resulting from the set of resources represented by this state.
		/// </summary>
		/// <param name="includeResources">Includes this state's resources.</param>
		/// <param name="includeDescendants">Includes resources from state's with <see cref="RoleState"/> of more general <i>children</i> of this state.</param>
		/// <param name="includeBasedOnStyleSets">Includes resources from based on <see cref="StyleSetSettings"/>.</param>
		/// <returns>The resulting <see cref="AppearanceBase"/> object.</returns>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="StyleMergeCategories"/>
		public AppearanceBase CreateAppearance(bool includeResources, bool includeDescendants, bool includeBasedOnStyleSets )
		{
			this.VerifyNotDisposed();

			// Builds a flag set from the three switches; all false gives 0.
			StyleMergeCategories mergeCategories = 0;
			if ( includeResources == true )
				mergeCategories |= StyleMergeCategories.Resources;
			if ( includeDescendants == true )
				mergeCategories |= StyleMergeCategories.Descendants;
			if ( includeBasedOnStyleSets == true )
				mergeCategories |= StyleMergeCategories.BasedOnStyleSets;

			// Builds a merged style info for this role and state, then copies the state's result
			// into a fresh Appearance, so edits to it do not reach the library.
			StyleInfo roleInfo = StyleManager.CreateStyleInfo(
				this.Owner.Key, this.Owner.Owner.Info, this.State, mergeCategories );

			StateInfo state = roleInfo.GetState( this.State );

			AppearanceBase appearance = new Infragistics.Win.Appearance();
			state.Initialize( appearance );

			return appearance;
		}

		#endregion // Create Methods
	}
}
