#region Using directives

using Infragistics.Shared;
using Infragistics.Win.AppStyling.Definitions;
using System.ComponentModel;
using System.Collections;
using PropertyDescriptor = System.ComponentModel.PropertyDescriptor;
using System;
using System.Data;

#endregion // Using directives

namespace Infragistics.Win.AppStyling.Runtime
{
	/// <summary>
	/// Collection of <see cref="ComponentStyleSettings"/> that can be applied to a <see cref="StyleSetSettings"/> object.
	/// </summary>
	[TypeConverter(typeof(ExpandableCollectionConverter))]
	public class ComponentStyleSettingsCollection : KeyedSubObjectsCollectionBase
	{
		private StyleSetSettings	owner;

		internal ComponentStyleSettingsCollection( StyleSetSettings owner )
		{
			// The collection mirrors the component styles already present in the owner's info, so
			// the wrapper list starts in step with the underlying library.
			this.owner = owner;

			// The count check skips asking for an enumerator when the info holds no component
			// styles.
			if ( owner.Info.GetComponentStyleCount() > 0 )
			{
				IDictionaryEnumerator enumerator = this.owner.Info.GetComponentStyleEnumerator();
				while ( enumerator.MoveNext() )
				{
					// Uses the private overload so existing infos are wrapped as they are; the
					// public Add would throw because the name already exists in the info.
					Add( (string)enumerator.Key, (ComponentStyleInfo)enumerator.Value );
				}
			}
		}

		/// <summary>
		/// Gets a value which determine if the collection allows empty keys or not.
		/// </summary>
		public override bool AllowEmptyKeys
		{
			get { return false; }
		}

		/// <summary>
		/// Indicates the initial capicity of the collection.
		/// </summary>
		protected override int InitialCapacity
		{
			get { return 3; }
		}

		/// <summary>
		/// Overriden. Returns false.
		/// </summary>
		public override bool IsReadOnly
		{
			get { return false; }
		}

		/// <summary>
		/// Returns a string representation of the collection.
		/// </summary>
		/// <returns>The string that represents the string.</returns>
		public override string ToString()
		{
			return SR.GetString("CollectionCount", this.Count);
		}

		/// <summary>
		/// Returns the strongly typed element based on the spcified indexer.
		/// </summary>
		public ComponentStyleSettings this[int index]
		{
			get { return this.GetItem( index ) as ComponentStyleSettings; }
		}

		/// <summary>
		/// Returns the strongly typed element based on the spcified indexer.
		/// </summary>
		public ComponentStyleSettings this[string key]
		{
			get { return this.GetItem( key ) as ComponentStyleSettings; }
		}

		/// <summary>
		/// The <see cref="StyleSetSettings"/> object that this instance is intended to modify the component styling for.
		/// </summary>
		internal StyleSetSettings Owner
		{
			get { return this.owner; }
		}

		/// <summary>
		/// Creates and adds a <see cref="ComponentStyleSettings"/> for the specifed component name.
		/// </summary>
		public ComponentStyleSettings Add( string componentName )
		{
			// Duplicates are detected against the owner's info rather than this list, so a name
			// held by the info but not yet wrapped here is still rejected.
			if ( this.Owner.Info.GetComponentStyle(componentName) != null )
				throw new InvalidOperationException("A 'ComponentStyleSettings' for the specified name already exists.");

			// Creates the info entry first; the settings object wraps that same instance, so later
			// property sets write straight into the library.
			ComponentStyleInfo componentInfo = this.Owner.Info.GetComponentStyle( componentName, true, true );
			return this.Add( componentName, componentInfo );
		}

		/// <summary>
		/// Adds the component by creating a <see cref="ComponentStyleSettings"/> from the specified <see cref="ComponentStyleInfo"/>.
		/// </summary>
		/// <param name="componentName"></param>
		/// <param name="componentInfo"></param>
		/// <returns></returns>
		private ComponentStyleSettings Add( string componentName, ComponentStyleInfo componentInfo )
		{
			ComponentStyleSettings settings = new ComponentStyleSettings( this.owner, componentName, componentInfo );
			base.InternalAdd( settings );

			return settings;
		}

		/// <summary>
		/// Clears the collection and removes all instances.
		/// </summary>
		public void Clear()
		{
			// Walks backwards so each RemoveAt leaves the indexes still to be visited unchanged.
			for ( int i = this.Count - 1; i >= 0 ; i-- )
			{
				this.RemoveAt( i );
			}
		}

		internal void Flush()
		{
			// The count is read once; Flush on an item must not add or remove items from this
			// collection.
			for ( int i = 0, count = this.Count; i < count; i++ )
			{
				this[i].Flush();
			}
		}

		/// <summary>
		/// Returns the <see cref="ComponentStyleSettings"/> with the specified name, optionally created it if null is not found.
		/// </summary>
		/// <param name="name"></param>
		/// <param name="createIfNull"></param>
		/// <returns></returns>
		public ComponentStyleSettings GetComponentStyle( string name, bool createIfNull )
		{
			// IndexOf comes from the keyed base, so lookup follows that base's key comparison.
			int index = this.IndexOf( name );
			ComponentStyleSettings settings;
			if ( index >= 0 )
			{
				settings = this[index];
			}
			else
			{
				if ( createIfNull == true )
				{
					settings = this.Add( name );
				}
				else
				{
					settings = null;
				}
			}

			return settings;
		}

		/// <summary>
		/// Removes the <see cref="ComponentStyleSettings"/> with the specified name.
		/// </summary>
		/// <param name="key"></param>
		public void Remove( string key )
		{
			// A missing key gives IndexOf -1, which passes the upper-bound check in RemoveAt and
			// reaches the info and base removal with that index.
			this.RemoveAt( this.IndexOf( key ) );
		}

		/// <summary>
		/// Removes the specified <see cref="ComponentStyleSettings"/>
		/// </summary>
		/// <param name="settings"></param>
		public void Remove( ComponentStyleSettings settings )
		{
			this.Remove( settings.Key );
		}

		/// <summary>
		/// Removes the component with the specific name.
		/// </summary>
		/// <param name="index">Index of the <see cref="ComponentStyleSettings"/> to remove.</param>
		public void RemoveAt( int index )
		{
			// Only the upper bound is checked here; a negative index fails later, at the indexer.
			if ( index >= this.Count )
				throw new ArgumentOutOfRangeException();

			ComponentStyleSettings settings = this[index];

			// The info entry is removed before the list entry, so the library and this collection
			// stay in step on success.
			this.Owner.Info.RemoveComponentStyle( settings.Key );

			base.InternalRemoveAt( index );
		}

		/// <summary>
		/// Returns true if at least one of the contained <see cref="ComponentStyleSettings"/> will be serialized.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerialize()
		{
			// Stops at the first item that reports something to serialize; an empty collection
			// returns false.
			foreach ( ComponentStyleSettings settings in this )
			{
				if ( settings.ShouldSerialize() )
					return true;
			}

			return false;
		}
	}

	/// <summary>
	/// Object that can be used to modify the information about an <see cref="UltraWinComponent"/>.
	/// </summary>
	public class ComponentStyleSettings : CustomPropertyOwnerSettingsBase
	{
		#region Member Variables

		private ComponentStyleInfo info;

		#endregion // Member Variables

		#region Constructors

		internal ComponentStyleSettings( StyleSetSettings owner, string name, ComponentStyleInfo info )
			: base( owner, name, info )
		{
			this.info = info;
		}
		#endregion // Constructors

		#region Base class overrides

		/// <summary>
		/// Hides the component-level properties that StyleManager reports as unsupported for this
		/// component key, so editors only show applicable ones.
		/// </summary>
		internal override bool ShouldIncludeProperty( PropertyDescriptor propertyDescriptor, Attribute[] attributes )
		{
			switch ( propertyDescriptor.Name )
			{
				case "HeaderStyle":
				case "ButtonStyle":
				case "ViewStyle":
				case "ResolutionOrder":
				case "UseFlatMode":
				case "UseOsThemes":
					// The case labels must match SupportedComponentProperties member names, or
					// Enum.Parse throws at run time.
					SupportedComponentProperties supportedProperty = (SupportedComponentProperties)Enum.Parse( typeof( SupportedComponentProperties ), propertyDescriptor.Name, true );
					return StyleManager.IsPropertySupported( this.Key, supportedProperty );

				default:
					// All other properties are included
					return true;
			}
		}
		#endregion // Base class overrides

		#region Properties

		/// <summary>
		/// Returns or sets the button style for components that expose this functionality such as
		/// <see cref="UltraButton"/>, <see cref="UltraOptionSet"/> and <see cref="UltraCheckEditor"/>.
		/// </summary>
		[LocalizedDescription("LD_ComoponentStyleSettings_P_ButtonStyle")]
		[DefaultValue(UIElementButtonStyle.Default)]
		[Category("LC_Appearance")]
		public UIElementButtonStyle ButtonStyle
		{
			get { return this.info.ButtonStyle; }
			set { this.info.ButtonStyle = value; }
		}

		/// <summary>
		/// Returns or sets the <see cref="HeaderStyle"/> for the <see cref="UltraExplorerBar"/>.
		/// </summary>
		[Category( "LC_Appearance" )]
		[LocalizedDescription("LD_ComponentStyleSettings_P_HeaderStyle")]
		[DefaultValue(HeaderStyle.Default)]
		public HeaderStyle HeaderStyle
		{
			get { return this.info.HeaderStyle; }
			set { this.info.HeaderStyle = value; }
		}

		/// <summary>
		/// Returns or sets the component's resolution order when resolving appearance propertties.
		/// </summary>
		[Category("LC_Behavior")]
		[LocalizedDescription("LD_ComponentStyleSettings_P_ResolutionOrder")]
		[DefaultValue(AppStyling.ResolutionOrder.Default)]
		public ResolutionOrder ResolutionOrder
		{
			get { return this.info.ResolutionOrder; }
			set { this.info.ResolutionOrder = value; }
		}

		/// <summary>
		/// Returns or sets the <see cref="ViewStyle"/> for components that expose this such as the <see cref="UltraDock"/>.
		/// </summary>
		[Category("LC_Appearance")]
		[LocalizedDescription("LD_ComponentStyleSettings_P_ViewStyle")]
		[DefaultValue(AppStyling.ViewStyle.Default)]
		public ViewStyle ViewStyle
		{
			get { return this.info.ViewStyle; }
			set { this.info.ViewStyle = value; }
		}

		/// <summary>
		/// Returns or sets whether the draw mode of the component outlook's like we're using in Outlook
		/// 2003, e.g. flat buttons with thin borders and no gradients
		/// </summary>
		[Category("LC_Appearance")]
		[LocalizedDescription("LD_ComponentStyleSettings_P_UseFlatMode")]
		[DefaultValue(DefaultableBoolean.Default)]
		public DefaultableBoolean UseFlatMode
		{
			get { return this.info.UseFlatMode; }
			set { this.info.UseFlatMode = value; }
		}

		/// <summary>
		/// Returns or sets whether or not the component should support applying operating system themes.
		/// </summary>
		[Category("LC_Appearance")]
		[LocalizedDescription("LD_ComponentStyleSettings_P_UseOsThemes")]
		[DefaultValue(DefaultableBoolean.Default)]
		public DefaultableBoolean UseOsThemes
		{
			get { return this.info.UseOsThemes; }
			set { this.info.UseOsThemes = value; }
		}

		#endregion // Properties
		#region Overrides

		internal override AppStyleProperty[] GetPropertiesDefinitions()
		{
			return StyleManager.GetComponentProperties( this.Key );
		}

	

		/// <summary>
		/// Resets the component setttings to their default values
		/// </summary>
		public override void Reset()
		{
			// Each property is set through its setter so the defaults are written back into the
			// info before the base reset runs.
			this.ButtonStyle = UIElementButtonStyle.Default;
			this.HeaderStyle = Win.HeaderStyle.Default;
			this.ResolutionOrder = AppStyling.ResolutionOrder.Default;
			this.ViewStyle = AppStyling.ViewStyle.Default;
			this.UseFlatMode = DefaultableBoolean.Default;
			this.UseOsThemes = DefaultableBoolean.Default;
			base.Reset();
		}

		#endregion // Overrides
	}
}
