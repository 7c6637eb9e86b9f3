using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Reflection;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinToolbars
{
	#region MaskedEditToolBase

	/// <summary>
	/// MaskedEditToolBase derives from TextEditorToolBase and renders as a masked 
	/// editor whose input can be restricted using a mask.
	/// </summary>
	[ Serializable( ) ]
	public abstract class MaskedEditToolBase : TextEditorToolBase, IEditType
	{
		/// <summary>
		/// Holds the mask settings, the value and the editor that are shared by all instances of
		/// one tool. Every setter checks that the tool can be modified, then notifies with a
		/// property change.
		/// </summary>
		private class MaskedEditToolBaseExtraSharedProps : SubObjectBase
		{
			#region Private Vars

			/// <summary>
			/// These start values match the default constants below. The ShouldSerialize methods
			/// compare against those constants, so the two must change together.
			/// </summary>
			internal Infragistics.Win.UltraWinMaskedEdit.MaskMode maskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeBoth;
			internal Infragistics.Win.UltraWinMaskedEdit.MaskMode maskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
			internal string											  maskInput;																																											
			internal char											  promptChar = '_';									
            internal SpinButtonDisplayStyle spinButtonDisplayStyle = SpinButtonDisplayStyle.None;
			internal object												toolValue;

			/// <summary>
			/// Created lazily on first use, and owned by this object.
			/// </summary>
			private EditorWithMask										editor;

			private MaskedEditToolBase		owningTool;

			#endregion Private Vars

			#region Constants

			internal const Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDisplayModeDefault = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeBoth;
			internal const Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskClipModeDefault = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            internal const SpinButtonDisplayStyle SpinButtonDisplayStyleDefault = SpinButtonDisplayStyle.None;
			internal const char PromptCharDefault = '_';

			#endregion Constants
			
			#region Constructor
			
			internal MaskedEditToolBaseExtraSharedProps( MaskedEditToolBase owningTool )
			{
				this.owningTool = owningTool;
				// Starts at the owner's default, so ShouldSerializeValue reports false until the
				// value is changed.
				this.toolValue = owningTool.DefaultValue;
			}
			
			#endregion Constructor

			#region Properties

			#region Private Properties

			#region Editor

			public EditorWithMask Editor
			{
				get
				{
					if ( this.editor == null )
					{
						// A derived tool can supply the editor. The editor is then set up once,
						// right after it is created.
						this.editor = this.owningTool.CreateEditor( );
						this.owningTool.OnEditorCreated( this.editor );
					}
					return this.editor;
				}
			}

			#endregion Editor
		
			#region MaskInput

			internal string MaskInput
			{
				get
				{
					return this.maskInput;
				}
				set
				{
					// Assigning the same mask does nothing: it skips both the modify check and the
					// notification.
					if ( this.maskInput != value )
					{
						this.owningTool.VerifyCanBeModified( );

						this.maskInput = value;

						this.owningTool.CallNotifyPropChange( PropertyIds.MaskInput );
					}
				}
			}

			#endregion MaskInput
		
			#region MaskDisplayMode

			internal Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDisplayMode
			{
				get
				{
					return this.maskDisplayMode;
				}
				set
				{
					if ( this.maskDisplayMode != value )
					{
						// Undefined enum values are rejected before the modify check, so an
						// invalid value throws InvalidEnumArgumentException even when the tool
						// cannot be modified.
						if ( false == Enum.IsDefined(typeof(Infragistics.Win.UltraWinMaskedEdit.MaskMode), value) )
							throw new InvalidEnumArgumentException("value", (int)value, typeof(Infragistics.Win.UltraWinMaskedEdit.MaskMode));

						this.owningTool.VerifyCanBeModified();

						this.maskDisplayMode = value;

						this.owningTool.CallNotifyPropChange(PropertyIds.MaskDisplayMode);
					}
				}
			}

			#endregion MaskDisplayMode
		
			#region MaskClipMode

			internal Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskClipMode
			{
				get
				{
					return this.maskClipMode;
				}
				set
				{
					if ( this.maskClipMode != value )
					{
						if ( false == Enum.IsDefined(typeof(Infragistics.Win.UltraWinMaskedEdit.MaskMode), value) )
							throw new InvalidEnumArgumentException("value", (int)value, typeof(Infragistics.Win.UltraWinMaskedEdit.MaskMode));

						this.owningTool.VerifyCanBeModified();

						this.maskClipMode = value;

						this.owningTool.CallNotifyPropChange(PropertyIds.MaskClipMode);
					}
				}
			}

			#endregion MaskClipMode
		

			#region PromptChar
			
			internal char PromptChar
			{
				get
				{
					return this.promptChar;
				}
				set
				{
					if ( this.promptChar != value )
					{
						// The modify check runs before the null-character mapping and the validity
						// check. The equality test uses the raw value, so assigning '\0' while the
						// prompt is already a space still gets this far.
						this.owningTool.VerifyCanBeModified();

						// A null character resolves to a space
						//
						if (value == '\x0000')
						{
							value = ' ';
						}

						if ( !EditorWithMask.IsValidPromptChar( value ) )
						{
							// The message passed here is a resource key, not user-facing text.
							throw new ArgumentException( "LE_Exception_1" );
						}

						this.promptChar = value;

						this.owningTool.CallNotifyPropChange( PropertyIds.PromptChar );
					}
				}
			}

			#endregion PromptChar

			#region SpinButtonDisplayStyle

			internal SpinButtonDisplayStyle SpinButtonDisplayStyle
			{
				get
				{
					return this.spinButtonDisplayStyle;
				}
				set
				{
					if ( this.spinButtonDisplayStyle != value )
					{
						if ( false == Enum.IsDefined(typeof(SpinButtonDisplayStyle), value) )
							throw new InvalidEnumArgumentException("value", (int)value, typeof(SpinButtonDisplayStyle));

						this.owningTool.VerifyCanBeModified();

						this.spinButtonDisplayStyle = value;
	
						// Only an editor that already exists is updated. An editor created later
						// picks up the style in OnEditorCreated.
						if ( null != this.editor )
							this.editor.SpinButtonDisplayStyle = value;
								
						this.owningTool.CallNotifyPropChange(PropertyIds.SpinButtonDisplayStyle);
					}
				}
			}

			#endregion SpinButtonDisplayStyle
		
			#endregion Private Properties

			#region Internal Properties

			#region Value
		
			internal object Value
			{
				get
				{
					return this.toolValue;
				}
			}

			#endregion Value

			#endregion Internal Properties
			
			#endregion Properties

			#region Methods

			#region Internal Methods

			#region SetValue

			/// <summary>
			/// The tool passed in becomes the event argument. This can be an instance tool, while
			/// owningTool may be the root tool.
			/// </summary>
			internal void SetValue( object value, MaskedEditToolBase tool )
			{
				if ( false == object.Equals(value, this.toolValue) )
				{
					this.owningTool.VerifyCanBeModified( );

					this.toolValue = value;

					// The value is stored even when there is no manager. Only the ToolValueChanged
					// event is skipped in that case.
					if ( null != this.owningTool.ToolbarsManager )
					{
						this.owningTool.ToolbarsManager.FireEvent( ToolbarEventIds.ToolValueChanged, new ToolEventArgs(tool) );
					}
				}
			}

			#endregion SetValue

			#region ShouldSerializeValue

			internal bool ShouldSerializeValue( )
			{
				// The value is written only when it is non-null, its runtime type is serializable,
				// and it differs from the default. This keeps the formatter from getting an object
				// it cannot serialize.
				return this.toolValue != null && toolValue.GetType().IsSerializable && false == object.Equals( this.toolValue, this.owningTool.DefaultValue ); 
			}

			#endregion ShouldSerializeValue
			
			#endregion Internal Methods

			#endregion Methods
		}

		/// <summary>
		/// A staging area filled during deserialization, before the tool joins a collection.
		/// Initialize copies it into the shared properties and then releases it.
		/// </summary>
		private MaskedEditToolBaseExtraSharedProps serializedProps;
		
		#region Constructor
		
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="key">The key for the MaskedEditTool</param>
		public MaskedEditToolBase( string key ) : 
			base ( key )
		{
		}

		/// <summary>
		/// Used for deserialization.
		/// </summary>
		protected MaskedEditToolBase( SerializationInfo info, StreamingContext context ) :
			base ( info, context )
		{
			// Only recognised names are read. Unknown entries are skipped, and any property
			// without an entry keeps its default.
			foreach ( SerializationEntry entry in info )
			{
				switch( entry.Name )
				{
					case "MaskClipMode":					this.SerializedProps.maskClipMode = (Infragistics.Win.UltraWinMaskedEdit.MaskMode)Utils.DeserializeProperty(entry, typeof(Infragistics.Win.UltraWinMaskedEdit.MaskMode), this.SerializedProps.maskClipMode); 
						break;
					case "MaskDisplayMode":					this.SerializedProps.maskDisplayMode = (Infragistics.Win.UltraWinMaskedEdit.MaskMode)Utils.DeserializeProperty(entry, typeof(Infragistics.Win.UltraWinMaskedEdit.MaskMode), this.SerializedProps.maskDisplayMode); 
						break;
					case "MaskInput":						this.SerializedProps.maskInput = (string)Utils.DeserializeProperty(entry, typeof(string), this.SerializedProps.maskInput); 
						break;
					case "PromptChar":						this.SerializedProps.promptChar = (char)Utils.DeserializeProperty(entry, typeof(char), this.SerializedProps.promptChar); 
						break;
					case "SpinButtonDisplayStyle":			this.SerializedProps.spinButtonDisplayStyle = (SpinButtonDisplayStyle)Utils.DeserializeProperty(entry, typeof(SpinButtonDisplayStyle), this.SerializedProps.spinButtonDisplayStyle); 
						break;
					// The value is stored directly, which skips the modify check and the change
					// event that SetValue would raise.
					case "Value":							this.SerializedProps.toolValue = Utils.DeserializeObjectProperty( entry ); 
						break;
				}
			}
		}
		
		#endregion Constructor

		#region Properties

			#region Public Properties

				#region CurrentEditText

		/// <summary>
		/// Gets the current text displayed within the tool's editor.
		/// </summary>
		[ Browsable( false ) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public string CurrentEditText
		{
			get
			{
				return this.Editor.CurrentEditText;
			}
		}
				#endregion CurrentEditText

				#region MaskInput

		/// <summary>
		/// Used to define a "template" for entering data into the control. It's made up of 
		/// mask character indicators and literals. For example, "nnn-nnn-nnnn" is a mask for 
		/// entering a U.S. phone number.
		/// </summary>
		[ LocalizedDescription("LD_MaskedEditToolBase_P_MaskInput") ]
		[ LocalizedCategory( "LC_Behavior" ) ]
		[ Editor( typeof(MaskUITypeEditor), typeof(UITypeEditor) ) ]		
		[ TypeConverter( typeof(MaskTypeConverter) ) ]
		[ Localizable( true ) ]
		public string MaskInput
		{
			get
			{
				return this.ExtraSharedProps.MaskInput;
			}
			set 
			{
				this.ExtraSharedProps.MaskInput = value;
			}
		}

				#endregion MaskInput

				#region MaskInputResolved
				/// <summary>
				/// Gets the resolved MaskInput property value.
				/// </summary>
				/// <remarks>
				/// <p class="body">If the MaskInput property value is a non-empty string, MaskInputResolved will return the MaskInput value.  
				/// However, if the MaskInput property is null or an empty string, MaskInputResolved will return the default mask.
				/// </p>
				/// </remarks>
				[Browsable( false )]
				[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
				public string MaskInputResolved
				{
					get
					{	
						if (this.MaskInput != null && this.MaskInput.Length != 0)
							return this.MaskInput;
						else
							return this.DefaultMask;
					}
				}
				#endregion MaskInputResolved

				#region MaskDisplayMode

		/// <summary>
		/// Determines which characters are used in the display when the control loses input focus.
		/// </summary>
		[ LocalizedDescription("LD_MaskedEditToolBase_P_MaskDisplayMode") ]
		[ LocalizedCategory( "LC_Behavior" ) ]
		[ Localizable( true ) ]
		public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDisplayMode
		{
			get
			{
				return this.ExtraSharedProps.MaskDisplayMode;
			}
			set 
			{
				this.ExtraSharedProps.MaskDisplayMode = value;
			}
		}

				#endregion MaskDisplayMode

				#region MaskClipMode

		/// <summary>
		/// When <see cref="MaskDisplayMode"/>=IncludeLiterals or IncludeBoth, determines which 
		/// characters are returned by the <see cref="Value"/> property.
		/// </summary>
		[ LocalizedDescription("LD_MaskedEditToolBase_P_MaskClipMode") ]
		[ LocalizedCategory( "LC_Behavior" ) ]
		[ Localizable( true ) ]
		public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskClipMode
		{
			get
			{
				return this.ExtraSharedProps.MaskClipMode;
			}
			set 
			{
				this.ExtraSharedProps.MaskClipMode = value;
			}
		}

				#endregion MaskClipMode		

				#region SpinButtonDisplayStyle

		/// <summary>
		/// Returns or sets a value that specifies whether the spin buttons allows the values 
		/// to wrap (continue) from highest to lowest value and vice versa, or boundary check, 
		/// which causes the control to stop increasing the values to the last valid value and 
		/// likewise for the decreasing value.
		/// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LD_MaskedEditToolBase_P_SpinButtonDisplayStyle")]
        [Localizable(true)]
        public SpinButtonDisplayStyle SpinButtonDisplayStyle
        {
            get
            {
                return this.ExtraSharedProps.SpinButtonDisplayStyle;
            }
            set
            {
                this.ExtraSharedProps.SpinButtonDisplayStyle = value;
            }
        }

				#endregion SpinButtonDisplayStyle

				#region PromptChar

		/// <summary>
		/// The character used for prompting the user to enter input.
		/// </summary>
		[ LocalizedDescription("LD_MaskedEditToolBase_P_PromptChar") ]
		[ LocalizedCategory( "LC_Behavior" ) ]
        [ Localizable( true ) ]
		public char PromptChar
		{
			get
			{
				return this.ExtraSharedProps.PromptChar;
			}
			set
			{
				ExtraSharedProps.PromptChar = value;
			}
		}

				#endregion PromptChar	
			
				#region Value

		/// <summary>
		/// Userful for persisting and setting the MaskedEdit's value at design-time.
		/// </summary>
		[ Browsable( false ) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public object Value
		{
			get
			{
				// If an editor is active and valid then get this value from it.
				if ( this.IsInEditMode && false == this.Editor.IsEnteringEditMode && this.Editor.IsValid )
				{
					// Check the valid state of the editor.
					//
					if ( this.Editor.IsValid )
						return this.Editor.Value;

					// If the editor is not valid return null
					//
					return null;
				}

				// Otherwise, use the shared value.
				return ExtraSharedProps.Value;
			}
			set
			{
				// If still in edit mode, set the editor's value as well.
				if ( this.IsInEditMode )
				{
					if ( false == this.Editor.IsValid || false == object.Equals( value, this.Editor.Value ) )
						this.Editor.Value = value;
				}

				// If the value is different, set it and notify all the instances.
				if ( false == object.Equals( this.ExtraSharedProps.Value, value ) )
				{
					this.ExtraSharedProps.SetValue( value, this );

					// Have the shared tool notify all of its instances so they repaint.
					//
					if ( this.SharedProps != null )
					{
						// Every instance of the shared tool is marked dirty so it redraws with the
						// new value.
						foreach(ToolBase instance in this.SharedProps.ToolInstances)
						{
							UIElement instanceUIElement = instance.UIElement;

							if ( null != instanceUIElement )
								instanceUIElement.DirtyChildElements();
						}
					}
				}
			}
		}

				#endregion Value
		#endregion Public Properties
	
			#region Private Properties

				#region SerializedProps

		/// <summary>
		/// Created on first access. The deserialization constructor uses this property before any
		/// shared properties exist.
		/// </summary>
		private MaskedEditToolBaseExtraSharedProps SerializedProps
		{
			get
			{
				if ( serializedProps == null )
					serializedProps = new MaskedEditToolBaseExtraSharedProps( this );

				return serializedProps;
			}
		}

				#endregion SerializedProps	
			
			#endregion Private Properties

		#endregion Properties

		#region Methods

			#region Public Methods

				#region ResetMaskClipMode

		/// <summary>
		/// Resets the MaskClipMode to its default value.
		/// </summary>
		/// <remarks>
		/// <p class="body">The ResetMaskClipMode method sets the MaskClipMode property back to its default value.
		/// When querying the IsResetXXXAvailable methods, XXX is the propety name, such as IsResetMaskClipModeAvailable.
		/// </p>
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetMaskClipMode( )
		{
			this.MaskClipMode = MaskedEditToolBaseExtraSharedProps.MaskClipModeDefault;
		}

				#endregion ResetMaskClipMode

				#region ResetMaskInput

		/// <summary>
		/// Resets the MaskInput to its default value.
		/// </summary>
		/// <remarks>
		/// <p class="body">The ResetMaskInput method sets the MaskInput property back to its default value.
		/// When querying the IsResetXXXAvailable methods, XXX is the propety name, such as IsResetMaskInputAvailable.
		/// </p>
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetMaskInput()
		{
			// Clearing to null makes MaskInputResolved fall back to DefaultMask.
			this.MaskInput = null; 
		}

				#endregion ResetMaskInput

				#region ResetMaskDisplayMode

		/// <summary>
		/// Resets the MaskDisplayMode to its default value.
		/// </summary>
		/// <remarks>
		/// <p class="body">The ResetMaskDisplayMode method sets the MaskDisplayMode property back to its default value.
		/// When querying the IsResetXXXAvailable methods, XXX is the propety name, such as IsResetMaskDisplayModeAvailable.
		/// </p>
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetMaskDisplayMode( )
		{
			this.MaskDisplayMode = MaskedEditToolBaseExtraSharedProps.MaskDisplayModeDefault;
		}

				#endregion ResetMaskDisplayMode

				#region ResetPromptChar

		/// <summary>
		/// Resets the PromptChar to its default value.
		/// </summary>
		/// <remarks>
		/// <p class="body">The ResetPromptChar method sets the PromptChar property back to its default value.
		/// When querying the IsResetXXXAvailable methods, XXX is the propety name, such as IsResetPromptCharAvailable.
		/// </p>
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetPromptChar( )
		{ 
			this.PromptChar = MaskedEditToolBaseExtraSharedProps.PromptCharDefault;
		}

				#endregion ResetPromptChar

				#region ResetSpinButtonDisplayStyle

		/// <summary>
		/// Resets the SpinButtonDisplayStyle to its default value.
		/// </summary>
		/// <remarks>
		/// <p class="body">The ResetSpinButtonDisplayStyle method sets the SpinButtonDisplayStyle property back to its default value.
		/// When querying the IsResetXXXAvailable methods, XXX is the propety name, such as IsResetSpinButtonDisplayStyleAvailable.
		/// </p>
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetSpinButtonDisplayStyle( )
		{
            this.SpinButtonDisplayStyle = MaskedEditToolBaseExtraSharedProps.SpinButtonDisplayStyleDefault;
		}

				#endregion ResetSpinButtonDisplayStyle

			#endregion Public Methods

			#region Protected Methods

				#region CreateEditor

		/// <summary>
		/// Used to create the editor that will be used within the tool.
		/// </summary>
		/// <remarks>
		/// <p class="body">In most cases this method doesn't need to be overridden, however if 
		/// a custom editor that derives from EditorWithMask needs to be used then the CreateEditor 
		/// method can be overridden to return a custom editor instance.</p>
		/// </remarks>
		protected virtual EditorWithMask CreateEditor( )
		{
			return new EditorWithMask();
		}

				#endregion CreateEditor

				#region GetObjectData

		/// <summary>
		/// Used for serialization.
		/// </summary>
		[SecurityPermission(SecurityAction.Demand, SerializationFormatter=true)]
		protected override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData (info,context);

			if ( this.ShouldSerializeMaskClipMode( ) )
				Utils.SerializeProperty( info, "MaskClipMode", this.MaskClipMode );

			if ( this.ShouldSerializeMaskDisplayMode( ) )
				Utils.SerializeProperty( info, "MaskDisplayMode", this.MaskDisplayMode );

			if ( this.ShouldSerializeMaskInput( ) )
				Utils.SerializeProperty( info, "MaskInput", this.MaskInput );

			if ( this.ShouldSerializePromptChar( ) )
				Utils.SerializeProperty( info, "PromptChar", this.PromptChar );

			if ( this.ShouldSerializeSpinButtonDisplayStyle( ) )
				Utils.SerializeProperty( info, "SpinButtonDisplayStyle", this.SpinButtonDisplayStyle );

			if ( this.ShouldSerializeValue( ) )
				Utils.SerializeProperty( info, "Value", this.Value );
		}

				#endregion GetObjectData

				#region Initialize

		/// <summary>
		/// Initializes a tool after it has been added to a collection.
		/// </summary>
		protected internal override void Initialize(ToolsCollectionBase parentCollection)
		{
			base.Initialize (parentCollection);

			// If serialized properties have been loaded into the serialized props, copy the values
			if ( this.serializedProps != null )
			{
				// Fields are assigned directly, so no modify check and no change notification run
				// while a loaded tool is being set up.
				this.ExtraSharedProps.maskClipMode = this.serializedProps.maskClipMode;
				this.ExtraSharedProps.maskDisplayMode = this.serializedProps.maskDisplayMode;
				this.ExtraSharedProps.maskInput = this.serializedProps.maskInput;
				this.ExtraSharedProps.promptChar = this.serializedProps.promptChar;
				this.ExtraSharedProps.spinButtonDisplayStyle = this.serializedProps.spinButtonDisplayStyle;
				this.ExtraSharedProps.toolValue = this.serializedProps.toolValue;

				// Release the serialized props.
				this.serializedProps = null;
			}
		}

				#endregion Initialize

				#region InitializeFrom

		/// <summary>
		/// Used for initializing the tool from another tool.
		/// </summary>
		/// <param name="sourceTool">The tool to initialize from</param>
		/// <param name="cloneNewInstance">Indicates whether we are cloning so we know whether to clone value when cloning a shared tool.</param>
		protected internal override void InitializeFrom(ToolBase sourceTool, bool cloneNewInstance)
		{
			base.InitializeFrom (sourceTool, cloneNewInstance);

			// We can't use the GetType() method because it will check that the MaskedEditToolBase types are identical
			MaskedEditToolBase typedSourceTool = sourceTool as MaskedEditToolBase;

			// Settings are copied only when not cloning a new instance, because shared properties
			// are already shared in that case. The second cloneNewInstance test repeats the first
			// one.
			if ( !cloneNewInstance && typedSourceTool != null && !cloneNewInstance )
			{	
				this.ExtraSharedProps.maskClipMode = typedSourceTool.ExtraSharedProps.maskClipMode;
				this.ExtraSharedProps.maskDisplayMode = typedSourceTool.ExtraSharedProps.maskDisplayMode;
				this.ExtraSharedProps.maskInput = typedSourceTool.ExtraSharedProps.maskInput;
				this.ExtraSharedProps.promptChar = typedSourceTool.ExtraSharedProps.promptChar;
				this.ExtraSharedProps.spinButtonDisplayStyle = typedSourceTool.ExtraSharedProps.spinButtonDisplayStyle;
				this.ExtraSharedProps.toolValue = typedSourceTool.ExtraSharedProps.toolValue;
			}
		}

				#endregion InitializeFrom


				#region Reset

		/// <summary>
		/// Resets all properties to their default state.
		/// </summary>
		public override void Reset()
		{
			// Only the root tool owns the shared settings. Resetting an instance tool leaves them
			// unchanged for all instances.
			if ( this.IsRootTool )
			{
				this.ResetMaskClipMode( );
				this.ResetMaskDisplayMode( );
				this.ResetMaskInput( );
				this.ResetPromptChar( );
				this.ResetSpinButtonDisplayStyle( );

				// Set the value to the default.
				this.Value = this.DefaultValue;
			}

			base.Reset( );
		}

			#endregion Reset
		
				#region ResolveEditorAppearance

		/// <summary>
		/// Used to resolve the appearance of the tool's editor.
		/// </summary>
		protected internal override bool ResolveEditorAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea )
		{
			switch ( area )
			{
				// Both text areas take the tool's own appearance, active state included. All other
				// areas go to the base class.
				case EmbeddableEditorArea.Text:
				case EmbeddableEditorArea.UserEdit:

					this.ResolveAppearance( true,
						ref appearance, 
						ref requestedProps, 
						this.IsActiveTool,
						false );

					return true;

				default:
					return base.ResolveEditorAppearance( ref appearance, ref requestedProps, area, hotTracking, customArea );
			}
		}

				#endregion ResolveEditorAppearance

			#endregion Protected Methods


	//
	// IEditType Interface Implementation
	//

		#region EditType

	/// <summary>
	/// EditType of the toolbar tool as an enumerated value.
	/// </summary>
	System.Type IEditType.EditType
	{
		get{ return this.EditType; }
	}

		#endregion EditType

		#endregion Methods

        #region Base Class Overrides

            #region Editor

		/// <summary>
		/// The editor instance associated with the tool.
		/// </summary>
		protected internal override EmbeddableEditorBase Editor
		{
			get
			{
				return ExtraSharedProps.Editor;
			}
		}

            #endregion Editor

            #region EditValue

		/// <summary>
		/// Used by the framework for direct interaction with the tool's editor.
		/// </summary>
		protected internal override object EditValue
		{
			get { return this.Value; }
			set { this.Value = value; }
		}

            #endregion EditValue

            #region ExtraSharedPropsCount

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		protected override int ExtraSharedPropsCount
		{
			get
			{			
				// This class adds one slot after the base class's slots. Its index equals the base
				// count.
				return base.ExtraSharedPropsCount + 1;
			}		
		}

            #endregion ExtraSharedPropsCount
         
        #endregion Base Class Overrides

        #region Private Properties

            #region ExtraSharedProps

		private MaskedEditToolBase.MaskedEditToolBaseExtraSharedProps ExtraSharedProps
		{
			get
			{
				// The slot is filled lazily. It is tied to the root tool when one exists, so every
				// instance shares one props object and one editor.
				if ( null == this.GetExtraSharedProps( base.ExtraSharedPropsCount ) )
				{
					MaskedEditToolBaseExtraSharedProps props;

					if ( this.SharedProps.RootTool != null )
						props = new MaskedEditToolBaseExtraSharedProps( this.SharedProps.RootTool as MaskedEditToolBase );
					else
						props = new MaskedEditToolBaseExtraSharedProps( this );

					this.SetExtraSharedProps( props, base.ExtraSharedPropsCount );
				}

				return (MaskedEditToolBase.MaskedEditToolBaseExtraSharedProps)this.GetExtraSharedProps( base.ExtraSharedPropsCount );
			}
		}

            #endregion ExtraSharedProps

        #endregion Private Properties

        #region Protected Methods

            #region DefaultMask

		/// <summary>
		/// The text of the current mask or an empty string
		/// </summary>
		protected internal abstract string DefaultMask
		{
			get;
		}
           
            #endregion DefaultMask

            #region DefaultValue

		/// <summary>
		/// The default value of the associated editor.
		/// </summary>
		protected virtual object DefaultValue
		{
			// The default value is null. Derived tools can override it, and ShouldSerializeValue
			// compares against it.
			get { return null; }
		}

            #endregion DefaultValue

            #region OnEditorCreated

		/// <summary>
		/// Called by the framework when the tool's associated editor has been created.
		/// </summary>
		/// <param name="editor"></param>
		protected virtual void OnEditorCreated( EditorWithMask editor )
		{
			// Initialize the editor to the appropriate spin button display style
			editor.SpinButtonDisplayStyle = this.SpinButtonDisplayStyle;
		}

            #endregion OnEditorCreated

        #endregion Protected Methods

        #region Private Methods

            #region ShouldSerializeMaskClipMode

		/// <summary>
		/// Determines if the MaskClipMode property needs to be persisted.
		/// </summary>
		/// <remarks>
		/// The ShouldSerializeXXX methods determine if the property XXX of the tool's properties need to be persisted.  
		/// A property will need to be persisted if it has been set by the developer at design-time. If the property 
		/// has a non-default value the ShouldSerializeXXX method will return true indicating that it should be persisted.
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeMaskClipMode( )
		{
			// Only the root tool persists shared settings, so instance tools never write
			// duplicates.
			if ( this.IsRootTool && MaskedEditToolBaseExtraSharedProps.MaskClipModeDefault != this.ExtraSharedProps.MaskClipMode )
				return true;

			return false; 
		}

            #endregion ShouldSerializeMaskClipMode

            #region ShouldSerializeMaskDisplayMode

		/// <summary>
		/// Determines if the MaskDisplayMode property needs to be persisted.
		/// </summary>
		/// <remarks>
		/// The ShouldSerializeXXX methods determine if the property XXX of the tool's properties need to be persisted.  
		/// A property will need to be persisted if it has been set by the developer at design-time. If the property 
		/// has a non-default value the ShouldSerializeXXX method will return true indicating that it should be persisted.
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeMaskDisplayMode( )
		{
			if ( this.IsRootTool && MaskedEditToolBaseExtraSharedProps.MaskDisplayModeDefault != this.ExtraSharedProps.MaskDisplayMode )
				return true;

			return false; 
		}

            #endregion ShouldSerializeMaskDisplayMode

            #region ShouldSerializeMaskInput
		/// <summary>
		/// Determines if the MaskInput property needs to be persisted.
		/// </summary>
		/// <remarks>
		/// The ShouldSerializeXXX methods determine if the property XXX of the tool's properties need to be persisted.  
		/// A property will need to be persisted if it has been set by the developer at design-time. If the property 
		/// has a non-default value the ShouldSerializeXXX method will return true indicating that it should be persisted.
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeMaskInput()
		{
			// Both null and empty count as unset, so neither is persisted. Either one resolves to
			// DefaultMask.
			if ( this.IsRootTool && null != this.ExtraSharedProps.MaskInput && this.ExtraSharedProps.MaskInput.Length > 0)
				return true; 

			return false; 
		}

            #endregion ShouldSerializeMaskInput

            #region ShouldSerializePromptChar

		/// <summary>
		/// Determines if the PromptChar property needs to be persisted.
		/// </summary>
		/// <remarks>
		/// The ShouldSerializeXXX methods determine if the property XXX of the tool's properties need to be persisted.  
		/// A property will need to be persisted if it has been set by the developer at design-time. If the property 
		/// has a non-default value the ShouldSerializeXXX method will return true indicating that it should be persisted.
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializePromptChar()
		{
			if ( this.IsRootTool && this.ExtraSharedProps.PromptChar != MaskedEditToolBaseExtraSharedProps.PromptCharDefault ) 
				return true; 

			return false; 
		}

            #endregion ShouldSerializePromptChar

            #region ShouldSerializeSpinButtonDisplayStyle

		/// <summary>
		/// Determines if the SpinButtonDisplayStyle property needs to be persisted.
		/// </summary>
		/// <remarks>
		/// The ShouldSerializeXXX methods determine if the property XXX of the tool's properties need to be persisted.  
		/// A property will need to be persisted if it has been set by the developer at design-time. If the property 
		/// has a non-default value the ShouldSerializeXXX method will return true indicating that it should be persisted.
		/// </remarks>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeSpinButtonDisplayStyle( )
		{
            if ( this.IsRootTool && this.ExtraSharedProps.SpinButtonDisplayStyle != MaskedEditToolBaseExtraSharedProps.SpinButtonDisplayStyleDefault )
				return true;

			return false; 
		}

            #endregion ShouldSerializeSpinButtonDisplayStyle

            #region ShouldSerializeValue

		/// <summary>
		/// Determines if the Value property needs to be persisted.
		/// </summary>
		/// <remarks>
		/// The ShouldSerializeXXX methods determine if the property XXX of the tool's properties need to be persisted.  
		/// A property will need to be persisted if it has been set by the developer at design-time. If the property 
		/// has a non-default value the ShouldSerializeXXX method will return true indicating that it should be persisted.
		/// </remarks>
		protected bool ShouldSerializeValue( )
		{
			return this.IsRootTool && this.ExtraSharedProps.ShouldSerializeValue( );
		}

            #endregion ShouldSerializeValue

        #endregion Private Methods
	}

	#endregion MaskedEditToolBase
}
