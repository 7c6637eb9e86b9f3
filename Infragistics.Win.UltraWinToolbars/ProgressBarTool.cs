using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.Serialization;
using Infragistics.Shared.Serialization;
using System.Security.Permissions;
using Infragistics.Shared;
using Infragistics.Win.UltraWinProgressBar;
using Infragistics.Win.Misc;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>
    /// A tool used for displaying progress on the toolbar.
    /// </summary>
    [Serializable]
    public class ProgressBarTool : EditorToolBase
    {
        private const int DEFAULT_PROGRESS_WIDTH = 90;

        #region Private Class ProgressBarToolExtraSharedProps

        /// <summary>
        /// This class contains all properties that may be shared from instance of the ProgressBarTool class (as opposed to cloned copies). This class is lazy instantiated in the ExtraSharedProps property.
        /// </summary>
        private class ProgressBarToolExtraSharedProps : SubObjectBase
        {
            #region Private Class ProgressBarOwner

            private class ProgressBarOwner : Infragistics.Win.UltraWinEditors.DefaultEditorOwner
            {
                private ProgressBarToolExtraSharedProps extraSharedProps;

                public ProgressBarOwner(ProgressBarToolExtraSharedProps extraSharedProps)
                {
                    this.extraSharedProps = extraSharedProps;
                }

                public override object GetMaxValue(object ownerContext)
                {
                    return this.extraSharedProps.Maximum;
                }

                public override object GetMinValue(object ownerContext)
                {
                    return this.extraSharedProps.Minimum;
                }

                public override void GetFormatInfo(object ownerContext, out string format, out IFormatProvider provider)
                {
                    format = this.extraSharedProps.ProgressFormat;
                    // The provider is null, so the format string applies with whatever culture the
                    // editor falls back to.
                    provider = null;
                }

                public override bool GetBorderStyle(object ownerContext, out UIElementBorderStyle borderStyle)
                {
                    // Default maps to InsetSoft, so an unset border style draws a soft inset.
                    // Returning true means the owner always supplies a border style.
                    borderStyle = this.extraSharedProps.progressBorderStyle == UIElementBorderStyle.Default ? UIElementBorderStyle.InsetSoft : this.extraSharedProps.progressBorderStyle;

                    return true;
                }
            }

            #endregion // Private Class ProgressBarOwner

            #region Constants

            internal const UIElementBorderStyle DefaultProgressBorderStyle = UIElementBorderStyle.Default;
            internal const ProgressBarToolStyle DefaultStyle = ProgressBarToolStyle.Default;
            internal const int DefaultMaximum = 100;
            internal const int DefaultMinimum = 0;
            internal const int DefaultValue = 0;
            internal const string DefaultProgressText = "[Formatted]";
            internal const string DefaultProgressFormat = "P0";

            #endregion // Constants

            #region Constructor

            internal ProgressBarToolExtraSharedProps(ProgressBarTool owningTool)
            {
                this.owningTool = owningTool;
            }

            #endregion // Constructor

            #region Data Members

            internal int minimum = DefaultMinimum;
            internal int maximum = DefaultMaximum;
            internal int toolValue = DefaultValue;
            internal ProgressBarToolStyle style = DefaultStyle;
            internal UIElementBorderStyle progressBorderStyle = DefaultProgressBorderStyle;
            
            internal string progressFormat = DefaultProgressFormat;
            internal string progressText = DefaultProgressText;

            private ProgressBarTool owningTool = null;
            private ProgressBarEditor editor = null;

            internal AppearanceHolder progressFillAppearanceHolder = null;
            internal AppearanceHolder progressAppearanceHolder = null;

            #endregion // Data Members

            #region Editor

            internal ProgressBarEditor Editor
            {
                get
                {
                    // The editor is created on first use and picks up the current style and label
                    // then. Later changes to those go through the Style and ProgressText setters,
                    // which update it only if it exists.
                    if (null == this.editor)
                    {
                        // Use an editor owner to supply the range, format and border style.
                        // 
                        this.editor = new ProgressBarEditor(new ProgressBarOwner(this));
                        
                        this.editor.Style = ToolStyleToProgressStyle(this.style);
                        this.editor.Label = this.progressText;
                    }

                    return this.editor;
                }
            }

            internal bool HasEditor { get { return null != this.editor; } }

            #endregion // Editor

            #region ProgressFillAppearance

            internal AppearanceBase ProgressFillAppearance
            {
                get
                {
					// Lazily create the holder.
					//
					if (null == this.progressFillAppearanceHolder)
					{
						this.ProgressFillAppearanceHolder = new AppearanceHolder();
					}

                    // The collection is reattached on every get, so a holder created before the
                    // tool joined a manager picks up the manager's appearances later.
                    if (null != this.owningTool.ToolbarsManager)
                        this.progressFillAppearanceHolder.Collection = this.owningTool.ToolbarsManager.Appearances;

                    return this.progressFillAppearanceHolder.Appearance;
                }
                set
                {
                    // A new value is applied when there is no holder yet, when the holder is
                    // empty, or when the value differs. Setting an empty holder always notifies,
                    // even for the same value.
                    if (null == this.progressFillAppearanceHolder
                        || !this.progressFillAppearanceHolder.HasAppearance
                        || value != this.progressFillAppearanceHolder.Appearance)
                    {
                        if (null == this.progressFillAppearanceHolder)
                        {
                            this.ProgressFillAppearanceHolder = new AppearanceHolder();
                        }
                        
                        // Set the collection of the appearance holder so we can get a unique key if it has not been initialized or is being serialized.
                        //
                        if (null != this.owningTool.ToolbarsManager)
                            this.progressFillAppearanceHolder.Collection = this.owningTool.ToolbarsManager.Appearances;

                        this.progressFillAppearanceHolder.Appearance = value;
                        this.owningTool.CallNotifyPropChange(PropertyIds.ProgressFillAppearance);
                    }
                }
            }

            internal bool HasProgressFillAppearance
            {
                get { return null != this.progressFillAppearanceHolder && this.progressFillAppearanceHolder.HasAppearance; }
            }

            internal bool ShouldSerializeProgressFillAppearance()
            {
                return this.HasProgressFillAppearance && this.progressFillAppearanceHolder.ShouldSerialize( );
            }

            internal void ResetProgressFillAppearance()
            {
                if (this.HasProgressFillAppearance)
                {
                    this.progressFillAppearanceHolder.Reset( );
                    this.owningTool.CallNotifyPropChange(PropertyIds.ProgressFillAppearance);
                }
            }

            internal AppearanceHolder ProgressFillAppearanceHolder
            {
                get { return this.progressFillAppearanceHolder; }
                set
                {
                    SetAppearanceHolder(ref progressFillAppearanceHolder, value);
                }
            }

            #endregion // ProgressFillAppearance

            #region ProgressAppearance

            internal AppearanceBase ProgressAppearance
            {
                get
                {
					// Lazily create the holder.
					//
					if (null == this.progressAppearanceHolder)
					{
						this.ProgressAppearanceHolder = new AppearanceHolder();
					}  

                    // Set the collection of the appearance holder so we can get a unique key if it has not been initialized or is being serialized.
                    //
                    if ( null != this.owningTool.ToolbarsManager )
                        this.progressAppearanceHolder.Collection = this.owningTool.ToolbarsManager.Appearances;

                    return this.progressAppearanceHolder.Appearance;
                }
                set
                {
                    if (null == this.progressAppearanceHolder
                        || !this.progressAppearanceHolder.HasAppearance
                        || value != this.progressAppearanceHolder.Appearance)
                    {
                        if (null == this.progressAppearanceHolder)
                        {
                            this.ProgressAppearanceHolder = new AppearanceHolder();
                        }

                        // Set the collection of the appearance holder so we can get a unique key if it has not been initialized or is being serialized.
                        //
                        if ( null != this.owningTool.ToolbarsManager )
                            this.progressAppearanceHolder.Collection = this.owningTool.ToolbarsManager.Appearances;

                        this.progressAppearanceHolder.Appearance = value;
                        this.owningTool.CallNotifyPropChange(PropertyIds.ProgressAppearance);
                    }
                }
            }

            internal bool HasProgressAppearance
            {
                get { return null != this.progressAppearanceHolder && this.progressAppearanceHolder.HasAppearance; }
            }

            internal bool ShouldSerializeProgressAppearance()
            {
                return this.HasProgressAppearance && this.progressAppearanceHolder.ShouldSerialize( );
            }

            internal void ResetProgressAppearance()
            {
                if (this.HasProgressAppearance)
                {
                    this.progressAppearanceHolder.Reset( );
                    this.owningTool.CallNotifyPropChange(PropertyIds.ProgressAppearance);
                }
            }

            internal AppearanceHolder ProgressAppearanceHolder
            {
                get { return this.progressAppearanceHolder; }
                set
                {
                    SetAppearanceHolder(ref progressAppearanceHolder, value);
                }
            }

            #endregion // ProgressAppearance

            #region Maximum

            internal int Maximum
            {
                get { return this.maximum; }
                set
                {
                    // An equal value returns early without calling VerifyCanBeModified. No check
                    // ties Minimum to Maximum; either may be set past the other.
                    if (this.maximum != value)
                    {
                        this.owningTool.VerifyCanBeModified();

                        this.maximum = value;
                        this.owningTool.CallNotifyPropChange(PropertyIds.Maximum);
                    }
                }
            }

            #endregion // Maximum

            #region Minimum

            internal int Minimum
            {
                get { return this.minimum; }
                set
                {
                    if (this.minimum != value)
                    {
                        this.owningTool.VerifyCanBeModified();

                        this.minimum = value;
                        this.owningTool.CallNotifyPropChange(PropertyIds.Minimum);
                    }
                }
            }

            #endregion // Minimum

            #region ProgressBorderStyle

            internal UIElementBorderStyle ProgressBorderStyle
            {
                get { return this.progressBorderStyle; }
                set
                {
                    if (this.progressBorderStyle != value)
                    {
                        // Only defined enum values are accepted; the check comes before
                        // VerifyCanBeModified, so a bad value throws without touching the state.
                        if (!Enum.IsDefined(typeof(UIElementBorderStyle), value))
                            throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementBorderStyle));

                        this.owningTool.VerifyCanBeModified();

                        this.progressBorderStyle = value;

                        this.owningTool.CallNotifyPropChange(PropertyIds.ProgressBorderStyle);
                    }
                }
            }

            #endregion // ProgressBorderStyle

            #region ProgressFormat

            internal string ProgressFormat
            {
                get
                {
                    return this.progressFormat;
                }
                set
                {
                    if (this.progressFormat != value)
                    {
                        this.owningTool.VerifyCanBeModified();

                        this.progressFormat = value;

                        this.owningTool.CallNotifyPropChange(PropertyIds.ProgressFormat);
                    }
                }
            }

            #endregion // ProgressFormat

            #region ProgressText

            internal string ProgressText
            {
                get
                {
                    return this.progressText;
                }
                set
                {
                    if (this.progressText != value)
                    {
                        this.owningTool.VerifyCanBeModified();

                        this.progressText = value;

                        // The label is kept in step with ProgressText only once the editor exists;
                        // otherwise the Editor getter picks it up when it is created.
                        if ( null != this.editor )
                            this.editor.Label = value;

                        this.owningTool.CallNotifyPropChange(PropertyIds.ProgressText);
                    }
                }
            }

            #endregion // ProgressText

            #region Style

            internal ProgressBarToolStyle Style
            {
                get { return this.style; }
                set
                {
                    if (this.style != value)
                    {
                        if (!Enum.IsDefined(typeof(ProgressBarToolStyle), value))
                            throw new InvalidEnumArgumentException("value", (int)value, typeof(ProgressBarToolStyle));

                        this.owningTool.VerifyCanBeModified();

                        this.style = value;

                        if (null != this.editor)
                            this.editor.Style = ToolStyleToProgressStyle(value);

                        this.owningTool.CallNotifyPropChange(PropertyIds.Style);
                    }
                }
            }

            #endregion // Style

            #region Value

            internal int Value { get { return this.toolValue; } }

            internal void SetValue( int value, ProgressBarTool tool )
            {
                // Boxing both ints and comparing with Equals gives the same result as comparing
                // the values directly, so setting an unchanged value does not raise the event.
                if ( !object.Equals( value, this.toolValue ) )
                {
                    this.owningTool.VerifyCanBeModified();

                    this.toolValue = value;

                    // With no toolbars manager the value still changes, but no ToolValueChanged
                    // event fires.
                    if ( null != this.owningTool.ToolbarsManager )
                        this.owningTool.ToolbarsManager.FireEvent( ToolbarEventIds.ToolValueChanged, new ToolEventArgs( tool ) );
                }
            }

            internal bool ShouldSerializeValue()
            {
                // 0 is the default, so a value of 0 is never saved and reloads as 0.
                return !(this.Value == DefaultValue);
            }

            #endregion // Value

            #region SetAppearanceHolder

            /// <summary>
            /// The handler is unhooked from the old holder before hooking the new one, so a
            /// replaced holder stops forwarding changes. Assigning the same holder again does
            /// nothing.
            /// </summary>
            private void SetAppearanceHolder(ref AppearanceHolder appearanceHolder, AppearanceHolder newHolder)
            {
                if (appearanceHolder != newHolder)
                {
                    if (null != appearanceHolder)
                    {
                        appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                    }

                    appearanceHolder = newHolder;
                    if (null != appearanceHolder)
                    {
                        appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                    }
                }
            }

            #endregion // SetAppearanceHolder

            #region ToolStyleToProgressStyle

            /// <summary>
            /// System shares the Continuous rendering. Default and any unmapped style return the
            /// out-of-range value -1, leaving the editor to treat it as an undefined style.
            /// </summary>
            private static ProgressBarStyle ToolStyleToProgressStyle(ProgressBarToolStyle toolStyle)
            {
                switch (toolStyle)
                {
                    case ProgressBarToolStyle.Continuous:
                    case ProgressBarToolStyle.System:
                        return ProgressBarStyle.Continuous; 
                    case ProgressBarToolStyle.Segmented:
                        return ProgressBarStyle.Segmented; 
                    case ProgressBarToolStyle.SegmentedPartial:
                        return ProgressBarStyle.SegmentedPartial; 
                }

                return (ProgressBarStyle)(-1);
            }

            #endregion // ToolStyleToProgressStyle

            #region OnSubObjectPropChanged

            protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
            {
                if ( null != this.owningTool )
                    this.owningTool.OnSubObjectPropChanged( propChange );
            }

            #endregion // OnSubObjectPropChanged
        }

        #endregion // Private Class ProgressBarToolExtraSharedProps
        
        #region Private Reference To SerializedProps

        // Holds the deserialized property values until the tool is initialized.
        private ProgressBarToolExtraSharedProps serializedProps = null;

        private ProgressBarToolExtraSharedProps SerializedProps
        {
            get
            {
                if ( null == this.serializedProps )
                    this.serializedProps = new ProgressBarToolExtraSharedProps( this );

                return this.serializedProps;
            }
        }

        #endregion // Private Reference To SerializedProps

        /// <summary>
        /// Overloaded constructor for ProgressBarTool class
        /// </summary>
        /// <param name="key">The unique key for the tool.</param>
        public ProgressBarTool(string key)
            : base(key)
        {
        }    

        #region Serialization Constructor And GetObjectData
            
        /// <summary>
        /// Values read here are kept in a separate holding object, because the shared props and the
        /// toolbars manager are not available until Initialize runs. Unknown entry names are
        /// ignored, and a missing entry keeps the default.
        /// </summary>
        protected ProgressBarTool( SerializationInfo info, StreamingContext context )
            : base( info, context )
        {
            SerializationInfoEnumerator enumerator = info.GetEnumerator( );
            while ( enumerator.MoveNext( ) )
			{
				SerializationEntry entry = enumerator.Current;

				switch ( entry.Name )
				{
					case "Maximum":
						this.SerializedProps.maximum = (int)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( int ), this.SerializedProps.maximum );
						break;

					case "Minimum":
                        this.SerializedProps.minimum = (int)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( int ), this.SerializedProps.minimum );
						break;

					case "Style":
						this.SerializedProps.style = (ProgressBarToolStyle)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( ProgressBarToolStyle ), this.SerializedProps.style );
						break;

					case "Value":
                        this.SerializedProps.toolValue = (int)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( int ), this.SerializedProps.toolValue );
						break;
					
                    case "ProgressFillAppearance":
						// The fallback is null, so an absent or unreadable holder leaves the
						// appearance unset rather than creating an empty one.
						this.SerializedProps.progressFillAppearanceHolder = (AppearanceHolder)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( AppearanceHolder ), null );
						break;
					
                    case "ProgressAppearance":
						this.SerializedProps.progressAppearanceHolder = (AppearanceHolder)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( AppearanceHolder ), null );
						break;
					
                    case "ProgressText":
                        this.SerializedProps.progressText = (string)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( string ), this.SerializedProps.progressText );
						break;
					
                    case "ProgressFormat":
                        this.SerializedProps.progressFormat = (string)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( string ), this.SerializedProps.progressFormat );
						break;

                    case "ProgressBorderStyle":
                        this.SerializedProps.progressBorderStyle = (UIElementBorderStyle)Shared.Serialization.Utils.DeserializeProperty( entry, typeof( UIElementBorderStyle ), this.SerializedProps.progressBorderStyle );
						break;
				}
			}
        }

        [ SecurityPermission(SecurityAction.Demand, SerializationFormatter=true) ] 
        protected override void GetObjectData( SerializationInfo info, StreamingContext context )
        {
            base.GetObjectData( info, context );

            // An entry is written only when its ShouldSerialize check passes, so default values
            // and non-root instances add nothing. The constructor then falls back to the defaults.
            if ( this.ShouldSerializeMinimum( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "Minimum", this.Minimum );

			if ( this.ShouldSerializeMaximum( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "Maximum", this.Maximum );
			
            if ( this.ShouldSerializeValue( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "Value", this.Value );

            if ( this.ShouldSerializeStyle( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "Style", this.Style );

            if ( this.ShouldSerializeProgressFillAppearance( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "ProgressFillAppearance", this.ExtraSharedProps.progressFillAppearanceHolder );

            if ( this.ShouldSerializeProgressAppearance( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "ProgressAppearance", this.ExtraSharedProps.progressAppearanceHolder );

            if ( this.ShouldSerializeProgressText( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "ProgressText", this.ProgressText );

            if ( this.ShouldSerializeProgressFormat( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "ProgressFormat", this.ProgressFormat );

            if ( this.ShouldSerializeProgressBorderStyle( ) )
                Shared.Serialization.Utils.SerializeProperty( info, "ProgressBorderStyle", this.ProgressBorderStyle );
        }

        internal protected override void Initialize( ToolsCollectionBase parentCollection )
        {
            base.Initialize( parentCollection );

            // Initialize the extra shared props from the serialized props if any.
            //
            if ( null != this.serializedProps ) 
            {
                this.ExtraSharedProps.minimum = this.serializedProps.minimum;
                this.ExtraSharedProps.maximum = this.serializedProps.maximum;
                this.ExtraSharedProps.style = this.serializedProps.style;
                this.ExtraSharedProps.toolValue = this.serializedProps.toolValue;
                // The appearance holders go through the property setters so the change handler is
                // hooked up. The plain fields are copied directly, with no change notification.
                this.ExtraSharedProps.ProgressFillAppearanceHolder = this.serializedProps.progressFillAppearanceHolder;
                this.ExtraSharedProps.ProgressAppearanceHolder = this.serializedProps.progressAppearanceHolder;
                this.ExtraSharedProps.progressFormat = this.serializedProps.progressFormat;
                this.ExtraSharedProps.progressText = this.serializedProps.progressText;
                this.ExtraSharedProps.progressBorderStyle = this.serializedProps.progressBorderStyle;
                // The holding object is dropped after copying, so this transfer happens only once
                // per deserialization. Later Initialize calls leave the live values alone.
                this.serializedProps = null;
            }
        }

        #endregion // Serialization Constructor And GetObjectData

        #region ProgressAppearance

        /// <summary>
        /// Returns or set the appearance applied to the progress area of the pogress bar.
        /// </summary>
        [ LocalizedCategory("LC_Appearance") ]
        [ LocalizedDescription("LD_ProgressBarTool_P_ProgressAppearance") ]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible) ]
        public AppearanceBase ProgressAppearance
        {
            get
            {
                return this.ExtraSharedProps.ProgressAppearance;
            }
            set
            {
                this.ExtraSharedProps.ProgressAppearance = value;
            }
        }

        /// <summary>
        /// Indicates if the progress area has an Appearance object
        /// </summary>
        [Browsable(false)]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden) ]
        public bool HasProgressAppearance
        {
            get
            {
                return this.ExtraSharedProps.HasProgressAppearance;
            }
        }

        // ShouldSerialize method for ProgressAppearance so that the code dom serializer
        // knows whether the property is localizable.
        //
        protected bool ShouldSerializeProgressAppearance()
        {
            // Only the root tool persists shared settings, so non-root instances never write
            // duplicates of them. The same rule holds for every ShouldSerialize method below.
            return this.IsRootTool && this.ExtraSharedProps.ShouldSerializeProgressAppearance( );
        }

        /// <summary>
		/// Resets <see cref="ProgressAppearance"/> to its default property values..
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetProgressAppearance( )
        {
            this.ExtraSharedProps.ResetProgressAppearance( );
        }

        #endregion // ProgressAppearance

        #region ProgressFillAppearance

        /// <summary>
        /// Returns or set the appearance applied to the filled portion of the pogress bar.
        /// </summary>
        [ LocalizedCategory("LC_Appearance") ]
        [ LocalizedDescription("LD_ProgressBarTool_P_ProgressFillAppearance") ]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible) ]
        public AppearanceBase ProgressFillAppearance
        {
            get
            {
                return this.ExtraSharedProps.ProgressFillAppearance;
            }
            set
            {
                this.ExtraSharedProps.ProgressFillAppearance = value;
            }
        }

        /// <summary>
        /// Indicates if the filled portion has an Appearance object.
        /// </summary>
        [Browsable(false)]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden) ]
        public bool HasProgressFillAppearance
        {
            get
            {
                return this.ExtraSharedProps.HasProgressFillAppearance;
            }
        }

        // ShouldSerialize method for ProgressFillAppearance so that the code dom serializer
        // knows whether the property is localizable.
        //
        protected bool ShouldSerializeProgressFillAppearance()
        {
            return this.IsRootTool && this.ExtraSharedProps.ShouldSerializeProgressFillAppearance( );
        }

        /// <summary>
		/// Resets <see cref="ProgressFillAppearance"/> to its default property values.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetProgressFillAppearance( )
        {
            this.ExtraSharedProps.ResetProgressFillAppearance( );
        }

        #endregion // ProgressFillAppearance

        #region Maximum

		/// <summary>
		/// Returns or sets the maximum bound for the <see cref="Value"/> displayed by the progress bar.
		/// </summary>
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_ProgressBarTool_P_Maximum") ]
        public int Maximum
        {
            get
            {
                return this.ExtraSharedProps.Maximum;
            }
            set
            {
                this.ExtraSharedProps.Maximum = value;
            }
        }

        /// <summary>
        /// Returns true if any aspect of the Maximum property should be serialized or persisted.
        /// </summary>
        /// <returns>True if the Maximum property should be serialized.</returns>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        protected bool ShouldSerializeMaximum()
        {
            if (this.IsRootTool && this.ExtraSharedProps.Maximum != ProgressBarToolExtraSharedProps.DefaultMaximum)
                return true;
            return false;
        }

		/// <summary>
		/// Resets <see cref="Maximum"/> to its default property values.
		/// </summary>
		/// <seealso cref="ShouldSerializeMaximum"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMaximum()
		{
			this.Maximum = ProgressBarToolExtraSharedProps.DefaultMaximum;
		}

        #endregion // Maximum

        #region Minimum

        /// <summary>
		/// Returns or sets the minimum bound for the <see cref="Value"/> displayed by the progress bar.
		/// </summary>
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_ProgressBarTool_P_Minimum") ]
        public int Minimum
        {
            get
            {
                return this.ExtraSharedProps.Minimum;
            }
            set
            {
                this.ExtraSharedProps.Minimum = value;
            }
        }

		/// <summary>
		/// Returns true if any aspect of the Minimum property should be serialized or persisted.
		/// </summary>
		/// <returns>True if the Minimum property should be serialized.</returns>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		protected bool ShouldSerializeMinimum()
		{
			if (this.IsRootTool && this.ExtraSharedProps.Minimum != ProgressBarToolExtraSharedProps.DefaultMinimum)
				return true;
			return false;
		}

		/// <summary>
		/// Resets <see cref="Minimum"/> to its default property values.
		/// </summary>
		/// <seealso cref="ShouldSerializeMinimum"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMinimum()
		{
			this.Minimum = ProgressBarToolExtraSharedProps.DefaultMinimum;
		}

        #endregion // Minimum

        #region ProgressFormat
		
        /// <summary>
        /// Returns or sets the string that will be used to format the display of the progress bar's value when it displays a percentage.
        /// </summary>
		[ Localizable(true) ]
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_ProgressBarTool_P_ProgressFormat") ]
        public string ProgressFormat
        {
            get
            {
                return this.ExtraSharedProps.ProgressFormat;
            }
            set
            {
                this.ExtraSharedProps.ProgressFormat = value;
            }
        }

        /// <summary>
        /// Returns true if any aspect of the ProgressFormat should be serialized or persisted.
        /// </summary>
        /// <returns>True if ProgressFormat should be serialized.</returns>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        protected bool ShouldSerializeProgressFormat()
        {
            if (this.IsRootTool && this.ExtraSharedProps.ProgressFormat != ProgressBarToolExtraSharedProps.DefaultProgressFormat)
                return true;
            return false;
        }

        /// <summary>
        /// Resets ProgressFormat to its default property values.
        /// </summary>
        /// <seealso cref="ShouldSerializeProgressFormat"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetProgressFormat()
        {
            this.ProgressFormat = ProgressBarToolExtraSharedProps.DefaultProgressFormat;
        }

        #endregion // ProgressFormat

        #region ProgressText
		
        /// <summary>
        /// Returns or sets the format string used by the progress editor to calculate the label string that will be displayed on the progress bar.
        /// </summary>
        /// <remarks>
		/// <para class="note"><b>Note</b> Valid format characters are ?, ^, %, #, :, \, l and m.  To produce the label string the value displayed in the PropertyGrid's ProgressText property is used as the EditMask and the Value to be displayed is used as the EditText.  The Escape character (\) can be used to escape any of the valid format characters. Note that ToString() on the Value is used to produce the EditText prior to it being applied to the EditMask.  The results is that in all cases, a Max and Min value will produce the same results (i.e. you cannot specify how many 0s to include for padding instead you merely specify the 0s to indicate that it is a required input character).</para> 
        /// <para class="body"><list type="definition"><item>
        /// <term>?</term><description>An optional character is expected.</description>
        /// </item>
        /// <item>
        /// <term>.</term><description>Reserved but currently does not afford any additional format results.</description>
        /// </item>
        /// <item>
		/// <term>,</term><description>Reserved but currently does not afford any additional format results.</description>
        /// </item>
        /// <item>
        /// <term>:</term><description>Reserved but currently does not afford any additional format results.</description>
        /// </item>
        /// <item>
        /// <term>/</term><description>Reserved but currently does not afford any additional format results.</description>
        /// </item>
        /// <item>
        /// <term>^</term><description>Indicates that the character that follows should be inserted here.</description>
        /// </item>
        /// <item>
		/// <term>%</term><description>The current progress percentage will be placed in this position using the progress precision setting indicated.</description>
        /// </item>
        /// <item>
        /// <term>#</term><description>Required numeral input character.  Literal text will not be displayed until user input interleaves it.</description>
        /// </item>
        /// <item>
        /// <term>&lt;</term><description>Uppercase mode - next character must be alphanumeric.</description>
        /// </item>
        /// <item>
        /// <term>\</term><description>Escapes the character that follows and treats it as a literal.</description>
        /// </item></list>
        /// </para>
        /// </remarks>
		[ TypeConverter(typeof(ProgressBarLabelTypeConverter)) ]
		[ Localizable(true) ]
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_ProgressBarTool_P_ProgressText") ]
        public string ProgressText
        {
            get
            {
                return this.ExtraSharedProps.ProgressText;
            }
            set
            {
                this.ExtraSharedProps.ProgressText = value;
            }
        }

        /// <summary>
        /// Returns true if any aspect of the ProgressText should be serialized or persisted.
        /// </summary>
        /// <returns>True if ProgressText should be serialized.</returns>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        protected bool ShouldSerializeProgressText()
        {
            if (this.IsRootTool && this.ExtraSharedProps.ProgressText != ProgressBarToolExtraSharedProps.DefaultProgressText)
                return true;
            return false;
        }

        /// <summary>
        /// Resets ProgressText to its default property values.
        /// </summary>
        /// <seealso cref="ShouldSerializeProgressText"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetProgressText()
        {
            this.ProgressText = ProgressBarToolExtraSharedProps.DefaultProgressText;
        }

        #endregion // ProgressText

        #region ProgressBorderStyle

		/// <summary>
		/// Returns or sets the style of border that will be displayed around the Progress portion of the Editor.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_ProgressBarTool_P_ProgressBorderStyle")]
        public UIElementBorderStyle ProgressBorderStyle
        {
            get { return this.ExtraSharedProps.ProgressBorderStyle; }
            set { this.ExtraSharedProps.ProgressBorderStyle = value; }
        }

		/// <summary>
		/// Returns true if any aspect of the ProgressBorderStyle property should be serialized or persisted.
		/// </summary>
		/// <returns>True if the ProgressBorderStyle property should be serialized.</returns>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		protected bool ShouldSerializeProgressBorderStyle()
		{
			if (this.IsRootTool && this.ExtraSharedProps.ProgressBorderStyle != ProgressBarToolExtraSharedProps.DefaultProgressBorderStyle)
				return true;
			return false;
		}

		/// <summary>
		/// Resets <see cref="ProgressBorderStyle"/> to its default property values.
		/// </summary>
		/// <seealso cref="ShouldSerializeProgressBorderStyle"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetProgressBorderStyle()
		{
			this.ProgressBorderStyle = ProgressBarToolExtraSharedProps.DefaultProgressBorderStyle;
		}

        #endregion // ProgressBorderStyle

        #region Style

        /// <summary>
        /// Determines how the progress regions will be displayed. The default is <see cref="ProgressBarToolStyle.Default"/>.
        /// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_ProgressBarTool_P_Style") ]
        public ProgressBarToolStyle Style
        {
            get
            {
                return this.ExtraSharedProps.Style;
            }
            set
            {
                this.ExtraSharedProps.Style = value;
            }
        }

        /// <summary>
        /// Returns true if any aspect of the Style property should be serialized or persisted.
        /// </summary>
        /// <returns>True if Style should be serialized.</returns>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        protected bool ShouldSerializeStyle()
        {
            if (this.IsRootTool && this.ExtraSharedProps.Style != ProgressBarToolExtraSharedProps.DefaultStyle)
                return true;
            return false;
        }

        /// <summary>
        /// Resets Style to its default property values.
        /// </summary>
        /// <seealso cref="ShouldSerializeStyle"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetStyle()
        {
            this.Style = ProgressBarToolExtraSharedProps.DefaultStyle;
        }

        #endregion // Style

        #region Value

		/// <summary>
		/// Returns or sets the progress bar's current value.
		/// </summary>
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_ProgressBarTool_P_Value") ]
        public int Value
        {
            get
            {
                // While in edit mode the editor holds the live value, except while it is still
                // entering edit mode, when the stored value is used instead. An invalid editor
                // value reads as Minimum rather than throwing on the cast.
                if ( this.IsInEditMode && !this.Editor.IsEnteringEditMode )
                    return this.Editor.IsValid ? (int)this.Editor.Value : this.Minimum;
                else
                    return this.ExtraSharedProps.Value;
            }
            set
            {
                if (this.ExtraSharedProps.Value != value)
                {
                    if (this.IsInEditMode)
                        this.Editor.Value = value;

                    // The editor is updated before the stored value changes, so the
                    // ToolValueChanged event raised by SetValue fires after the editor already
                    // shows the new value.
                    this.ExtraSharedProps.SetValue( value, this );

                    // Dirty the child elements of the UIElements of all the tool instances.
                    //
                    if ( null != this.SharedProps )
                    {
                        // Every instance of this tool shares the same value, so each instance's
                        // element is dirtied to make it repaint, not just this one.
                        foreach ( ToolBase tool in this.SharedProps.ToolInstances )
                        {
							UIElement element = tool.UIElement;

							if ( null != element )
								element.DirtyChildElements( );
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns true if any aspect of the Value property shouldbe serialized or persisted.
        /// </summary>
        /// <returns>True if the Value should be serialized or persisted.</returns>
        protected  bool ShouldSerializeValue()
        {
            return this.IsRootTool && this.ExtraSharedProps.ShouldSerializeValue();
        }

		/// <summary>
		/// Resets <see cref="Value"/> to its default property values.
		/// </summary>
		/// <seealso cref="ShouldSerializeValue"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetValue()
		{
			// This resets to 0 even when Minimum is not 0, unlike Reset, which uses Minimum.
			this.Value = 0;
		}

		#endregion // Value

        #region CanActivate

		/// <summary>
		/// Returns whether the tool can be activated. Always false for this tool.
		/// </summary>
		[Browsable( false )]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden) ]
		public override bool CanActivate
		{
			get
			{
				// This tool only shows progress, so it never takes activation or focus.
				return false;
			}
		}
        
		#endregion // CanActivate

		#region Extras

        /// <summary>
        /// Returns the total count of shared property extension objects that are needed by the derived tool.
        /// </summary>
        [Browsable(false)]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden) ]
        protected override int ExtraSharedPropsCount { get { return base.ExtraSharedPropsCount + 1; } }

        /// <summary>
        /// Returns an instance of the ExtraSharedProps class in the derived tool
        /// </summary>
        private ProgressBarToolExtraSharedProps ExtraSharedProps
        {
            get
            {
                // The slot index is the base class's count, so this tool's extra props sit in the
                // one slot it adds on top of ExtraSharedPropsCount.
                if (this.GetExtraSharedProps(base.ExtraSharedPropsCount) == null)
                {
                    ProgressBarToolExtraSharedProps extraSharedProps;

                    // If the shared props object has a rootTool return its extraShared props
                    // Otherwise create and return a new one
                    if (this.SharedProps.RootTool != null)
                        extraSharedProps = new ProgressBarToolExtraSharedProps(this.SharedProps.RootTool as ProgressBarTool);
                    else
                        extraSharedProps = new ProgressBarToolExtraSharedProps(this);

                    extraSharedProps.SubObjectPropChanged += this.SubObjectPropChangeHandler;

                    this.SetExtraSharedProps(extraSharedProps, base.ExtraSharedPropsCount);
                }

                return (ProgressBarToolExtraSharedProps)this.GetExtraSharedProps(base.ExtraSharedPropsCount);
            }
        }
		
        #endregion // Extras

        #region DefaultAccessibleRole

        protected override System.Windows.Forms.AccessibleRole DefaultAccessibleRole
        {
            get
            {
                return System.Windows.Forms.AccessibleRole.ProgressBar;
            }
        }

        #endregion // DefaultAccessibleRole

        #region Implemetation of abstract properties

        #region DefaultSize

		/// <summary>
		/// Gets the default size of this tool instance
		/// </summary>
		[Browsable( false )]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden) ]
		public override Size DefaultSize
		{
			get
			{
				// The default width is 90, with the shared default tool height.
				return new Size( DEFAULT_PROGRESS_WIDTH, DEFAULT_TOOL_HEIGHT );
			}
		}
        
        #endregion //DefaultSize

        #region Editor
        /// <summary>
        /// Returns the EmbeeableEditorBase object associated with the tool.
        /// </summary>
        protected internal override EmbeddableEditorBase Editor
        {
            get
            {
                return this.ExtraSharedProps.Editor;
            }
        }

        #endregion  //Editor

		#region EditType

		/// <summary>
		/// The edit value is an int, matching the cast in the EditValue setter.
		/// </summary>
		protected internal override System.Type EditType { get { return typeof(int); } }

		#endregion // EditType

		#region EditValue

		protected internal override object EditValue
		{
			get
			{
				return this.Value;
			}
			set
			{
				// The cast throws if the value is not a boxed int.
				this.Value = (int)value;
			}
		}

		#endregion // EditValue

		#endregion //Implemetation of abstract properties
		
		#region Overrides

		#region DefaultAction

		/// <summary>
		/// Returns the default action
		/// </summary>
		protected override string DefaultAction { get { return null; } }

		#endregion DefaultAction

        #region CanEditorDisplayVertical

        protected override bool CanEditorDisplayVertical
        {
            get
            {
                // Progress can draw vertically, so the editor stays shown on vertical toolbars.
                return true;
            }
        }

        #endregion // CanEditorDisplayVertical

		#region OnResolveAppearance

        internal override void InitializeEditAreaAppearance( ref ToolBase.ResolveAppearancePhaseInfo phaseInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
        {
            // Merge in the progress appearance when the resolution order uses the control's settings.
            //
            if ( phaseInfo.ResolutionOrder.UseControlInfo 
                && null != this.ExtraSharedProps.progressAppearanceHolder 
                && this.ExtraSharedProps.progressAppearanceHolder.HasAppearance )
            {
                this.ExtraSharedProps.progressAppearanceHolder.Appearance.MergeData( ref appearance, ref requestedProps );
            }

            base.InitializeEditAreaAppearance( ref phaseInfo, ref appearance, ref requestedProps );
        }

        internal override void ResolveAppearancePhaseDefaults(ref ToolBase.ResolveAppearancePhaseInfo phaseInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
			if ( phaseInfo.Phase == AppearanceResolutionPhase.Final )
			{
				// Resolve the themed element alpha based on the style.
				//
				if ( 0x80000000L == ( 0x80000000L & (long)requestedProps ) )
				{
					if ( ProgressBarToolStyle.Default == this.Style || 
						ProgressBarToolStyle.System == this.Style )
					{
						appearance.ThemedElementAlpha = Alpha.Opaque;
					}
					else
					{
						appearance.ThemedElementAlpha = Alpha.Transparent;
					}	
				}
			}
			else if ( ToolBase.AppearanceResolutionPhase.Initial == phaseInfo.Phase )
			{
				// Text is centred only for the edit area, and only when alignment was requested
				// and nothing earlier set it. The flag is then cleared so later phases do not
				// override it.
				if ( phaseInfo.EditArea 
					&& 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) 
					&& !appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
				{
					appearance.TextHAlign = HAlign.Center;

					requestedProps &= ~AppearancePropFlags.TextHAlign;
				}
			}

            base.ResolveAppearancePhaseDefaults(ref phaseInfo, ref appearance, ref requestedProps);
        }
		

		#endregion // OnResolveAppearance

        #region OnSubObjectPropChanged

        /// <summary>
        /// Called when a property of one of the sub-objects has changed without a corresponding Set.
        /// </summary>
        protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
        {
            // The fill appearance is checked first; a change matching either holder is reported
            // under its own property id and does not reach the base handler.
            if ( this.HasProgressFillAppearance && propChange.Source == this.ExtraSharedProps.progressFillAppearanceHolder.RootAppearance )
            {
                this.NotifyPropChange( PropertyIds.ProgressFillAppearance, propChange );
                return;
            }
            else if ( this.HasProgressAppearance && propChange.Source == this.ExtraSharedProps.progressAppearanceHolder.RootAppearance )
            {
                this.NotifyPropChange( PropertyIds.ProgressAppearance, propChange );
                return;
            }

            base.OnSubObjectPropChanged( propChange );
        }

        #endregion // OnSubObjectPropChanged

        #region ResolveEditorAppearance

        internal protected override bool ResolveEditorAppearance(ref AppearanceData appearance,
            ref AppearancePropFlags requestedProps, EmbeddableEditorArea area,
            bool hotTracking, string customArea)
        {
			switch ( area )
			{
				case EmbeddableEditorArea.Item:
					this.ResolveAppearance( true, ref appearance, ref requestedProps, this.IsActiveTool, false );
					return true;

				case EmbeddableEditorArea.Header:
                    // Use ProgressFillAppearance property to resolve the fill appearance of the
                    // progress area.
                    // 
                    if ( this.ExtraSharedProps.HasProgressFillAppearance
                        && StyleUtils.GetResolutionOrder( this.ToolbarsManagerInControl ).UseControlInfo )
                    {
                        this.ExtraSharedProps.progressFillAppearanceHolder.Appearance.MergeData(ref appearance, ref requestedProps);
                    }

                    return true;
			}

            return base.ResolveEditorAppearance( ref appearance, ref requestedProps, area, hotTracking, customArea );
        }

		#endregion // ResolveEditorAppearance

        #region UIRoleForEditArea
        
        public override Infragistics.Win.AppStyling.UIRole UIRoleForEditArea
        {
            get
            {
                return StyleUtils.GetRole( this.ToolbarsManagerInControl, StyleUtils.Role.ToolbarEditAreaProgressBar );
            }
        }

        #endregion // UIRoleForEditArea

        #region UIRoleOnMenus

        public override Infragistics.Win.AppStyling.UIRole UIRoleOnMenus
        {
            get
            {
                return StyleUtils.GetRole(this.ToolbarsManagerInControl, StyleUtils.Role.MenuItemProgressBar);
            }
        }

        #endregion // UIRoleOnMenus

        #region UIRoleOnToolbars

        public override Infragistics.Win.AppStyling.UIRole UIRoleOnToolbars
        {
            get
            {
                // A separate role is used for each orientation, so styling can differ between
                // horizontal and vertical bars.
                return StyleUtils.GetRole(this.ToolbarsManagerInControl, this.IsVertical ? StyleUtils.Role.ToolbarItemProgressBarVertical : StyleUtils.Role.ToolbarItemProgressBar);
            }
        }

        #endregion // UIRoleOnToolbars

        #region Reset

        public override void Reset( )
        {
            if ( this.IsRootTool )
            {
                // Only the root tool owns the shared settings, so non-root instances leave them
                // untouched and only run the base reset.
                this.ResetMinimum( );
                this.ResetMaximum( );
                // Value is set to the already-reset Minimum, which is the default 0, and not
                // through ResetValue. This order means Minimum must be reset before it is read
                // here.
                this.Value = this.Minimum;
                this.ResetStyle( );

                this.ResetProgressFillAppearance( );
                this.ResetProgressAppearance( );
                this.ResetProgressFormat( );
                this.ResetProgressText( );
                this.ResetProgressBorderStyle( );
            }

            base.Reset( );
        }

        #endregion // Reset

        #region InitializeFrom

        /// <summary>
        /// Initializes this instance of the tool by copying property values from another instance.
        /// </summary>
        /// <param name="sourceTool">Reference to the source tool whose property values are copied.</param>
        /// <param name="cloneNewInstance">True if 'sourceTool' is being cloned (as opposed to just instance is being created) or false otherwise.</param>
        protected internal override void InitializeFrom( ToolBase sourceTool, bool cloneNewInstance )
        {
            base.InitializeFrom( sourceTool, cloneNewInstance );

            ProgressBarTool sourceProgressBarTool = sourceTool as ProgressBarTool;
            // Only a non-clone copy takes these values; when cloneNewInstance is true the base
            // call alone runs and this block is skipped. The field writes go straight to the
            // backing fields, so no change notification or VerifyCanBeModified check happens here.
            if ( !cloneNewInstance && null != sourceProgressBarTool && !cloneNewInstance )
            {
                this.ExtraSharedProps.minimum = sourceProgressBarTool.ExtraSharedProps.minimum;
                this.ExtraSharedProps.maximum = sourceProgressBarTool.ExtraSharedProps.maximum;
                this.ExtraSharedProps.style = sourceProgressBarTool.ExtraSharedProps.style;
                this.ExtraSharedProps.toolValue = sourceProgressBarTool.ExtraSharedProps.toolValue;
                this.ExtraSharedProps.progressFormat = sourceProgressBarTool.ExtraSharedProps.progressFormat;
                this.ExtraSharedProps.progressText = sourceProgressBarTool.ExtraSharedProps.progressText;
                this.ExtraSharedProps.progressBorderStyle = sourceProgressBarTool.ExtraSharedProps.progressBorderStyle;
                
                // Clone the appearance holders so that the instances don't end up sharing
                // the same progress appearances.
                //
                if ( null != sourceProgressBarTool.ExtraSharedProps.progressFillAppearanceHolder )
                    this.ExtraSharedProps.progressFillAppearanceHolder = sourceProgressBarTool.ExtraSharedProps.progressFillAppearanceHolder.Clone( );

                if ( null != sourceProgressBarTool.ExtraSharedProps.progressAppearanceHolder )
                    this.ExtraSharedProps.progressAppearanceHolder = sourceProgressBarTool.ExtraSharedProps.progressAppearanceHolder.Clone( );
            }
        }

        #endregion // InitializeFrom

        #region MinimumEditorExtent

        protected override int MinimumEditorExtent
        {
            get
            {
                // The editor area is never narrower than 50.
                return 50;
            }
        }

        #endregion // MinimumEditorExtent

		#endregion // Overrides

    }
}
