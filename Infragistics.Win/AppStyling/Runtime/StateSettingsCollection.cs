#region Using directives

using Infragistics.Win.AppStyling.Definitions;
using Infragistics.Shared;
using System.ComponentModel;

#endregion // Using directives

namespace Infragistics.Win.AppStyling.Runtime
{
	/// <summary>
	/// Collection of <see cref="StateSettings"/> that can be applied to a <see cref="StyleSetSettings"/> object.
	/// </summary>
	[TypeConverter(typeof(ExpandableCollectionConverter))]
	public class StateSettingsCollection : DisposableObjectCollectionBase
	{
		private StyleSettings owner;

		internal StateSettingsCollection( StyleSettings owner )
		{
			this.owner = owner;

			// A Normal flag set means no state entries, so no wrappers are created.
			if ( owner.Info.StateFlags != RoleState.Normal )
			{
				// Calls AddState once for each set bit of StateFlags, in the order
				// IterateBitArrayHelper visits the bits.
				StyleUtilities.IterateBitArrayHelper( (long)owner.Info.StateFlags, null, new BitArrayIteratorCallback (this.AddState) );
			}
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
		/// Returns the strongly typed element based on the index.
		/// </summary>
		public StateSettings this[int index]
		{
			get { return this.List[index] as StateSettings; }
		}

		/// <summary>
		/// Returns the strongly typed element based on the specifed state
		/// </summary>
		public StateSettings this[RoleState state]
		{
			// An absent state gives IndexOf -1, and the List indexer then throws instead of
			// returning null.
			get { return this[ this.IndexOf( state ) ]; }
		}

		/// <summary>
		/// The <see cref="StyleSettings"/> object that this instance is intended to modify the states for.
		/// </summary>
		internal StyleSettings Owner
		{
			get { return this.owner; }
		}

		/// <summary>
		/// Creates and adds a <see cref="StateSettings"/> for the specified state.
		/// </summary>
		public StateSettings Add( RoleState state )
		{
			// Each state is a flag bit, so a state whose bit is already set in the info counts as
			// a duplicate.
			if ( 0 != ( (long)this.Owner.Info.StateFlags & (long)state ) )
				throw new System.InvalidOperationException( "A 'StateSettings' for the specified 'State' already exists." );

			// The info returns the position of the new state, and the settings are inserted at
			// that same index so list order matches the info.
			int i = this.Owner.Info.Add( state );

			StateSettings settings = new StateSettings( this.owner, state, this.Owner.Info.States[i] );
			this.List.Insert( i, settings );

			return settings;
		}

		private void AddState( long propertyBit, object context )
		{
			// The callback receives a single set bit, which is cast back to a RoleState.
			RoleState state = (RoleState)propertyBit;

			StateInfo info = owner.Info.GetState(state);
			// Should not use Add since it will overwrite any previous settings
			// we had cached for this state of the info. App developers must
			// be using the Add to add a new state
			this.List.Add( new StateSettings( this.owner, state, info ) );
		}

		/// <summary>
		/// Clears the collection and removes all instances.
		/// </summary>
		public void Clear()
		{
			// This performs much better when done backwards.
			//
			for (int i = this.Count - 1; i >= 0 ; i-- )
			{
				this.RemoveAt( i );
			}
		}

		/// <summary>
		/// Returns true if a <see cref="StateSettings"/> for the specified state exists.
		/// </summary>
		/// <param name="state">The state to examine</param>
		/// <returns></returns>
		public bool Exists( RoleState state )
		{
			return this.IndexOf( state ) >= 0;
		}

		internal void Flush()
		{
			for (int i = 0, count = this.Count; i < count; i++)
			{
				this[i].Flush();
			}
		}

		/// <summary>
		/// Returns the <see cref="StateSettings"/> with the specified state, optionally created it if null is not found.
		/// </summary>
		/// <param name="state"></param>
		/// <param name="createIfNull"></param>
		/// <returns></returns>
		public StateSettings GetState( RoleState state, bool createIfNull )
		{
			int i = this.IndexOf( state );
			StateSettings settings;
			if ( i >= 0 )
			{
				settings = this[i];
			}
			else
			{
				if ( createIfNull == true )
				{
					settings = this.Add( state );
				}
				else
				{
					settings = null;
				}
			}
			return settings;
		}

		/// <summary>
		/// Returns the index for the specified state.
		/// </summary>
		/// <param name="state">The state to retrieve the index for.</param>
		/// <returns>The index of the state or -1 if it does not exist.</returns>
		public int IndexOf( RoleState state )
		{
			// The state counts as present only when all of its bits are set in StateFlags;
			// otherwise -1 is returned.
			if ( state == (RoleState)( (long)this.Owner.Info.StateFlags & (long)state ) )
				return StyleUtilities.IndexOfBit( (long)state, (long)this.Owner.Info.StateFlags );
			else
				return -1;
		}

		/// <summary>
		/// Removes the <see cref="StateSettings"/> with the specified state.
		/// </summary>
		/// <param name="state"></param>
		public void Remove( RoleState state )
		{
			this.RemoveAt( this.IndexOf( state ) );
		}

		/// <summary>
		/// Removes the specified <see cref="StateSettings"/>
		/// </summary>
		/// <param name="settings"></param>
		public void Remove( StateSettings settings )
		{
			this.Remove( settings.State );
		}

		/// <summary>
		/// Removes the state with the specific name.
		/// </summary>
		/// <param name="index">Index of the <see cref="StateSettings"/> to remove.</param>
		public void RemoveAt( int index )
		{
			// Only the upper bound is checked; a negative index fails at the indexer.
			if ( index >= this.Count )
				throw new System.ArgumentOutOfRangeException();

			StateSettings settings = this[index];

			// The state bit is cleared in the info before the list entry is dropped, keeping both
			// in step.
			this.Owner.Info.Remove( settings.State );

			this.List.RemoveAt( index );
		}

		/// <summary>
		/// Returns true if at least one of the contained <see cref="StateSettings"/> will be serialized.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerialize()
		{
			foreach ( StateSettings settings in this )
			{
				if ( settings.ShouldSerialize() )
					return true;
			}

			return false;
		}
	}
}
