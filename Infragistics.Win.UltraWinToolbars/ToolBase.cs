using System;
using Infragistics.Shared;
using Infragistics.Win;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinToolbars
{
	#region EditorToolBaseUIElement Class

	/// <summary>
	/// The element for an editor tool on a toolbar.
	/// </summary>
	/// <seealso cref="EditorToolBase"/>
	public class EditorToolBaseUIElement : UIElement, IProvideToolElementResizeInfo
	{
		private ToolEditorAreaUIElement editorElement = null;
		private bool leftButtonDown = false;

		/// <summary>
		/// Intializes a new instance of the <see cref="EditorToolBaseUIElement"/> class.
		/// </summary>
		/// <param name="parent">The parent element.</param>
		/// <param name="tool">The tool associated with this element.</param>
		public EditorToolBaseUIElement(UIElement parent, ToolBase tool) : base(parent)
		{
			this.PrimaryContext = tool;
		}

		/// <summary>
		/// The capacity of the child element array.
		/// </summary>
		protected override int ChildElementArrayCapacity { get { return 2; } }

		/// <summary>
		/// Gets the cursor for the UIElement.
		/// </summary>
		public override Cursor Cursor
		{
			get
			{						
				if ( this.ToolbarsManager == null )				
					return base.Cursor;	
			
				// A resize cursor is shown only for the tool being resized: north-south for a
				// vertical tool, east-west for a horizontal one.
				if ( this.ToolbarsManager.ToolBeingResized == this.Tool )
				{
					if ( this.Tool.IsVertical )
						return this.ToolbarsManager.CustomizeToolResizeCursorNS;
					else
						return this.ToolbarsManager.CustomizeToolResizeCursorEW;
				}

				return base.Cursor;
			}
		}

		/// <summary>
		/// Intended to be overridden in derived classes. Called by the framework
		/// to draw the parent UIElement's background. The default implementation
		/// of this method does nothing. This method will be called just after
		/// any border fill color has been drawn (if applicable) but just before 
		/// any viewstyle specific image background has been drawn.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
		{
		}

		/// <summary>
		/// Called by the framework to initialize an AppearanceData object with the attributes resolved by this element.
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// the left button state is not used since the user may change
			// buttons after dragging has started on the tool
			this.Tool.ResolveAppearance(false,
				ref appearance, ref requestedProps, this.Tool.DrawAsActive,
				false
				);
		}

		/// <summary>
		/// Called after the element has be drawn in the buffer
		/// </summary>
		/// <param name="drawParams">UIElementDrawParams structure used to draw the element</param>
		protected override void OnAfterDraw(ref UIElementDrawParams drawParams)
		{
			if (this.ToolbarsManager == null)
				return;

			// The selection rectangle is drawn for the tool being customized except while that
			// tool is being resized.
			if (this.ToolbarsManager.CustomizingTool(this.Tool) &&
				this.ToolbarsManager.ToolBeingResized != this.Tool)
			{
				this.ToolbarsManager.DrawToolSelectionRect(this, ref drawParams, this.Tool);
			}

			if (this.ToolbarsManager.ShouldDisplayInsertionPoint(this.Tool, this) )
			{
				UltraToolbarsManager.DrawToolDragInsertionPoint(
					!this.Tool.IsArrangedVertically,
					this.ToolbarsManager.DrawInsertionPointAtFarEnd, this, ref drawParams);
			}
		}

		/// <summary>
		/// Called when left-mouse button is clicked on the element.
		/// </summary>
		protected override void OnClick()
		{
			if (this.leftButtonDown == false)
				return;

			if (this.Tool == null ||
				this.ToolbarsManager == null)
				return;

			
			if (this.ToolbarsManager.Customizing)
				return;

			// validate that we should raise the click event
			if ( this.Tool.IsToolInEditMode == true || this.Tool.CanEnterEditMode == true ||
				 this.Tool.EnabledResolved == false )
				 return;

			// update the count in the tool
			this.Tool.IncrementClickCount();

			// raise the internal tool click message on the tool
			this.Tool.OnToolClick();
		}

		/// <summary>
		/// Called when the element is double clicked.
		/// </summary>
		/// <param name="adjustableArea">Flag that indicates whether the point at which the element was double clicked is within the elements adjustable area.</param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
			EditorToolBase et = this.Tool as EditorToolBase;

			// When an editor tool is put into edit mode, it's no longer visible and its element
			// is invisible. Therefore, fire the ToolDoubleClick event if the tool has entered
			// edit mode. This way we'll emulate the ToolClick events.
			//
			if ( null != et && null != this.ToolbarsManager && ! this.ToolbarsManager.Customizing 
				&& et.CanRaiseToolDoubleClick )
			{
				this.ToolbarsManager.FireEvent( ToolbarEventIds.ToolDoubleClick, new ToolEventArgs(this.Tool) );
			}
			else
				base.OnDoubleClick( adjustableArea );
		}

		/// <summary>
		/// Called when any mouse button is pressed down while over the element.
		/// </summary>
		/// <param name="e">MouseEventArgs structure containing information about the mouse event.</param>
		/// <param name="adjustableArea">Flag that indicates whether the point at which the element was double clicked is within the elements adjustable area.</param>
		/// <param name="captureMouseForElement">Reference to an UIElement which should receive mouse capture.</param>
		/// <returns>True if the mouse down is handled, false otherwise.</returns>
		/// <remarks>
		/// <para class="body">
		/// Override this in derived classes to take action when mouse down occurs on a UIElement. For instance, in the CheckEditorUIElement the state of the checkbox is toggled when this event occurs. The MouseEventArgs will indicate which button was pressed.
		/// </para>
		/// </remarks>
		protected override bool OnMouseDown(System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			// The left-button state is recorded before the early returns so OnClick, which only
			// acts after a left press, sees the latest press even when customizing.
			this.leftButtonDown = (e.Button & MouseButtons.Left) == MouseButtons.Left;

			if ( this.ToolbarsManager == null )
				return true;
			
			if ( this.ToolbarsManager.Customizing )
				return true;

			// tool can enter edit mode
			//
			if ( leftButtonDown )
			{
				if ( this.Tool != null && this.Tool.CanEnterEditMode )
				{
					// if the click doesn't occur on the embeded control the DoEdit should occur.
					// otherwise, allow the editor to pass it's own
					if (	this.editorElement == null || 
							!this.editorElement.Contains( new Point( e.X, e.Y ) ) )
					{
						this.Tool.EnterEditMode( EnterEditModeSource.ClickOnLabel, false, true );
					}
				}

				// Returning false after any left press, whether or not edit mode was entered,
				// keeps the base class from handling or capturing the press; only other buttons
				// reach the base method.
				return false;
			}


			// call the base method
			return base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);
		}

		/// <summary>
		/// Called when the mouse enters the element.  This typically occurs when the mouse is moved over the element or when an element is repositioned under the mouse.
		/// </summary>
		protected override void OnMouseEnter()
		{
			if ( this.ToolbarsManager == null )
				return;
			
			if ( this.ToolbarsManager.Customizing )
				return;

			// Disallow this functionality while the tool is being edited.
			//
			if ( null != this.ToolbarsManager.ToolBeingEdited
				&& ! object.ReferenceEquals( this.ToolbarsManager.ToolBeingEdited, this.Tool ) )
				return;

			this.Tool.DisplayToolTip();

			if ( false == this.Tool.CanActivate )
				return;

			this.ToolbarsManager.InternalSetActiveTool( this.Tool, true, false );

			// InternalSetActiveTool may decline to activate this tool, so submenus are closed only
			// when this tool actually became the active tool.
			if ( this.ToolbarsManager.ActiveTool == null || ! this.ToolbarsManager.ActiveTool.Equals( this.Tool ) )
				return;

			// now close any popup submenus without closing the root pop up tool
			// and without releasing the toolbar capture
			//
			this.ToolbarsManager.AllowToolbarCaptureRelease = false;
			try
			{
				if ( null != this.Tool.OwningToolbarInternal.QuickCustomizeTool 
					&& this.Tool.OwningToolbarInternal.QuickCustomizeTool.IsOpen )
				{
					this.Tool.OwningToolbarInternal.QuickCustomizeTool.MenuAgent.CloseDropDown( true );
				}
				else
					this.Tool.OwningToolbarInternal.CloseOpenSubmenuTools( this.Tool, true );
			}
			finally
			{
				this.ToolbarsManager.AllowToolbarCaptureRelease = true;
			}
			base.OnMouseEnter ();
		}

		/// <summary>
		/// Called when the mouse hovers over an element.
		/// </summary>
		/// <remarks>
		/// <p class="body">This event is only fired after the mouse has hovered over the element in the same location for a sysetm specific amount of time.</p>
		/// </remarks>
		protected override void OnMouseHover()
		{
			// turn on a flag so that when the tooltip timer fires,
			// we immediately show the tooltip
			this.ToolbarsManager.ImmediateToolTipDisplayMode = true;

			// show the tooltip immediately over the tool if there is no
			// currently active tool
			//
			if ( null == this.ToolbarsManager.ActiveTool )
				this.Tool.DisplayToolTip( );
			
			return;
		}

		/// <summary>
		/// Called when the mouse leaves the element.  Typically fired when the mouse is moved off of the element or when an element is moved out from underneath of the mouse.
		/// </summary>
		protected override void OnMouseLeave()
		{
			if ( null == this.ToolbarsManager || this.ToolbarsManager.Customizing )
				return;

			this.Tool.HideToolTip();

			// turn off the highlighting
			this.ToolbarsManager.ImmediateToolTipDisplayMode = false;

			// A disabled tool, or any tool while some tool is being edited, keeps its active state
			// and skips the base leave handling.
			if ( ! this.Tool.EnabledResolved || this.ToolbarsManager.ToolBeingEdited != null )
				return;

			base.OnMouseLeave ();

			if ( this.Tool.EnabledResolved )
			{
				// If this tool or its underlying tool is in fact active then we need
				// to make the active tool null. When this.Tool does not equal the
				// active tool it could be a child tool of a popup tool that is a
				// different tool instance than the active tool.
				//
				if ( this.ToolbarsManager.ActiveTool == this.Tool || this.ToolbarsManager.ActiveTool == this.Tool.UnderlyingTool )
				{
					// We should not deactivate the tool if the toolbar with capture is 
					// this tools owning toolbar. This would happen if we are navigating 
					// through a pop menu and we hover over the tool that contains it.
					//
					if ( ! this.Tool.OwnerIsToolbarInternal ||
						!object.ReferenceEquals( this.Tool.OwningToolbarInternal,
						this.ToolbarsManager.ToolbarWithCapture ) )
					{
						this.ToolbarsManager.InternalSetActiveTool( this.Tool, false, false );
					}
				}
			}
		}

		/// <summary>
		/// Called when the mouse moves while in the elements rect
		/// </summary>
		/// <param name="e">MouseEventArgs structure containing information about the mouse event.</param>
		protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
		{
			if ( this.ToolbarsManager == null )
				return;
			
			if ( this.ToolbarsManager.Customizing )
				return;

			this.Tool.DisplayToolTip();		

			base.OnMouseMove (e);

			return;
		}

		/// <summary>
		/// Determines if the Point, which is in client coordinates relative to the UIElement passed in, is located in the adjustable area.
		/// </summary>
		/// <param name="point">The point to check.</param>
		/// <returns>True if the point is in the element's adjustable area, otherwise false.</returns>
		public override bool PointInAdjustableArea( Point point )
		{
			// Only the edges along the resize direction count as adjustable: top and bottom for a
			// vertical tool, left and right otherwise, matching CanResizeHeight and
			// CanResizeWidth.
			if ( this.Tool.IsVertical )
			{
				return UltraToolbarsManager.PointInToolResizeArea( ToolResizeEdges.Top | ToolResizeEdges.Bottom, this.Rect, point );
			}
			else
			{
				return UltraToolbarsManager.PointInToolResizeArea( ToolResizeEdges.Left | ToolResizeEdges.Right, this.Rect, point );
			}
		}

		/// <summary>
		/// Returns the UIRole for the element.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				ToolBase tool = this.Tool;
				return null != tool ? tool.UIRoleOnToolbars : null;
			}
		}

		/// <summary>
		/// Indicates whether the element wants to be notified when the mouse pauses over this element.
		/// </summary>
		protected override bool WantsMouseHoverNotification
		{
			get
			{
				// don't do anything if the tools doesn't have a toolbarmanger, or if customizing
				if ( ( null == this.ToolbarsManager ) || ( this.ToolbarsManager.Customizing ) )
					return false;

				// if there is no tool, or the tool has a drop down, then bail
				return null == this.Tool || null == this.Tool.PopupTool;
			}
		}

		/// <summary>
		/// Positions the child elements of the UIElement.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Use the rectinsideborders since we might be in vertical orientation
			// and we need to adjust the top/left for the borders.
			//
			Rectangle rect = this.RectInsideBorders;
			// The 1-pixel inset on each side keeps the caption and editor off the border, so a
			// 100x20 inner rect becomes 98x18.
			rect.Inflate(-1, -1);

			// Existing children are read before the cached collection is cleared so the existing
			// text element can be reused instead of built again.
			UIElementsCollection childElements = this.ChildElements;		
			// reset the cached child elements collection
			childElementsCollection = null;

			if ( this.Tool.InstanceDisplaysText )
			{
				string textValue = this.Tool.CaptionResolved;

				// Position the main text element
				//
				if ( textValue != null && textValue.Length > 0 )
				{
					TextUIElement textElem = 
						(TextUIElement)UIElement.ExtractExistingElement( childElements, typeof( TextUIElement ), true );

					if (null == textElem)
						textElem = new TextUIElement( this, textValue);
					else
					{
						// Set the text in general so it will call the text changed.
                        textElem.Text = textValue;
					}

					textElem.HotkeyPrefix = this.Tool.HotkeyPrefix;

					// make another temp rectangle to take the size of the text
					//
					Rectangle textRect = rect;

					// render the embede AppearanceData and then measure the text
					AppearanceData appData = new AppearanceData();
					AppearancePropFlags requestedFlags = AppearancePropFlags.ForeColor | AppearancePropFlags.FontData;
					
					// Get the render appearance structure
					this.Tool.ResolveAppearance( 
						true, ref appData, ref requestedFlags, this.Tool.DrawAsActive, this.Tool.IsPressed );
					
					// For a vertical tool the measured width becomes the caption's height because
					// the text runs along the vertical axis.
					Size measureRect = this.Tool.MeasureString( ref appData, null, textValue );
					
					if ( ! this.Tool.IsVertical )
					{
						// Position the text
						//
						textRect.Width = measureRect.Width;

						// Now position truely position the text and the editor element
						//
						rect.X = textRect.Right + this.ToolbarsManager.Metrics.EditorLabelPadding;
						// The editor takes what remains after the caption and the label padding:
						// with a width of 98, a caption 40 wide and padding of 3, the editor
						// starts 43 pixels in and is 55 wide.
						rect.Width -= ( textRect.Width + this.ToolbarsManager.Metrics.EditorLabelPadding );
					}
					else
					{
						// Position the text
						//
						textRect.Height = measureRect.Width;

						// Now position truely position the text and the editor element
						//						
						rect.Y = textRect.Bottom + this.ToolbarsManager.Metrics.EditorLabelPadding;
						rect.Height -= ( textRect.Height + this.ToolbarsManager.Metrics.EditorLabelPadding );
					}

					textElem.Vertical = this.Tool.IsVertical;
					textElem.Rect = textRect;

					// Finally add the Text Element
					//
					this.ChildElements.Add( textElem );   
				}
			}
			
			// Position the editor element
			if ( this.editorElement == null )
				this.editorElement = new ToolEditorAreaUIElement( this );

			// The editor element is created once and reused, and it is always added, even when
			// there is no caption.
			this.editorElement.Rect = rect;
			this.ChildElements.Add( this.editorElement );
			
		}

		/// <summary>
		/// The editor tool associated with this element.
		/// </summary>
		public ToolBase Tool
		{
			get { return this.PrimaryContext as ToolBase; }
		}

		/// <summary>
		/// The toolbar manager associated with this element.
		/// </summary>
		public UltraToolbarsManager ToolbarsManager
		{
			// This property dereferences Tool without a check, so PrimaryContext must be a
			// ToolBase before any member that reads ToolbarsManager is used.
			get { return this.Tool.ToolbarsManager; }
		}


		internal void InitializeElement( ToolBase tool )
		{
			this.PrimaryContext = tool;
		}


		#region IProvideElementResizeInfo impl

		/// <summary>
		/// Indicates wether the height can be resized on a per element basis. This is supported only for tools whose parent toolbar IsDockedVertically.
		/// </summary>
		bool	IProvideToolElementResizeInfo.CanResizeHeight
		{
			get
			{
				return (this.Tool.IsVertical);
			}
		}

		/// <summary>
		/// Indicates wether the width can be resized on a per element basis. This is supported only for tools whose parent toolbar IsDockedHorizonally.
		/// </summary>
		bool	IProvideToolElementResizeInfo.CanResizeWidth
		{
			get
			{
				return (this.Tool.IsVertical == false);
			}
		}
		#endregion //End IProvideToolElementResizeInfo impl
	}
	#endregion EditorToolBaseUIElement Class

	#region TextBoxToolUIElement Class

	/// <summary>
	/// The element for a textbox tool.
	/// </summary>
	public class TextBoxToolUIElement : EditorToolBaseUIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="TextBoxToolUIElement"/> class.
		/// </summary>
		/// <param name="parent">The parent element.</param>
		/// <param name="tool">The TextBoxTool object associated with this element.</param>
		public TextBoxToolUIElement(UIElement parent, ToolBase tool) : base(parent, tool) 
		{}

	}
	#endregion // TextBoxToolUIElement Class
	
	#region ComboBoxToolUIElement Class

	/// <summary>
	/// The element for a combo box tool.
	/// </summary>
	public class ComboBoxToolUIElement : TextBoxToolUIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="ComboBoxToolUIElement"/> class.
		/// </summary>
		/// <param name="parent">The parent element.</param>
		/// <param name="tool">The ComboBoxTool object associated with this element.</param>
		public ComboBoxToolUIElement(UIElement parent, ToolBase tool) : base(parent, tool) 
		{
		}
	}
	#endregion ComboBoxToolUIElement Class
}
