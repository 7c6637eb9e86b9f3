#region Using directives

using System.ComponentModel;
using System.Collections;
using Infragistics.Win.AppStyling.Definitions;
using Infragistics.Shared;
using System;
using System.Data;


#endregion // Using directives

namespace Infragistics.Win.AppStyling.Runtime
{
	#region ResourceSettingsCollectionBase Class

	/// <summary>
	/// Base for the collection class for the <see cref="ResourceSettings"/> that can be stored on and applied to a <see cref="StyleSetSettings"/> object.
	/// </summary>
	[TypeConverter(typeof(ExpandableCollectionConverter))]
	public abstract class ResourceSettingsCollectionBase : DisposableObjectCollectionBase
	{
		#region Internal constructor
		internal ResourceSettingsCollectionBase()
		{
		}
		#endregion // Internal constructor

		#region Base Class Overrides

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
		/// <returns></returns>
		public override string ToString()
		{
			return SR.GetString("CollectionCount", this.Count);
		}
		#endregion Base Class Overrides

		#region Public Properties

		/// <summary>
		/// Returns the <see cref="ResourceSettings"/> at a specific index.
		/// </summary>
		public ResourceSettings this[int index]
		{
			get	{ return this.List[index] as ResourceSettings; }
		}

		/// <summary>
		/// Returns the strongly typed element based on the specifed key
		/// </summary>
		public ResourceSettings this[ string name]
		{
			// An unknown name gives -1 and the List indexer throws instead of returning null.
			get { return this[ this.IndexOf( name ) ]; }
		}

		#endregion Public Properties

		#region Public Methods

		/// <summary>
		/// Creates and adds a <see cref="ResourceSettings"/> with the specifed a name.
		/// </summary>
		public abstract ResourceSettings Add( string name );

		/// <summary>
		/// Returns true if a <see cref="ResourceSettings"/> for the specified color exists.
		/// </summary>
		/// <param name="name">Th ename of the resource to examine</param>
		/// <returns></returns>
		public bool Exists( string name )
		{
			return this.IndexOf( name ) >= 0;
		}

		/// <summary>
		/// Clears the collection and removes all instances.
		/// </summary>
		public abstract void Clear();

		/// <summary>
		/// Returns the index for the specified resource.
		/// </summary>
		/// <param name="name">The name to retrieve the index for.</param>
		/// <returns>The index of the resource or -1 if it does not exist.</returns>
		public int IndexOf( string name )
		{
			// A linear scan comparing names with StyleUtilities.AreEqual; returns the first match
			// or -1.
			int count = this.Count;
			for (int i = 0; i < count; i++)
			{
				if ( StyleUtilities.AreEqual( name, this[i].Name ) )
					return i;
			}
			return -1;
		}

		/// <summary>
		/// Removes the <see cref="ResourceSettings"/> with the specified name.
		/// </summary>
		/// <param name="name"></param>
		public void Remove( string name )
		{
			this.RemoveAt(this.IndexOf( name ) );
		}

		/// <summary>
		/// Removes the specified <see cref="ResourceSettings"/>
		/// </summary>
		/// <param name="settings"></param>
		public void Remove( ResourceSettings settings )
		{
			this.Remove( settings.Name );
		}

		/// <summary>
		/// Removes the resource with the specific name.
		/// </summary>
		/// <param name="index">Index of the <see cref="ResourceSettings"/> to remove.</param>
		public abstract void RemoveAt( int index );
		#endregion // Public Methods

		#region Internal Methods
		/// <summary>
		/// Sychronizes the collection with the existing <see cref="ResourceInfo"/> instances
		/// </summary>
		internal abstract void Initialize();
		#endregion // Internal Methods

		#region Private Methods

		#endregion // Private Methods

		#region ShouldSerialize
		/// <summary>
		/// Returns true if any of the members in the collection will be serialized
		/// </summary>
		/// <returns></returns>
		/// <seealso cref="ResourceSettings"/>

		public bool ShouldSerialize()
		{
			// Any entry at all is enough to serialize the collection.
			return this.Count > 0;
		}
		#endregion // ShouldSerialize

	}
	#endregion // ResourceSettingsCollectionBase Class

	#region ResourceSettingsCollection Class

	/// <summary>
	/// Collection class for the <see cref="ResourceSettings"/> that can be stored on and applied to a <see cref="StyleSetSettings"/> object.
	/// </summary>
	public class ResourceSettingsCollection : ResourceSettingsCollectionBase
	{
		#region Private Members

		private ApplicationStyleLibrary owner;

		#endregion // Private Members

		#region Constructors

		internal ResourceSettingsCollection( ApplicationStyleLibrary owner )
		{
			this.owner = owner;
		}

		#endregion // Constructors;

		#region Base class overrides

		#endregion // Base class overrides

		#region Public Properties

		#endregion Public Properties

		#region Private Properties

		internal ApplicationStyleLibrary Owner
		{
			get { return this.owner; }
		}

		#endregion // Private Properties

		# region Public Methods

		/// <summary>
		/// Creates and adds a <see cref="ResourceSettings"/> with the specifed a name.
		/// </summary>
		public override ResourceSettings Add( string name )
		{
			// The resource info is created in the library before its settings wrapper is added.
			ResourceInfo info = this.Owner.Info.AddResource( name );
			return this.AddResource( name, info );
		}
		/// <summary>
		/// Adds the <see cref="ResourceSettings"/> by creating a <see cref="ResourceSettings"/> from the specified <see cref="ResourceInfo"/>.
		/// </summary>
		/// <param name="name"></param>
		/// <param name="resource"></param>
		/// <returns></returns>
		internal ResourceSettings AddResource( string name, ResourceInfo resource )
		{
			ResourceSettings resourceSettings = new ResourceSettings( this.owner, name, resource );
			this.List.Add( resourceSettings );
			return resourceSettings;
		}

		/// <summary>
		/// Clears the collection and removes all instances.
		/// </summary>
		public override void Clear()
		{
			// Clears the library's resources first and then the wrappers, without disposing the
			// removed settings objects.
			this.Owner.Info.ClearResources( );
			this.List.Clear();
		}

		internal void Flush()
		{
			for (int i = 0, count = this.Count; i < count; i++)
			{
				this[i].Flush();
			}
		}

		/// <summary>
		/// Sychronizes the collection with the existing <see cref="ResourceInfo"/> instances
		/// </summary>
		internal override void Initialize()
		{
			// store the existing settings in a hash table
			Hashtable hash = new Hashtable();
			// Maps each existing info to its settings so surviving wrappers are reused rather than
			// recreated.
			int count = this.Count;
			for ( int i = 0; i < count ; i++ )
			{
				// Hashtable.Add throws if two settings share the same info instance.
				hash.Add( this[i].Info, this[i] );
			}

			// regenerate the collection
			this.List.Clear();

			StyleLibraryInfo libraryInfo = this.Owner.Info;

			if ( libraryInfo.ResourceCount > 0 )
			{
				foreach ( string resourceName in libraryInfo.GetResourceNames() )
				{
					ResourceInfo resourceInfo = libraryInfo.GetResource( resourceName );
					// Each resource is parsed under its name before it is looked up or wrapped.
					resourceInfo.EnsureParsed( resourceName );
					ResourceSettings settings = hash[resourceInfo] as ResourceSettings;

					// if one wasn't around add a new setting for the resource
					if ( null == settings )
					{
						this.AddResource( resourceName, resourceInfo );
					}
					else
					{
						// remove it so when we're done we'll know which ones should be
						// disposed
						//
						hash.Remove( resourceInfo );

						this.List.Add( settings );
					}	
				}
			}

			// lastly dispose off any remaining "orphan" settings
			foreach ( ResourceSettings settings in hash.Values )
			{
				// Settings whose info left the library are disposed so they are not left attached
				// to the editor.
				settings.Dispose();
			}
		}

		/// <summary>
		/// Removes the <see cref="ResourceSettings"/> with the specific name.
		/// </summary>
		/// <param name="index">Index of the <see cref="ResourceSettings"/> to remove.</param>
		public override void RemoveAt( int index )
		{
			// Only the upper bound is checked; a negative index fails at the indexer.
			if ( index >= this.Count )
				throw new ArgumentOutOfRangeException();

			ResourceSettings settings = this[index];

			// The library is told before the list entry is removed, while the settings is still in
			// the collection.
			this.Owner.OnResourceRemoving(settings);

			this.List.RemoveAt( index );
		}
		#endregion
	}
	#endregion // ResourceSettingsCollection Class

	#region StateResourceSettingsCollection Class

	/// <summary>
	/// Collection class for the <see cref="ResourceSettings"/> that can be stored on and applied to a <see cref="StyleSetSettings"/> object.
	/// </summary>
	[TypeConverter(typeof(ExpandableCollectionConverter))]
	public class StateResourceSettingsCollection : ResourceSettingsCollectionBase
	{
		#region Private Members

		private StateSettings owner;

		#endregion // Private Members;

		#region Constructors

		internal StateResourceSettingsCollection( StateSettings owner )
		{
			this.owner = owner;
		}

		#endregion // Constructors;

		#region Base class overrides

		private ApplicationStyleLibrary Library
		{
			// Walks StateSettings, StyleSettings, StyleSetSettings and then the owning library.
			get { return this.Owner.Owner.Owner.Owner; }
		}
		#endregion // Base class overrides
		#region Public Properties

		#endregion Public Properties

		#region Private Properties

		internal StateSettings Owner
		{
			get { return this.owner; }
		}

		#endregion // Private Properties

		#region Public Methods

		/// <summary>
		/// Creates and inserts a <see cref="ResourceSettings"/> with the specifed a name.
		/// </summary>
		public override ResourceSettings Add( string name )
		{
			return this.Insert( this.Count, name );
		}
		/// <summary>
		/// Adds the specified setting.
		/// </summary>
		public int Add( ResourceSettings resource )
		{
			int i = this.Count;

			this.Insert( i, resource );

			return i;
		}

		/// <summary>
		/// Clears the collection and removes all instances.
		/// </summary>
		public override void Clear()
		{
			// Only the state's references to resource names are cleared; the shared library
			// resources remain.
			this.Owner.Info.Resources.Clear();
			this.List.Clear();
		}

		/// <summary>
		/// Sychronizes the collection with the existing <see cref="ResourceInfo"/> instances
		/// </summary>
		internal override void Initialize()
		{
			// regenerate the collection
			this.List.Clear();

			StateInfo stateInfo = this.Owner.Info;

			if ( stateInfo.Resources.Count > 0 )
			{
				ApplicationStyleLibrary owningLibrary = this.Library;
				for (int i = 0, count = stateInfo.Resources.Count; i < count; i++)
				{
					// The state stores resource names, and names missing from the library are
					// skipped, so this list can be shorter than the state's name list.
					string resourceName = stateInfo.Resources[i];
					int index = owningLibrary.Resources.IndexOf( resourceName );
					if ( index >= 0 )
					{
						// This shares the library's settings object rather than copying it.
						ResourceSettings settings = owningLibrary.Resources[resourceName];
						this.List.Add( settings );
					}
				}
			}
		}

		/// <summary>
		/// Inserts a <see cref="ResourceSettings"/> at a specific index.
		/// </summary>
		/// <param name="index">Index where the object should be inserted.</param>
		/// <param name="name">Name of shared resource.</param>
		/// <returns>The <see cref="ResourceSettings"/> object that was created.</returns>
		public ResourceSettings Insert( int index, string name )
		{
			ApplicationStyleLibrary owningLibrary = this.Library;
			// An unknown name gives IndexOf -1 and the library indexer throws.
			this.Insert( index, owningLibrary.Resources[name]);

			return this[index];
		}

		/// <summary>
		/// Inserts a <see cref="ResourceSettings"/> at a specific index.
		/// </summary>
		/// <param name="index">Index where the object should be inserted.</param>
		/// <param name="resource">Setting to add.</param>
		public void Insert( int index, ResourceSettings resource )
		{
			if ( null == resource )
				throw new ArgumentNullException( "resource" );

			// The same settings instance may appear only once per state.
			if ( this.Contains(resource) == true )
				throw new InvalidOperationException( "The collection already contains an existing instance of the specified 'ResourceSettings'.");

			resource.VerifyNotDisposed();

			// The name is inserted into the state info at the same index as the list entry,
			// keeping the two sequences aligned.
			this.Owner.Info.Resources.Insert( index, resource.Name );

			this.List.Insert( index, resource );
		}
		
		/// <summary>
		/// Moves up the specified resource within the collection
		/// </summary>
		/// <param name="name"></param>
		public void MoveUp( string name )
		{
			int i = this.IndexOf( name );

			if ( i > 0 )
			{
				ResourceSettings settings = this[i];

				// Removing first shortens the list, so re-inserting at i - 1 places the entry one
				// slot earlier; for example index 2 moves to 1.
				this.Remove(settings);
				this.Insert( i - 1, settings );

			}
		}

		/// <summary>
		/// Moves down the specified resource within the collection
		/// </summary>
		/// <param name="name"></param>
		public void MoveDown( string name )
		{
			int i = this.IndexOf( name );

			// The last entry cannot move further down; a missing name gives -1 and does nothing.
			if ( i >= 0 && i < (this.Count - 1 ) )
			{
				ResourceSettings settings = this[i];

				this.Remove(settings);
				// After removal, inserting at i + 1 places the entry one slot later, for example
				// from 1 to 2.
				this.Insert( i + 1, settings );

			}
		}
		/// <summary>
		/// Removes the <see cref="ResourceSettings"/> with the specific name.
		/// </summary>
		/// <param name="index">Index of the <see cref="ResourceSettings"/> to remove.</param>
		public override void RemoveAt( int index )
		{
			// Only the upper bound is checked; a negative index fails at the indexer.
			if ( index >= this.Count )
				throw new System.ArgumentOutOfRangeException();

			ResourceSettings settings = this[index];

			// Removes the reference by name from the state info; the shared resource itself stays
			// in the library.
			this.Owner.Info.Resources.Remove(settings.Name);

			this.List.RemoveAt( index );
		}
		#endregion
	}

	#endregion // StateResourceSettingsCollection Class
}
