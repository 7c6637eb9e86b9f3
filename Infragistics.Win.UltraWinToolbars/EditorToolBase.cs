namespace Infragistics.Win.UltraWinToolbars
{
	using System;
	using System.ComponentModel;
	using System.Reflection;
	using System.Runtime.Serialization;
	using System.Security.Permissions;
	using System.Windows.Forms;
	using System.Drawing;
	using Infragistics.Shared;
	using Infragistics.Win;
	using Infragistics.Shared.Serialization;
	
	

    /// <summary>
    /// Base class for all tool types that host an editor.
    /// </summary>
    /// <seealso cref="TextEditorToolBase"/>
    [Serializable]
	[TypeConverter(typeof(EditorToolBaseConverter))]
	public abstract class EditorToolBase : ToolBase, ISerializable
	{
		/// <summary>
		/// TypeConverter class for <see cref="EditorToolBase"/> and its derived classes.
		/// </summary>
		public class EditorToolBaseConverter : ExpandableObjectConverter 
		{			
			/// <summary>
			/// Overridden. Returns whether this converter can convert the object to the specified type, using the specified context.
			/// </summary>
			/// <param name="context">A System.ComponentModel.ITypeDescriptorContext that provides a format context.</param>
			/// <param name="destinationType">A System.Type that represents the type to convert the object to.</param>
			public override bool CanConvertTo(ITypeDescriptorContext context, System.Type destinationType) 
			{
				if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
					return true;

				return base.CanConvertTo (context, destinationType);
			}

			/// <summary>
			/// Overridden. Converts the given object to the specified type, using the specified context and culture information.
			/// </summary>
			/// <param name="context">A System.ComponentModel.ITypeDescriptorContext that provides a format context.</param>
			/// <param name="culture">A System.Globalization.CultureInfo.</param>
			/// <param name="value">The System.Object to convert.</param>
			/// <param name="destinationType">The System.Type to convert the value parameter to.</param>
			/// <seealso cref="EditorToolBase.Key"/>
			/// <returns></returns>
			public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType) 
			{
				if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) 
				{
					// The descriptor relies on the concrete type having a public constructor
					// taking only the key string. Without one the constructor info is null.
					System.Type t = value.GetType();
					System.Reflection.ConstructorInfo cInfo = t.GetConstructor(new System.Type[] { typeof(string) });
					EditorToolBase tool = (EditorToolBase)value;

					// The final false marks the descriptor as incomplete, so the designer also
					// writes out the tool's other properties after constructing it by key.
					return new System.ComponentModel.Design.Serialization.InstanceDescriptor(cInfo, new object[] { tool.Key }, false);
				}
			
				return base.ConvertTo (context, culture, value, destinationType);
			}
		}

		// Holds the editor context shared by all instances of the tool. We don't
		// want this info to be a general overhead for all tools though, so we hide it
		// in SharedProps.
		private class EditorToolBaseExtraSharedProps : SubObjectBase
		{
			private EditorToolBase owningTool;
			private object editorContext;

			internal EditorToolBaseExtraSharedProps( EditorToolBase owningTool )
			{
				this.owningTool = owningTool;
			}

			internal object EditorContext
			{
				get { return this.editorContext; }
				set { this.editorContext = value; }
			}
		}

		private EditorToolBaseExtraSharedProps ExtraSharedProps
		{
			get
			{
				// The slot index is the base count, which is the one extra slot this class adds in
				// ExtraSharedPropsCount. The props are created on first use, so tools that never
				// need an editor context carry no extra object.
				if ( this.GetExtraSharedProps( base.ExtraSharedPropsCount ) == null )
				{
					EditorToolBaseExtraSharedProps props;

					// Use the root tool's serialized props (if present).
					if ( this.SharedProps.RootTool != null )
						props = new EditorToolBaseExtraSharedProps( this.SharedProps.RootTool as EditorToolBase );
					else
						props = new EditorToolBaseExtraSharedProps( this );

					this.SetExtraSharedProps( props, base.ExtraSharedPropsCount );
				}

				return ( EditorToolBaseExtraSharedProps ) this.GetExtraSharedProps( base.ExtraSharedPropsCount );
			}
		}

		private AccessibleObject editorAccessibleObject;

		/// <summary>
		/// Initializes a new <b>EditorToolBase</b>.
		/// </summary>
		/// <param name="key">key of the new tool</param>
		protected EditorToolBase( string key ) : base( key )
		{
		}

		/// <summary>
		/// Internal constructor for deserialization
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected EditorToolBase( SerializationInfo info, StreamingContext context )
			: base( info, context )
		{
		}

		#region Editor

		/// <summary>
		/// Returns the editor hosted by the tool.
		/// </summary>
		protected internal abstract override EmbeddableEditorBase Editor { get; }

		#endregion // Editor

		#region EditValue

		/// <summary>
		/// Returns or sets the value edited by the tool's editor.
		/// </summary>
		protected internal abstract override object EditValue { get; set; }

		#endregion // EditValue

		#region IsInEditMode

		/// <summary>
		/// Returns or sets a whether the item is in edit mode.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// <b>IsInEditMode</b> may be set to <b>True</b> to enter edit mode, and <b>False</b> to exit edit mode.
		/// </para>
		/// </remarks>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsInEditMode { get { return this.IsToolInEditMode; } set { if ( this.IsInEditMode != value ) if ( !Editor.CanEditType(this.EditType) ) throw new System.InvalidOperationException("The tool's editor does not support entering edit mode.");  else if ( value ) this.EnterEditMode( EnterEditModeSource.Unspecified, true, true );  else this.ExitEditMode( false, true ); } }

		#endregion
		#region CanRaiseToolDoubleClick

		/// <summary>
		/// Returns true if the tool is in a toolbar, can't enter edit mode and is enabled
		/// </summary>
		protected internal virtual bool CanRaiseToolDoubleClick
		{
			get
			{
				return this.OwnerIsToolbarInternal && !this.CanEnterEditMode && this.EnabledResolved;
			}
		}

		#endregion
		#region EditorContext

		internal object EditorContext
		{
			get
			{
				return this.ExtraSharedProps.EditorContext;
			}
			set
			{
				this.ExtraSharedProps.EditorContext = value;
			}
		}

		#endregion

		#region AccessibilityObject

		/// <summary>
		/// Overridden.  Returns the number of objects within this object.  Called by the 
		/// <see cref="AccessibilityObject"/> class.
		/// </summary>
		protected override int AccessibleChildCount
		{
			get { return 1; }
		}

		/// <summary>
		/// Overriden.  Returns the current value of the tool in string format.  Called by the <see cref="AccessibilityObject"/> class.
		/// </summary>
		protected internal override string AccessibleValue
		{
			get
			{
				bool conversionSuccess;
				// Reading goes in two steps: editor value to data value, then data value to
				// display text. A failure in either step gives an empty string, while a null or
				// DBNull result gives null.
				object result = this.Editor.GetDataFilteredDestinationValue(
					this.EditValue, ConversionDirection.EditorValueToDataValue, out conversionSuccess,
					this.ToolbarsManager.EmbeddableEditorOwner, this);

				if (conversionSuccess)
				{
					result = this.Editor.GetDataFilteredDestinationValue(
						result, ConversionDirection.DataValueToDisplayText, out conversionSuccess,
						this.ToolbarsManager.EmbeddableEditorOwner, this);
				}

				if (!conversionSuccess)
					return string.Empty;

				return (result == null || result == DBNull.Value) ? null : result.ToString();
			}
			set
			{
				bool conversionSuccess;
				// Writing runs the reverse chain, display text to data value and then to editor
				// value. Text that cannot be converted throws an ArgumentException and leaves
				// EditValue unchanged.
				object result = this.Editor.GetDataFilteredDestinationValue(
					value, ConversionDirection.DisplayTextToDataValue, out conversionSuccess,
					this.ToolbarsManager.EmbeddableEditorOwner, this);

				if (conversionSuccess)
				{
					result = this.Editor.GetDataFilteredDestinationValue(
						result, ConversionDirection.DataValueToEditorValue, out conversionSuccess,
						this.ToolbarsManager.EmbeddableEditorOwner, this);
				}

				if (!conversionSuccess)
					throw new ArgumentException();

				this.EditValue = result;
			}						
		}

		/// <summary>
		/// Overidden. Calculates the logical size of the current tool instance.
		/// </summary>
		protected internal override Size CalculateLogicalSizeOfToolInstance()
		{
			// Editors can't be vertical, so we must always display as a button.
			if (this.IsVertical && !this.CanEditorDisplayVertical)
				return this.CalculateLogicalSizeOfToolInstanceAsButton();

			AppearanceData appearance = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.FontData |
				AppearancePropFlags.ForeColor;

			this.ResolveAppearance( true, ref appearance, ref flags, this.DrawAsActive, false );

			// First get our size based on our image
			Size logicalSize = this.DefaultSize;

			// Now get the size needed to display the caption
			Size size;

			string caption = this.CaptionResolved;

			if ( caption != null && caption.Length > 0 && this.InstanceDisplaysText )
				size = this.MeasureString( ref appearance, null, caption );
			else
			{
				// since we are just measuring space, pass in a char and set the width to
				// 0 so any rounding problems don't end up adding an extra character width
				size = this.MeasureString( ref appearance, null, "Wy" );
				size.Width = 0;
			}

			if (this.OwnerIsMenuInternal)
			{
				// On menus the label padding is always added, even with no caption, so editors on
				// one menu keep the same label gap.
				logicalSize.Width += size.Width + ToolbarsManager.Metrics.EditorLabelPadding;

				// use the larger height
				logicalSize.Height = System.Math.Max( size.Height, logicalSize.Height );
			}
			else
			{
				if ( caption != null && caption.Length > 0 && this.InstanceDisplaysText )
					logicalSize.Width += size.Width + ToolbarsManager.Metrics.EditorLabelPadding;

				// add four to the height based on the ui element's border height
				logicalSize.Height = 4 + System.Math.Max( size.Height, logicalSize.Height );

				if ( this.ToolbarsManager.IsXpOr2003OrVS2005Style )
					logicalSize.Height += 2;
				else
					logicalSize.Height += 3; // for windows style there is an extra pixel
			}

			return logicalSize;
		}

		#endregion // AccessibilityObject

		#region CanActivate

		/// <summary>
		/// Returns true if a tool instance can be active (when the tool is enabled).
		/// </summary>
		/// <seealso cref="ToolBase.Activate"/>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override bool CanActivate
		{
			get 
			{ 
				// A tool that cannot enter edit mode can never become active, even when it is
				// enabled.
				return base.CanActivate && this.CanEnterEditMode;
			}
		}

		#endregion // CanActivate

		#region CanSetDisplayStyle
		/// <summary>
		/// Returns true if the tool's <see cref="ToolBase.DisplayStyle"/> can be modified.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected internal override bool CanSetDisplayStyle
		{
			get { return this.IsDesignMode; }
		}

		#endregion // CanSetDisplayStyle
	
		#region CanSetToolWidth

		/// <summary>
		/// Returns a boolean indicating whether the tool instance's <see cref="ToolBase.Width"/> property can be set.
		/// </summary>
		protected internal override bool CanSetToolWidth
		{
			get
			{
				if (this.IsVertical && !this.CanEditorDisplayVertical)
					return false;

				return true;
			}
		}
		#endregion CanSetToolWidth

		#region Clone

		/// <summary>
		/// Returns a clone of this tool.
		/// </summary>
		/// <param name="cloneNewInstance">Passed on when initializing the new tool from this one.</param>
		/// <returns>Returns a clone of this tool.</returns>
		protected internal override ToolBase Clone(bool cloneNewInstance)
		{
			// Only public instance constructors are searched. Derived types must expose a public
			// constructor taking the key, or CreateInstance throws.
			const BindingFlags flags = 
				BindingFlags.Public			|
				BindingFlags.Instance;

			// get the type and create a new instance of it
			System.Type type = this.GetType();
			EditorToolBase newEditTool = Activator.CreateInstance( 
				type, flags, null, new object[] { this.Key }, null ) as EditorToolBase;

			// initialize in the protected method
			newEditTool.InitializeFrom( this, cloneNewInstance );

			return newEditTool;
		}

		#endregion // Clone

		#region DefaultInstanceDisplaysTextOnToolbars

		/// <summary>
		/// Used during a Reset to specify whether the <see cref="ToolBase.InstanceDisplaysTextOnToolbars"/> should be reset
		/// to false.
		/// </summary>
		protected internal override bool DefaultInstanceDisplaysTextOnToolbars { get { return false; } }

		#endregion // DefaultInstanceDisplaysTextOnToolbars

		#region DefaultInstanceDisplaysImageOnToolbars

		/// <summary>
		/// Used during a Reset to specify whether the image display on toolbars should be reset
		/// to false.
		/// </summary>
		protected internal override bool DefaultInstanceDisplaysImageOnToolbars { get { return false; } }

		#endregion // DefaultInstanceDisplaysImageOnToolbars	
    
		#region GetAccessibleChild

		/// <summary>
		/// Overridden.  Returns the editor Accessible Object based on index.  Called by the 
		/// <see cref="AccessibilityObject"/> class.
		/// </summary>
		/// <param name="index">Index of accessible child</param>
		/// <returns>An <see cref="AccessibleObject"/> object; otherwise null</returns>
		protected override AccessibleObject GetAccessibleChild(int index)
		{
			if (index == 0)
			{
				ToolBase owner = this.AttachedParentTool;

				if (owner == null)
					owner = this;

				// The cached accessible object is rebuilt whenever its parent is no longer the
				// owner's accessibility object, for example when the tool moves to another
				// attached parent.
				if (this.editorAccessibleObject == null || this.editorAccessibleObject.Parent != owner.AccessibilityObject)
					this.editorAccessibleObject = this.Editor.CreateAccessibilityInstance(
						owner.AccessibilityObject, this.ToolbarsManagerInControl.EmbeddableEditorOwner, owner);

				return this.editorAccessibleObject;
			}

			return null;
		}
		#endregion // GetAccessibleChild

		#region GetToolbarUIElement

		/// <summary>
		/// Invoked when an element needs to be created for the ToolBase. Will always be invoked on an EditorToolBase.
		/// </summary>
		/// <param name="tool">Tool for which we need to return an element</param>
		/// <param name="parentElement">Parent of the newly created element</param>
		/// <param name="previousElement">Previously created element that is being invalidated because of a structure change e.g. vertical change</param>
		/// <param name="drawAsActive">When true the tool is determined to be active</param>
		/// <param name="drawAsPressed">When true the tool is determined to be pressed</param>
		/// <returns>New UIElement based on the tool</returns>
		protected override UIElement GetToolbarUIElement( ToolBase tool, UIElement parentElement, UIElement previousElement, bool drawAsActive, bool drawAsPressed )
        {
			if ( this.IsVertical && !this.CanEditorDisplayVertical )
				return this.GetToolbarButtonUIElement( tool, parentElement, previousElement, drawAsActive, drawAsPressed );

			UltraToolbar toolbarInternal = this.OwningToolbarInternal;

			if (toolbarInternal == null)
				throw new System.InvalidOperationException(SR.GetString("LE_V2_Exception_1"));
			
			EditorToolBaseUIElement element = null;
			
			// The exact type is checked, so an element of a derived type is never reused and a new
			// element is created in its place.
			if (previousElement != null && previousElement.GetType() == typeof(EditorToolBaseUIElement))
				element = previousElement as EditorToolBaseUIElement;
			
			// An element from a different parent is not reused; a new one is built for the current
			// parent.
			if (element == null || element.Parent != parentElement )
				element = new EditorToolBaseUIElement(parentElement, tool);
			else
				element.InitializeElement( tool );
			
			return element;
        }
		
		/// <summary>
		/// Invoked to get the type of element that <see cref="GetToolbarUIElement"/> creates.
		/// </summary>
		/// <returns>Type of element that <see cref="GetToolbarUIElement"/> creates</returns>
		protected internal override Type GetToolbarUIElementType()
		{
			if ( this.IsVertical && !this.CanEditorDisplayVertical )
				return typeof( ButtonToolUIElement );

			return typeof( EditorToolBaseUIElement );
		}
	
		#endregion // GetToolbarUIElement
    
		#region MinimumSize

		/// <summary>
		/// Returns the minimum size of the tool.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override Size MinimumSize
		{
			get
			{
				// Editors can't be vertical, so we must always display as a button.
				if ( this.IsVertical && !this.CanEditorDisplayVertical )
					return this.CalculateLogicalSizeOfToolInstanceAsButton();

				// On a toolbar that shows no text, the base minimum applies and no caption is
				// measured.
				if ( this.OwnerIsToolbarInternal && this.OwningToolbarInternal != null && !this.InstanceDisplaysText )
					return base.MinimumSize;

				AppearanceData appearance = new AppearanceData();

				AppearancePropFlags flags = AppearancePropFlags.FontData | AppearancePropFlags.ForeColor;

				this.ResolveAppearance( true, ref appearance, ref flags, this.DrawAsActive, this.IsPressed );

				Size size = Size.Empty;

				string caption = this.CaptionResolved;
				Size captionSize;
                
				if ( caption != null && caption.Length > 0 )
					captionSize = this.MeasureString( ref appearance, null, caption );
				else
				{
					// measure a sample string for the height only
					captionSize = this.MeasureString( ref appearance, null, "Wy" );
					captionSize.Width = 0;
				}

				// For example, a caption 40 wide gives 40 + padding + 10. That result is then
				// raised to at least MinimumEditorExtent.
				size.Width += captionSize.Width + this.ToolbarsManager.Metrics.EditorLabelPadding;
				size.Width += 10;
				size.Height = captionSize.Height;

				size.Width = System.Math.Max( size.Width, this.MinimumEditorExtent );

				return size;
			}
		}

		#endregion // MinimumSize
    
		#region OnShortcutKeyPressed
		/// <summary>
		/// Invoked when a shortcut has been pressed for this tool
		/// </summary>
		protected internal override void OnShortcutKeyPressed()
		{
			// Enter edit mode on the first visible instance when the tool's shortcut is pressed.
			if (this.EnabledResolved && this.SharedProps != null && this.Editor.CanEditType(this.EditType) )
			{
				// Edit mode is entered on the first visible instance, not this one. When none is
				// visible, or edit mode is not possible, the shortcut falls through to the base
				// handling.
				EditorToolBase tool = this.GetFirstVisibleToolInstance() as EditorToolBase;

				if ( tool != null)
				{
					tool.IsInEditMode = true;
					return;
				}
			}
			
			base.OnShortcutKeyPressed();
		}

		#endregion // OnShortcutKeyPressed
	
		#region ShouldSerializeWidthProperties

		/// <summary>
		/// Overridden. Returns a boolean indicating whether the tool's widths should be serialized.
		/// </summary>
		protected internal override bool ShouldSerializeWidthProperties
		{ 
			get 
			{
				return true;
			} 
		}

		#endregion // ShouldSerializeWidthProperties
   
		#region ISerializable.GetObjectData

		/// <summary>
		/// Used to serialize an object.
		/// </summary>
		[SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
		void System.Runtime.Serialization.ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			this.GetObjectData( info, context );
		}

		#endregion // ISerializable.GetObjectData

		#region ExtraSharedPropsCount

		/// <summary>
		/// Accessor to return number of extra shared props required for this tool type.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected override int ExtraSharedPropsCount { get { return base.ExtraSharedPropsCount + 1; } }

		#endregion // ExtraSharedPropsCount

		#region CanEditorDisplayVertical

		/// <summary>
		/// Returns true if the tool's editor can be displayed
		/// in vertical toolbars.
		/// </summary>
		protected abstract bool CanEditorDisplayVertical { get; }

		#endregion // CanEditorDisplayVertical

		#region MinimumEditorExtent

		/// <summary>
		/// Returns the minimum extent of the tool's editor.
		/// </summary>
		protected abstract int MinimumEditorExtent { get; }

		#endregion // MinimumEditorExtent
    }

    /// <summary>
    /// Defines a tool used for displaying and editing <see cref="T:System.String"/> data in an <see cref="UltraToolbarsManager"/> toolbar.
    /// </summary>
    [Serializable()]
	public abstract class TextEditorToolBase : EditorToolBase
	{
        #region Private Vars

		// holds the deserialized settings until the tool is initialized
		private TextEditorToolBaseExtraSharedProps serializedProps;

        #endregion Private Vars

		#region Constructors

		/// <summary>
		/// Initializes a new <b>TextEditorToolBase</b>.
		/// </summary>
		/// <param name="key">key of the new tool</param>
		protected TextEditorToolBase( string key ) : base( key )
		{
		}

		/// <summary>
		/// Constructor used during deserialization.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected TextEditorToolBase( SerializationInfo info, StreamingContext context )
			: base( info, context )
		{
			// Values read here are held in the temporary props until Initialize copies them into
			// the shared props. Unknown entry names are ignored.
			foreach ( SerializationEntry entry in info )
			{
				switch ( entry.Name )
				{
					case "EditAppearance":
						this.SerializedProps.editAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof( AppearanceHolder ), null );
						break;
					case "Locked":
						// The current field value is passed as the default, so a value that cannot
						// be read leaves the initial setting in place.
						this.SerializedProps.locked = (bool)Utils.DeserializeProperty( entry, typeof( bool ), this.SerializedProps.locked );
						break;
					case "VerticalDisplayStyle":
						this.SerializedProps.verticalDisplayStyle = (VerticalDisplayStyle)Utils.DeserializeProperty( entry, typeof( VerticalDisplayStyle ), this.SerializedProps.verticalDisplayStyle );
						break;
				}
			}
		}

		#endregion Constructors

		#region TextEditorToolBaseExtraSharedProps

		// Holds the settings shared by all instances of the tool. It is also used
		// to hold deserialized settings until the tool is initialized.
		private class TextEditorToolBaseExtraSharedProps : SubObjectBase
		{
			private TextEditorToolBase owningTool;

			// EditAppearance property
			internal AppearanceHolder		editAppearanceHolder = null;

			// Locked proeprty
			internal bool					locked			   = false;

			// VerticalDisplayStyle property
			internal VerticalDisplayStyle	verticalDisplayStyle = VerticalDisplayStyle.ShowAsButton;

			internal TextEditorToolBaseExtraSharedProps( TextEditorToolBase owningTool )
			{
				this.owningTool = owningTool;
			}

			internal AppearanceBase EditAppearance
			{
				get
				{
					if ( this.editAppearanceHolder == null )
					{
						this.editAppearanceHolder				= new AppearanceHolder();
						// The holder is hooked when it is created, so changes inside the
						// appearance reach the owning tool.
						this.editAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// force the editAppearanceHolder to re-establish its root
					// based on the current collection.
					//
					if ( this.owningTool.ToolbarsManager != null )
						this.editAppearanceHolder.Collection = this.owningTool.ToolbarsManager.Appearances;

					return ( this.editAppearanceHolder.Appearance );
				}
				set
				{
					// The value is assigned when no holder exists, when the holder has no
					// appearance yet, or when the new value differs from the current one.
					// Otherwise nothing is done and no change is announced.
					if ( this.editAppearanceHolder == null || !this.editAppearanceHolder.HasAppearance || value != this.editAppearanceHolder.Appearance )
					{
						if ( this.editAppearanceHolder == null )
						{
							this.editAppearanceHolder				= new AppearanceHolder();
							this.editAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						}

						// force the editAppearanceHolder to re-establish its root
						// based on the current collection.
						//
						if ( this.owningTool.ToolbarsManager != null )
							this.editAppearanceHolder.Collection = this.owningTool.ToolbarsManager.Appearances;

						this.editAppearanceHolder.Appearance = value;
	

						this.owningTool.CallNotifyPropChange( PropertyIds.EditAppearance );
					}
				}
			}

			internal bool HasEditAppearance
			{
				get
				{
					return this.editAppearanceHolder != null && this.editAppearanceHolder.HasAppearance;
				}
			}

			internal bool ShouldSerializeEditAppearance()
			{
				return this.HasEditAppearance && this.editAppearanceHolder.ShouldSerialize();
			}

			internal void ResetEditAppearance()
			{
				if ( this.HasEditAppearance)
				{
					this.editAppearanceHolder.Reset();

					this.owningTool.CallNotifyPropChange( PropertyIds.EditAppearance );
				}
			}


			internal bool Locked
			{
				get { return this.locked; }
				set
				{
					if ( value != this.locked )
					{
						// The modification check runs only when the value actually changes, so
						// setting the same value never throws.
						this.owningTool.VerifyCanBeModified();
						this.locked				= value;

						
						this.owningTool.CallNotifyPropChange( PropertyIds.Locked );

					}
				}
			}

			internal VerticalDisplayStyle VerticalDisplayStyle
			{
				get
				{
					return this.verticalDisplayStyle;
				}

				set
				{
					if ( value != this.verticalDisplayStyle )
					{
						this.owningTool.VerifyCanBeModified();

						// Undefined enum values are rejected only after the modification check has
						// passed.
						if ( !Enum.IsDefined(typeof(VerticalDisplayStyle), value) )
							throw new System.ComponentModel.InvalidEnumArgumentException(SR.GetString("LE_V2_Exception_51"));

						this.verticalDisplayStyle = value;

						this.owningTool.CallNotifyPropChange( PropertyIds.VerticalDisplayStyle );
					}
				}
			}

			// Pass sub object notifications on to the owning tool.
			//
			protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
			{
				if ( this.owningTool != null )
					this.owningTool.OnSubObjectPropChanged( propChange );
			}
		}

		#endregion // TextEditorToolBaseExtraSharedProps

		#region Base Overrides

		#region CanEditorDisplayVertical
		/// <summary>
		/// Overridden returning a value indicating the tool's editor can be displayed
		/// in vertical toolbars
		/// </summary>
		protected override bool CanEditorDisplayVertical
		{
			get
			{
				return false;
			}
		}
		#endregion
		#region MinimumEditorExtent
		/// <summary>
		/// Returns the minimum height used when displaying vertical
		/// </summary>
		protected override int MinimumEditorExtent
		{
			get
			{
				return MINIMUM_TEXTBOX_WIDTH;
			}
		}
		#endregion
        #region DefaultAccessibleRole

        /// <summary>
        /// Overridden.  Returns the default accessibility role for this tool.	
        /// Returns <b>AccessibleRole.Text</b>.
        /// </summary>
        protected override AccessibleRole DefaultAccessibleRole
        {
            get
            {
                return System.Windows.Forms.AccessibleRole.Text;
            }
        }

        #endregion // DefaultAccessibleRole

        #region DefaultAction

        /// <summary>
        /// Overridden.  Returns null to indicate that the tool does not have a default action.
        /// </summary>
        protected override string DefaultAction
        {
            get
            {
                return null;
            }
        }

        #endregion // DefaultAction

        #region DefaultImage
        /// <summary>
        /// Overideen. Gets the <see cref="ToolBase.ImageResolved"/> when no image is set on the tool.
        /// </summary>
        protected internal override System.Drawing.Image DefaultImage
        {
            get
            {
                if (this.ToolbarsManager == null)
                    return null;

                return this.ToolbarsManager.GetDefaultVerticalTextboxToolBitmap();
            }
        }
        #endregion
        #region DefaultSize

        /// <summary>
        /// Overidden. Returns a <see cref="Size"/> object indicating the logical size that should be used as the default base size of the tool when getting elements for it.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override Size DefaultSize
        {
            get
            {
                // for vertical text boxes just use the base resolution
                if (this.IsVertical)
                    return base.DefaultSize;

                return new Size(DEFAULT_TEXTBOX_WIDTH, DEFAULT_TOOL_HEIGHT);
            }
        }
        #endregion
        #region DefaultTextHAlign
		/// <summary>
		/// Overridden. Gets the value which defines the default alignment of the content within the tool instance.
		/// </summary>
		protected internal override HAlign DefaultTextHAlign
		{
			get
			{
				return HAlign.Left;
			}
		}
		#endregion

    #region GetObjectData
		/// <summary>
		/// Used to serialize an object.
		/// </summary>
		[SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter = true)]
		protected override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// always call the base class implementation
			base.GetObjectData(info, context);

			if (this.ShouldSerializeEditAppearance())
				Utils.SerializeProperty(info, "EditAppearance", this.ExtraSharedProps.editAppearanceHolder);

			if (this.ShouldSerializeLocked())
				Utils.SerializeProperty(info, "Locked", this.Locked);

			if (this.ShouldSerializeVerticalDisplayStyle())
				Utils.SerializeProperty(info, "VerticalDisplayStyle", this.VerticalDisplayStyle);
		}
		#endregion
		#region Initialize
		/// <summary>
		/// Overridden. Initializes a tool after it has been created.
		/// </summary>
		protected internal override void Initialize(ToolsCollectionBase parentCollection)
		{
			base.Initialize(parentCollection);

			// initialize the extra shared props with any serialized
			// state that was stored in it
			//
			if (this.serializedProps != null)
			{
				this.ExtraSharedProps.editAppearanceHolder = this.serializedProps.editAppearanceHolder;
				this.ExtraSharedProps.locked = this.serializedProps.locked;
				this.ExtraSharedProps.verticalDisplayStyle = this.serializedProps.verticalDisplayStyle;

				if (this.ExtraSharedProps.editAppearanceHolder != null)
					this.ExtraSharedProps.editAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;

				// release the temporary variable
				//
				this.serializedProps = null;
			}


			// update the collection info on our appearanceholders.
			// This will establish proper forwarding behavior, etc.
			//
			if (this.ToolbarsManager != null && this.ExtraSharedProps.editAppearanceHolder != null)
				this.ExtraSharedProps.editAppearanceHolder.Collection = this.ToolbarsManager.Appearances;
		}
		#endregion 

		#region InitializeFrom

		/// <summary>
		/// Initializes the current tool from a source tool.
		/// </summary>
		protected internal override void InitializeFrom( ToolBase sourceTool, bool cloneNewInstance )
		{
			base.InitializeFrom( sourceTool, cloneNewInstance );

            if ( !( sourceTool is TextEditorToolBase ) )
				return;

			// When the clone is a new instance, these settings are not copied. Because the clone
			// keeps the same key, it is expected to pick them up from the shared props instead.
			if ( !cloneNewInstance )
			{
				TextEditorToolBase source = (TextEditorToolBase)sourceTool;

				// clone the editAppearance if any
				//
				if (source.ExtraSharedProps.editAppearanceHolder != null)
					this.ExtraSharedProps.editAppearanceHolder = source.ExtraSharedProps.editAppearanceHolder.Clone();

				this.ExtraSharedProps.locked = source.ExtraSharedProps.Locked;
				this.ExtraSharedProps.verticalDisplayStyle = source.ExtraSharedProps.VerticalDisplayStyle;
			}
		}
		#endregion // InitializeFrom

		#region IsVisibleOnVerticalToolbars
		/// <summary>
		/// Overridden. Returns true if the tool should be initially visible on vertical toolbars.
		/// </summary>
		protected internal override bool IsVisibleOnVerticalToolbars
		{
			get
			{
				return this.ExtraSharedProps.VerticalDisplayStyle != VerticalDisplayStyle.Hide;
			}
		}
		#endregion
		#region OnSubObjectPropChanged
		/// <summary>
		/// Invoked when a property on a sub object has been changed.
		/// </summary>
		protected override void OnSubObjectPropChanged(Infragistics.Shared.PropChangeInfo propChange)
		{
			// handle changes to the internal appearanceHolders
			//
			if ( this.HasEditAppearance && propChange.Source == this.ExtraSharedProps.editAppearanceHolder.RootAppearance )
			{
				// pass on the notification
				//
				this.NotifyPropChange( PropertyIds.EditAppearance, propChange);
				return;
			}

			// call the base class implementation
			//
			base.OnSubObjectPropChanged (propChange);
		}
		#endregion // OnSubObjectPropChanged
		#region ResolveAppearancePhase
		/// <summary>
		/// Overridden. Called for each resolution phase when looking up a property value on an appearance.
		/// </summary>
		/// <param name="phaseInfo">Parameters associated with the ResolveAppearance call.</param>
		/// <param name="appearance">An <see cref="AppearanceData"/> structure whose values should be set based on the resolution of the appearance.</param>
		/// <param name="requestedProps">Flags that specifies which properties to retrieve from <i>AppearanceData</i> structure.</param>
		/// <seealso cref="AppearancePropFlags"/>
		/// <seealso cref="AppearanceData"/>
		protected override void ResolveAppearancePhase(ref ToolBase.ResolveAppearancePhaseInfo phaseInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			Infragistics.Win.AppStyling.ResolutionOrderInfo order = phaseInfo.ResolutionOrder;

			// if this is the base phase for the edit area of a horizontal
			// TextEditorTool then resolve its EditAppearance property
			//
			if ( phaseInfo.Phase == ResolutionPhase.Base && !this.IsVertical && phaseInfo.EditArea )
			{
				if ( order.UseControlInfo && this.HasEditAppearance )
				{
					this.EditAppearance.MergeData( ref appearance, ref requestedProps );
				}
				
                // only allow the antialiasing property to be set on the tool itself
				// and not if its set off the editappearance
                //
                requestedProps &=~AppearancePropFlags.TextRenderingMode;
			}


			// call the base class implementation
			//
			base.ResolveAppearancePhase( ref phaseInfo, ref appearance, ref requestedProps );
		}
		#endregion //ResolveAppearancePhase
		#endregion Base Class Overrides

		#region Properties

		#region EditAppearance
		/// <summary>
		/// The appearance properties to set for the editable area of the UltraTextEditor embedded in the 
		/// <b>UltraTextBoxTool</b>. The overridable properties of EditAppearance are:
		/// <ul>
		/// <li>TextHAlign</li>
		/// <li>TextVAlign</li>
		/// <li>ButtonDisplayStyle</li>
		/// <li>BackColor</li>
		/// <li>BackColorDisabled</li>
		/// <li>BackColorHighlight</li>
		/// <li>BorderColor</li>
		/// <li>BorderColorHighlight</li>
		/// <li>ForeColor</li>
		/// <li>ForeColorDisabled</li>
		/// <li>FontData</li>
		/// </ul>
		/// </summary>
		/// <seealso cref="HasEditAppearance"/>
		/// <seealso cref="ResetEditAppearance"/>
		[LocalizedDescription("LD_TextBoxTool_P_EditAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase EditAppearance
		{
			get { return this.ExtraSharedProps.EditAppearance; }
			set
			{
				this.ExtraSharedProps.EditAppearance = value;
			}
		}
		/// <summary>
		/// Returns True if the <b>EditAppearance</b> property has been set
		/// </summary>
		/// <seealso cref="EditAppearance"/>
		/// <seealso cref="ResetEditAppearance"/>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasEditAppearance
		{
			get
			{
				return this.ExtraSharedProps.HasEditAppearance;
			}
		}

		/// <summary>Indicates whether or not to serialize this property.</summary>
		/// <returns>True if to serialize the property</returns>
		protected bool ShouldSerializeEditAppearance()
		{
			// Only the root tool writes out the shared settings, so instances never serialize a
			// second copy of them.
			return this.IsRootTool && this.ExtraSharedProps.ShouldSerializeEditAppearance();
		}
		/// <summary>
		/// Resets this property to its default value.
		/// </summary>
		/// <seealso cref="EditAppearance"/>
		/// <seealso cref="HasEditAppearance"/>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetEditAppearance()
		{
			this.ExtraSharedProps.ResetEditAppearance();
		}
		#endregion EditAppearance
		#region Locked
		/// <summary>
		/// Indicates whether the text editor will allow modification of its text.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// When set True the text editor will disallow modification of editor text.
		/// </para>
		/// </remarks>
		/// <seealso cref="ResetLocked"/>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_TextBoxTool_P_Locked")]
		public bool Locked
		{
			get { return this.ExtraSharedProps.Locked; }

			set { this.ExtraSharedProps.Locked = value; }

		}

		/// <summary>Indicates whether or not to serialize this property.</summary>
		/// <returns>True if to serialize the property</returns>
		protected bool ShouldSerializeLocked()
		{
			return this.IsRootTool && this.ExtraSharedProps.Locked;
		}
		/// <summary>
		/// Resets this property to its default value.
		/// </summary>
		/// <seealso cref="Locked"/>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetLocked()
		{
			this.Locked = false;
		}
		#endregion Locked
		#region SelectionLength
		/// <summary>
		/// Returns or sets the number of characters selected in the text box.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectionLength
		{
			get { return this.Editor.SelectionLength; }																
			set
			{
				if (value != this.Editor.SelectionLength)
				{
					this.Editor.SelectionLength = value;
					this.NotifyPropChange(PropertyIds.SelectionLength);
				}
			}
		}
		#endregion SelectionLength
		#region SelectionStart
		/// <summary>
		/// Returns or sets the starting position of text selected text in the text box.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectionStart
		{
			get { return this.Editor.SelectionStart; }																
			set
			{
				if (value != this.Editor.SelectionStart)
				{
					this.Editor.SelectionStart = value;
					this.NotifyPropChange(PropertyIds.SelectionStart);
				}
			}
		}
		#endregion SelectionStart
		#region SelectedText
		/// <summary>
		/// Returns or sets a string containing the currently selected text in the text editor.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string SelectedText
		{
			get { return this.Editor.SelectedText; }																
			set
			{
				if (this.Editor.SelectedText != value)
				{
					this.Editor.SelectedText = value;
					this.NotifyPropChange(PropertyIds.SelectedText);
				}
			}
		}
		#endregion SelectedText
		#region VerticalDisplayStyle


		/// <summary>
		/// Gets/sets a value that determines how the tool will be displayed on vertical toolbars.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_TextBoxTool_P_VerticalDisplayStyle")]
		public VerticalDisplayStyle VerticalDisplayStyle
		{
			get { return this.ExtraSharedProps.VerticalDisplayStyle; }
			set
			{
				this.ExtraSharedProps.VerticalDisplayStyle = value;
			}
		}

		/// <summary>Indicates whether or not to serialize this property.</summary>
		/// <returns>True if to serialize the property</returns>
		protected internal bool ShouldSerializeVerticalDisplayStyle()
		{
			if (this.IsRootTool &&
				this.ExtraSharedProps.VerticalDisplayStyle != VerticalDisplayStyle.ShowAsButton)
				return true;

			return false;
		}
		/// <summary>
		/// Resets this property to its default value.
		/// </summary>
		/// <seealso cref="VerticalDisplayStyle"/>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetVerticalDisplayStyle()
		{
			this.VerticalDisplayStyle = VerticalDisplayStyle.ShowAsButton;
		}
		#endregion VerticalDisplayStyle

		#region SerializedProps

		// Holds the deserialized settings until the tool is initialized.
		private TextEditorToolBaseExtraSharedProps SerializedProps
		{
			get
			{
				if ( this.serializedProps == null )
					this.serializedProps = new TextEditorToolBaseExtraSharedProps( this );

				return this.serializedProps;
			}
		}

		#endregion // SerializedProps

		#region ExtraSharedProps

		// To reduce the memory footprint the shared settings are stored in a
		// secondary object that is kept with the extra shared props.
		private TextEditorToolBaseExtraSharedProps ExtraSharedProps
		{
			get
			{
				if ( this.GetExtraSharedProps( base.ExtraSharedPropsCount ) == null )
				{
					TextEditorToolBaseExtraSharedProps props;

					// Use the root tool's serialized props (if present).
					if ( this.SharedProps.RootTool != null )
						props = new TextEditorToolBaseExtraSharedProps( this.SharedProps.RootTool as TextEditorToolBase );
					else
					    props = new TextEditorToolBaseExtraSharedProps( this );

					// Shared props are created lazily, and the handler is attached to whichever
					// tool first creates them.
					props.SubObjectPropChanged           += this.SubObjectPropChangeHandler;

					this.SetExtraSharedProps( props, base.ExtraSharedPropsCount );
				}

				return ( TextEditorToolBaseExtraSharedProps ) this.GetExtraSharedProps( base.ExtraSharedPropsCount );
			}
		}

		/// <summary>
		/// Accessor to return number of extra shared props required for this tool type.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected override int ExtraSharedPropsCount { get { return base.ExtraSharedPropsCount + 1; } }

		#endregion // ExtraSharedProps

		#endregion Properties

		#region Public Methods

		#region Reset
		/// <summary>
		/// Resets the object's state to its original state.
		/// </summary>
		public override void Reset()
		{
			// only the root tool resets the shared settings
			//
			if ( this.IsRootTool )
			{
				this.ResetEditAppearance();
				this.ResetLocked();

				this.ResetVerticalDisplayStyle();
			}

			base.Reset ();
		}
		#endregion  Reset

		#endregion Public Methods

		#region Constants

        /// <summary>
        /// Default width of the edit tool in horizontal toolbars
        /// </summary>
		internal static readonly int DEFAULT_TEXTBOX_WIDTH						  = 90;
        
		/// <summary>
        /// Minimum width of a column in a vertical toolbar for text editors
        /// </summary>
        internal static readonly int MINIMUM_TEXTBOX_WIDTH = 16;

		#endregion Constants
	}
}
