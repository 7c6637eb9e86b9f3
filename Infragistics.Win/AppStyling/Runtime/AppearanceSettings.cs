#region Using Directives

using System.ComponentModel;
using Infragistics.Shared;

#endregion // Using Directives

namespace Infragistics.Win.AppStyling.Runtime
{
	/// <summary>
	/// Base class for object whose appearance can be modified through a <see cref="Infragistics.Win.Appearance"/> object.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public abstract class AppearanceSettings : DisposableObject
	{
		#region Member variables

		private Appearance appearance;
		private AppearanceInfo info;

		#endregion //Member variables

		#region Constructors

		/// <summary>
		/// Called to construct an appearance settings object.
		/// </summary>
		/// <param name="info"></param>
		internal AppearanceSettings( AppearanceInfo info )
		{
			this.info = info;
		}
		#endregion //Constructors

		#region Base Class Overrides

		/// <summary>
		/// Called when an object is disposed.
		/// </summary>
		protected override void OnDispose()
		{
		}
		#endregion // Base Class Overrides

		#region Appearance
		/// <summary>
		/// Returns an Appearance for the setting that can be used to manipulate the appearance.
		/// </summary>
		/// <seealso cref="Infragistics.Win.Appearance"/>
		public AppearanceBase Appearance
		{
			get
			{
				// Created on first use and wrapped over this object's info, so editing the
				// appearance edits the info.
				if ( null == this.appearance )
				{
					this.appearance = new StyleAppearance( this.info );

					// Keeps the info synchronized whenever the appearance reports a property
					// change.
					this.appearance.SubObjectPropChanged += new SubObjectPropChangeEventHandler(OnSubObjectPropChanged);
				}

				return this.appearance;
			}
		}
		#endregion // Appearance
		#region Info

		internal AppearanceInfo Info
		{
			get { return this.info;	}
		}

		#endregion // Info

		#region Flush

		internal void Flush()
		{
		}

		#endregion // Flush

		#region OnSubObjectPropChanged

		/// <summary>
		/// Only changes raised by this object's own appearance are copied back into the info.
		/// </summary>
		private void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			// Update state's cached appearance properties from the appearance
			//
			if ( propChangeInfo.Source == this.appearance )
				this.info.InitializeFrom( this.appearance );
		}

		#endregion // OnSubObjectPropChanged

		#region Reset

		/// <summary>
		/// Resets the setttings to their default values
		/// </summary>
		public virtual void Reset() 
		{ 
			this.ResetAppearance();
		}

		/// <summary>
		/// Resets the appearance
		/// </summary>
		public void ResetAppearance()
		{ 
			// An appearance never created has nothing to reset.
			if (this.appearance != null)
				this.appearance.Reset();
		}

		#endregion // Reset

		#region ShouldSerialize

		/// <summary>
		/// Returns true if any properties will be serialized
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerialize() 
		{ 
			return this.info.ShouldSerialize();
		}

		/// <summary>
		/// Returns true if the appearance will be serialized.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerializeAppearance()
		{
			// False when the appearance was never created.
			return this.appearance != null && this.appearance.ShouldSerialize();
		}

		#endregion // ShouldSerialize
		#region RefreshAppearanceFromState

		internal void RefreshAppearanceFromInfo()
		{
			// The handler is detached while the appearance is reset, so the reset does not write
			// cleared values back into the info.
			if ( null != this.appearance )
			{
				// unhook from the appearance PropChange notifications
				this.appearance.SubObjectPropChanged -= new SubObjectPropChangeEventHandler(OnSubObjectPropChanged);

				// clear the appearance property -- we'll re-initialize later
				this.appearance.Reset();

				// hook the appearance PropChange notifications again
				this.appearance.SubObjectPropChanged += new SubObjectPropChangeEventHandler(OnSubObjectPropChanged);
			}

			// The Appearance getter creates the object if needed, then the info's values are
			// loaded into it.
			this.Info.Initialize( this.Appearance );
		}
		#endregion // RefreshAppearanceFromState
	}
}
