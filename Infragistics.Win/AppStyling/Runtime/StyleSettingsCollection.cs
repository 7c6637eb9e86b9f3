#region Using directives

using Infragistics.Shared;
using Infragistics.Win.AppStyling.Definitions;
using System;
using System.ComponentModel;
using System.Collections;

#endregion // Using directives

namespace Infragistics.Win.AppStyling.Runtime
{
	/// <summary>
	/// Collection of <see cref="StyleSettings"/> that can be applied to a <see cref="StyleSetSettings"/> object.
	/// </summary>
	[TypeConverter(typeof(ExpandableCollectionConverter))]
	public class StyleSettingsCollection : KeyedSubObjectsCollectionBase
	{
		private StyleSetSettings	owner;

		internal StyleSettingsCollection( StyleSetSettings owner )
		{
			this.owner = owner;

			// The collection mirrors the styles already present in the owner's info, so the
			// wrapper list starts in step with the library.
			if ( owner.Info.GetStyleCount() > 0 )
			{
				IDictionaryEnumerator enumerator = this.owner.Info.GetStyleEnumerator();
				while ( enumerator.MoveNext() )
				{
					// Uses the private overload because the public Add throws for names already in
					// the info.
					Add( (string)enumerator.Key, (StyleInfo)enumerator.Value );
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
		public StyleSettings this[int index]
		{
			get { return this.GetItem( index ) as StyleSettings; }
		}

		/// <summary>
		/// Returns the strongly typed element based on the spcified indexer.
		/// </summary>
		public StyleSettings this[string key]
		{
			get { return this.GetItem( key ) as StyleSettings; }
		}

		/// <summary>
		/// The <see cref="StyleSetSettings"/> object that this instance is intended to modify the roles for.
		/// </summary>
		internal StyleSetSettings Owner
		{
			get { return this.owner; }
		}

		/// <summary>
		/// Creates and adds a <see cref="StyleSettings"/> for the specifed role name.
		/// </summary>
		public StyleSettings Add( string roleName)
		{
			// Duplicates are checked against the owner's info, not against this list.
			if ( this.Owner.Info.GetStyle(roleName) != null )
				throw new InvalidOperationException("A 'StyleSettings' for the specified name already exists.");

			// The info entry is created first and the settings object wraps that same instance.
			StyleInfo roleInfo = this.Owner.Info.GetStyle( roleName, true, true );
			return this.Add( roleName, roleInfo );
		}

		/// <summary>
		/// Adds the role by creating a <see cref="StyleSettings"/> from the specified <see cref="StyleInfo"/>.
		/// </summary>
		/// <param name="name"></param>
		/// <param name="roleInfo"></param>
		/// <returns></returns>
		private StyleSettings Add( string name, StyleInfo roleInfo )
		{
			StyleSettings settings = new StyleSettings( this.owner, name, roleInfo );
			base.InternalAdd( settings );

			return settings;
		}

		/// <summary>
		/// Clears the collection and removes all instances.
		/// </summary>
		public void Clear()
		{
			// Walks backwards so each removal leaves the indexes still to be visited unchanged.
			for ( int i = this.Count - 1; i >= 0 ; i-- )
			{
				this.RemoveAt( i );
			}
		}

		internal void Flush()
		{
			for ( int i = 0, count = this.Count; i < count; i++ )
			{
				this[i].Flush();
			}
		}

		/// <summary>
		/// Returns the <see cref="StyleSettings"/> with the specified name, optionally created it if null is not found.
		/// </summary>
		/// <param name="name"></param>
		/// <param name="createIfNull"></param>
		/// <returns></returns>
		public StyleSettings GetStyle( string name, bool createIfNull )
		{
			int index = this.IndexOf( name );
			StyleSettings settings;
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
		/// Removes the <see cref="StyleSettings"/> with the specified name.
		/// </summary>
		/// <param name="key"></param>
		public void Remove( string key )
		{
			// A missing key gives IndexOf -1, which passes the upper-bound check in RemoveAt.
			this.RemoveAt( this.IndexOf( key ) );
		}

		/// <summary>
		/// Removes the specified <see cref="StyleSettings"/>
		/// </summary>
		/// <param name="settings"></param>
		public void Remove( StyleSettings settings )
		{
			this.Remove( settings.Key );
		}

		/// <summary>
		/// Removes the role with the specific name.
		/// </summary>
		/// <param name="index">Index of the <see cref="StyleSettings"/> to remove.</param>
		public void RemoveAt( int index )
		{
			// Only the upper bound is checked; a negative index fails later, at the indexer.
			if ( index >= this.Count )
				throw new ArgumentOutOfRangeException();

			StyleSettings settings = this[index];

			// The style is removed from the info before the list entry, keeping both in step.
			this.Owner.Info.RemoveStyle( settings.Key );

			base.InternalRemoveAt( index );
		}

		/// <summary>
		/// Returns true if at least one of the contained <see cref="StyleSettings"/> will be serialized.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerialize()
		{
			foreach ( StyleSettings settings in this )
			{
				if ( settings.ShouldSerialize() )
					return true;
			}

			return false;
		}
	}

	/// <summary>
	/// Object that can be used to modify the information about a <see cref="UIRole"/>.
	/// </summary>
	public class StyleSettings : KeyedStyleSettingsBase
	{
		#region Member Variables

		private StyleInfo info;
		private StateSettingsCollection states;

		#endregion // Member Variables

		#region Constructors

		internal StyleSettings( StyleSetSettings owner, string key, StyleInfo info )
			: base( owner, key )
		{
			this.info = info;
		}

		#endregion // Constructors

		#region Base Class Overrides

		/// <summary>
		/// Hides BorderStyle and ButtonStyle when StyleManager reports them unsupported for this
		/// role key.
		/// </summary>
		internal override bool ShouldIncludeProperty( System.ComponentModel.PropertyDescriptor propertyDescriptor, System.Attribute[] attributes )
		{
			switch ( propertyDescriptor.Name )
			{
				case "BorderStyle":
				case "ButtonStyle":
					// The case labels must match SupportedRoleProperties member names, or
					// Enum.Parse throws.
					SupportedRoleProperties supportedProperty = (SupportedRoleProperties)Enum.Parse( typeof( SupportedRoleProperties ), propertyDescriptor.Name, true );
					return StyleManager.IsPropertySupported( this.Key, supportedProperty );

				default:
					// All other properties are included
					return true;
			}
		}

		#endregion // Base Class Overrides

		#region Properties

		/// <summary>
		/// Returns or sets the <see cref="UIElementBorderStyle"/> for the role.
		/// </summary>
		[DefaultValue(UIElementBorderStyle.Default)]
		public UIElementBorderStyle BorderStyle
		{
			get { return (UIElementBorderStyle)GetProperty( StyleProperty.BorderStyle ); }
			set { SetProperty( StyleProperty.BorderStyle, value ); }
		}

		/// <summary>
		/// Returns or sets the <see cref="Win.UIElementButtonStyle"/> for the role.
		/// </summary>
		[DefaultValue(UIElementButtonStyle.Default)]
		public UIElementButtonStyle ButtonStyle
		{
			get { return (UIElementButtonStyle)GetProperty( StyleProperty.ButtonStyle ); }
			set { SetProperty( StyleProperty.ButtonStyle, value ); }
		}

		/// <summary>
		/// Returns the collection of <see cref="StateSettings"/> that defined the appearance information for the various states of the role.
		/// </summary>
		public StateSettingsCollection States
		{
			get 
			{ 
				// Created on first use; a style whose states were never touched keeps this field
				// null.
				if ( this.states == null )
					this.states = new StateSettingsCollection( this );

				return this.states;
			}
		}
		/// <summary>
		/// Flushes pending states first so the flag test below reflects them; serializes when any
		/// state bit other than Normal is set.
		/// </summary>
		protected bool ShouldSerializeStates()
		{
			// Make sure we apply any states that may not have been applied
			// because of loading.
			//
			if (this.states != null)
				this.states.Flush();

			// StateFlags is a bit set; Normal means no explicit state entries exist.
			return this.info.StateFlags != RoleState.Normal;
		}
		/// <summary>
		/// Resets the states so that no <see cref="StateSettings"/> will be serialized.
		/// </summary>
		public void ResetStates()
		{
			// Only do this if we need to.
			if (this.states != null || this.info.StateFlags != RoleState.Normal)
				this.States.Clear();
		}

		#endregion //Properties

		#region Internal Interface

		internal StyleInfo Info
		{
			get 
			{ 
				return this.info;
			}
		}

		internal void Flush()
		{
			// Make sure we apply any states that may not have been applied
			// because of loading.
			//
			if (this.states != null)
				this.states.Flush();
		}

		#endregion //Internal Interface

		#region Private Properties

		private void SetProperty( StyleProperty property, object value )
		{
			// A value equal to the property's default removes the entry from the info instead of
			// storing it, so a default never counts as a set value.
			if ( StyleUtilities.Equals( value, StyleUtilities.GetDefaultValue( property ) ) )
			{
				// If we are removing a bitflag we have to unset it
				// instead of setting it to -1.
				//
				this.info.Remove( property );
			}
			else
			{
				this.info.Add( property, value );
			}
		}

		private object GetProperty( StyleProperty property )
		{
			// The true argument is passed through to the info lookup for every property read here.
			return this.info.GetPropertyValue( property, true );
		}

		#endregion //Private Properties

		#region Overrides

		/// <summary>
		/// Resets the role setttings to their default values
		/// </summary>
		public void Reset()
		{
			this.BorderStyle = UIElementBorderStyle.Default;
			this.ButtonStyle = UIElementButtonStyle.Default;
			// Clears the states before the tag, and only builds the states collection when there
			// is something to clear.
			this.ResetStates();
			this.ResetTag();
		}

		/// <summary>
		/// Returns tru if any properties will be serialized.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerialize()
		{
			return this.info.ShouldSerialize();
		}
		#endregion // Overrides
	}
}
