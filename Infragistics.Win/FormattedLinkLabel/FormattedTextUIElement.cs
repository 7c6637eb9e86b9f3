using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Text;
using Infragistics.Shared;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.FormattedLinkLabel
{
	#region FormattedTextUIElement
	/// <summary>
	/// Represents a single line of a portion of text which the user can click on for an action.
	/// </summary>
	public class FormattedTextUIElement : SectionUIElement
	{
		#region Static Variables

		/// <summary>
		/// A static switch shared by all instances; when set, child text is drawn with
		/// anti-aliasing.
		/// </summary>
		public static bool EDITING_SUPPORTED;

		#endregion
		
		#region Private Variables
        #region InternalFormattedLinkLabelOwner

		private InternalFormattedLinkLabelOwner internalOwner;

		#endregion
        
		private FormattedTextUIStateInfo			uiStateInfo;
		private ParsedFormattedTextValue			formattedTextValue;
		private bool								isDataFullyVisible;
		/// <summary>
		/// Set only by a mouse down that this element handles, so OnClick acts only on a click that
		/// started here.
		/// </summary>
		private bool								processNextClick;

		#endregion //Private Variables

        #region Constructor
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">The parent element for this element.</param>
		public FormattedTextUIElement( UIElement parent ) : base( parent )
		{
		}
		#endregion //Constructor

		#region Internal Methods
		#region InternalSetParent
		internal void InternalSetParent( UIElement parent )
		{
			// Sets the parent field directly, so the element can move between this element and the
			// scroll container without being recreated.
			this.parentElement = parent;
		}
		#endregion //InternalSetParent
		#endregion //Internal Methods

		#region Internal Properties

		#region UIStateInfo

		/// <summary>
		/// Returns the <see cref="FormattedTextUIStateInfo"/> instance associated with the <see cref="FormattedTextUIElement"/>.
		/// </summary>
		internal override FormattedTextUIStateInfo UIStateInfo
		{
			get
			{
				if ( null == this.uiStateInfo )
					this.uiStateInfo = new FormattedTextUIStateInfo( this );

				return this.uiStateInfo;
			}
		}

		#endregion //UIStateInfo

		#region Value

		/// <summary>
		/// Gets / sets the parsed formatted text value.
		/// </summary>
		public ParsedFormattedTextValue Value
		{
            get
			{ 
				return this.formattedTextValue;
			}
            set
			{
                // Compared by reference; assigning the same instance again does not re-initialize.
                // Null initializes with a null root, which trips the debug assert in Initialize.
                if ( this.formattedTextValue != value )
				{
                    this.formattedTextValue = value;

					// Initialize this element, passing it a reference to the root.
					this.Initialize( value != null ? value.RootNode : null );
				}
			}
		}

		#endregion //Value

        #region LinkLabelOwner

		internal IFormattedLinkLabelOwner LinkLabelOwner
		{
			get
			{
				// Outside an embeddable link editor, a lazily created internal owner supplies
				// appearance, font and enabled state.
				FormattedLinkEmbeddableUIElement emElem =
					( FormattedLinkEmbeddableUIElement ) this.GetAncestor( typeof( FormattedLinkEmbeddableUIElement ) );

				// If the FormattedLinkEmbeddableUIElement was found, return it.
                if (null != emElem)
                    return emElem.LinkEditorInfo;
                else
                {
                    // Otherwise, create the internal owner if needed.
                    if (null == this.internalOwner)
                        this.internalOwner = new InternalFormattedLinkLabelOwner(this);

                    // Return it.
                    return this.internalOwner;
                }
			}
		}
        #endregion LinkLabelOwner
        
		#region FormattedTextElem

		/// <summary>
		/// Gets the parent formatted text elem.
		/// </summary>
		/// <value>The parent formatted text elem.</value>
		[EditorBrowsable(EditorBrowsableState.Never)]
		internal override FormattedTextUIElement FormattedTextElem
		{
			get
			{
				return this;
			}
		}

		#endregion FormattedTextElem

		#endregion //Internal Properties

		#region Public Properties

		#region IsDataFullyVisible

		/// <summary>
		/// Gets a value indicating whether this instance is all the formatted text visible.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is all the formatted text visible; otherwise, <c>false</c>.
		/// </value>
		public bool IsDataFullyVisible
		{
			get
			{
				return this.isDataFullyVisible;
			}
		}

		#endregion IsDataFullyVisible

		#endregion //Public Properties

		#region Base Overrides

		#region ClipChildren

		/// <summary>
		/// Returns true if the child elements should be clipped at the Rect of the element. 
		/// </summary>
		protected override bool ClipChildren
		{
			get { return true; }
		}
		#endregion //ClipChildren

        #region PositionChildElements
        /// <summary>
        /// Overridden. Positions the child elements.
        /// </summary>
        protected override void PositionChildElements()
        {
			ParsedFormattedTextValue parsedFormattedTextValue = this.Value;

			UIElementsCollection tempChildElementsCollection = this.childElementsCollection;
			// The old children are detached and disposed only after the nodes have positioned the
			// new elements, so the node code cannot see stale children.
			this.childElementsCollection = null;

			Size fullNodeSize = Size.Empty;

			// A null value counts as fully visible; otherwise the root node reports visibility and
			// the full size of the content.
			this.isDataFullyVisible = parsedFormattedTextValue == null
				|| parsedFormattedTextValue.RootNode.PositionElements( this.LinkLabelOwner,
																	this,
																	out fullNodeSize );

			if ( tempChildElementsCollection != null )
				tempChildElementsCollection.DisposeElements();

			// The client size is grown to the content size, never shrunk below the visible rect;
			// for example, a rect of 100x20 with content 250x18 gives 250x20.
			ScrollableAreaUIElement scrollableAreaUIElement = 
				( this.Parent != null ? this.Parent.Parent : null ) as ScrollableAreaUIElement;
			if ( scrollableAreaUIElement != null && this == scrollableAreaUIElement.ClientElem )
			{
				Size tempClientElemSize = this.Rect.Size;

				tempClientElemSize.Width = Math.Max( tempClientElemSize.Width, fullNodeSize.Width );
				tempClientElemSize.Height = Math.Max( tempClientElemSize.Height, fullNodeSize.Height );

				scrollableAreaUIElement.ChangeClientElemSize( tempClientElemSize );
			}

            // Call the base implementation.
            base.PositionChildElements();
        }
        #endregion //PositionChildElements

		#region OnMouseMove

		/// <summary>
		/// Called when the mouse is moved over this element.
		/// </summary>
		/// <param name="e">The argument representing the mouse event.</param>
		protected internal override void OnMouseMove( MouseEventArgs e )
		{
			base.OnMouseMove( e );

			// Get the location.
			Point pt = new Point( e.X, e.Y );

			// Get the element under the mouse
			UIElement elemUnderMouse = this.ElementFromPoint( pt, UIElementInputType.MouseClick );

			// Call OnMouseMove so that the InternalFormattedTextState can do its thing.
			this.UIStateInfo.OnMouseMove( elemUnderMouse, e );
		}

		#endregion OnMouseMove

		#region OnMouseLeave

		/// <summary>
		/// Called when the mouse is moved off of this element.
		/// </summary>
		protected internal override void OnMouseLeave()
		{
			// Call the uiStateInfo's SyncElemUnderMouse with a null value, so that it can
			// synchronize it's elemUnderMouse member with the hierarchy for correct
			// nofication of when light lines need to be drawn.
			this.UIStateInfo.SyncElemUnderMouse( null );

			// Allow the default behavior to occur.
			base.OnMouseLeave();
		}

		#endregion OnMouseLeave

		#region OnClick

		/// <summary>
		/// Called when this element detects it has been clicked.
		/// </summary>
		protected internal override void OnClick()
		{
			// The flag is cleared before handling so that each mouse down causes at most one click
			// action.
			if ( this.processNextClick )
			{
                this.processNextClick = false;

				// Determine the UIElement under the mouse, which is used to account
				// for multiple nodes being represented by a single element hierarchy.
				Point pt = this.Control.PointToClient( Control.MousePosition );

                // Should only use this if there is some UIElement under the point, which
                // could possibly not be if the control doesn't have an element assigned to it.
				UIElement elemUnderMouse = this.ElementFromPoint( pt, UIElementInputType.MouseClick );

				if ( elemUnderMouse != null )
					this.UIStateInfo.OnElementClicked( elemUnderMouse );
			}

            // Call the base.
			base.OnClick();
		}
		#endregion //OnClick

		#region OnMouseDown

		/// <summary>
		/// Called when the mouse is pressed down while over this element.
		/// </summary>
		/// <param name="mouseArgs">Event arguments representing the mouse button.</param>
		/// <param name="adjustableArea">
		/// Indicates that the mouse was pressed on the panel of an UltraPanel that has 
		/// BorderStyle set to Dialog or an UltraPanel that exists in the ControlAreaElement of
		/// a preview window.
		/// </param>
		/// <param name="captureMouseForElement">
		/// The UI Element that will receive all MouseMove/Up/Down values. If you don't set this,
		/// the element will not recieve the OnMouseUp or OnMouseMove event.
		/// </param>
		protected internal override bool OnMouseDown( MouseEventArgs mouseArgs
													, bool adjustableArea
														, ref UIElement captureMouseForElement )
		{
			this.processNextClick = false;

            FormattedTextUIStateInfo uiInfo = this.UIStateInfo;

            Point pt = new Point(mouseArgs.X, mouseArgs.Y);

			UIElement elemUnderMouse = this.ElementFromPoint( pt, UIElementInputType.MouseDownUp );

            // Should only use this if there is some UIElement under the point, which
            // could possibly not be if the control doesn't have an element assigned to it.
            // For now exit if there is no UIElement
			if ( ( null == elemUnderMouse ) )
			{
				this.processNextClick = false;
				return base.OnMouseDown( mouseArgs, adjustableArea, ref captureMouseForElement );
			}

			// Without a node under the mouse, the default handling runs.
			NodeBase nodeUnderMouse = FormattedTextUIStateInfo.GetNode( elemUnderMouse );

			if ( null == nodeUnderMouse )
				return base.OnMouseDown( mouseArgs, adjustableArea, ref captureMouseForElement );

			bool overActionablePortion = nodeUnderMouse.HasMouseActionAt( uiInfo, elemUnderMouse, mouseArgs );

			// allow the default message processing to occur
			bool eatMessage = true;

			bool notifyParentElement = true;
			EmbeddableMouseDownEventArgs tempEmbeddableMouseDownEventArgs = null;
			EmbeddableUIElementBase firstAncestor =
				(EmbeddableUIElementBase)this.GetAncestor( typeof( EmbeddableUIElementBase ) );

			if ( firstAncestor != null )
			{
				// A link press is first offered to the embeddable owner, which may clear
				// EatMessage or NotifyParentElement.
				if ( overActionablePortion &&
					firstAncestor.Owner.IsActionableAreaSupported( firstAncestor.OwnerContext, EmbeddableEditorOwnerBase.ActionableArea.Link ) )
				{
					tempEmbeddableMouseDownEventArgs = new EmbeddableMouseDownEventArgs( 
																firstAncestor, 
																EmbeddableClickEventArgs.EmbeddableElementType.Link,
																mouseArgs );

					tempEmbeddableMouseDownEventArgs.EatMessage = eatMessage;
					tempEmbeddableMouseDownEventArgs.NotifyParentElement = notifyParentElement;

					firstAncestor.RaiseMouseDownEvent( tempEmbeddableMouseDownEventArgs );

					eatMessage = tempEmbeddableMouseDownEventArgs.EatMessage;
					notifyParentElement = tempEmbeddableMouseDownEventArgs.NotifyParentElement;
				}
				else if ( ! firstAncestor.IsInEditMode )
				{
					eatMessage = false;
				}
			}

			if ( eatMessage )
			{
				bool wantsMouseActions;
				uiInfo.OnElementMouseDown( elemUnderMouse, mouseArgs, out wantsMouseActions );

				// The mouse is captured only when the node wants the move and up events.
				if ( wantsMouseActions )
					captureMouseForElement = this;

                this.processNextClick = true;
                
				return true;
			}

            // When the owner asked not to notify the parent, true is returned without calling the
            // base.
            if ( !notifyParentElement )
				return true;

			return base.OnMouseDown(mouseArgs, adjustableArea, ref captureMouseForElement);
		}
		#endregion //OnMouseDown

		#region OnMouseUp

		/// <summary>
		/// Overridden. Notification that the mouse button has been released while this
		/// object already has the mouse captured.
		/// </summary>
		/// <param name="e">Event arguments representing the mouse button.</param>
		protected internal override bool OnMouseUp(MouseEventArgs e)
		{
			// Determine the mouse location.
			Point mouseLocation = new Point(e.X, e.Y);

			// Get the element at the mouse location used to
			// determine the node under the mouse.
			UIElement elemUnderMouse = this.ElementFromPoint(mouseLocation, 
				UIElementInputType.MouseClick);

			FormattedTextUIStateInfo uiInfo = this.UIStateInfo;

			// elemUnderMouse can be null here; it is passed as is.
			uiInfo.OnElementMouseUp(elemUnderMouse, e);

			return base.OnMouseUp( e );
		}
		#endregion //OnMouseUp

        #region DrawChildElements
		/// <summary>
		/// Draws the child elements.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawChildElements( ref UIElementDrawParams drawParams )
		{
			if ( !EDITING_SUPPORTED )
			{
				// Call the base implementation.
				base.DrawChildElements(ref drawParams);
				return;
			}

			// The caller's text hint is restored in finally so later drawing on the shared
			// Graphics is not affected.
			TextRenderingHint previousTextRenderingHint = drawParams.Graphics.TextRenderingHint;

			try
			{
				// Set the TextRenderingHint to the most accurate value.
				drawParams.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias;

				// Call the base implementation.
				base.DrawChildElements(ref drawParams);
			}
			finally
			{
				// Restore the TextRenderingHint.
				drawParams.Graphics.TextRenderingHint = previousTextRenderingHint;
			}
		}
		#endregion //DrawChildElements

        #region OnAfterDraw
		/// <summary>
		/// Called after this element has been drawn.
		/// </summary>
		/// <param name="defaultDrawParams"></param>
		protected override void OnAfterDraw( ref UIElementDrawParams defaultDrawParams )
		{
			// Cached state is cleared after every paint, so it lasts only one draw pass.
			if ( this.UIStateInfo != null )
				this.UIStateInfo.ClearCache();

			base.OnAfterDraw( ref defaultDrawParams );
		}
		#endregion	//OnAfterDraw
		#endregion //Base Overrides

        #region InternalFormattedLinkLabelOwner
		internal class InternalFormattedLinkLabelOwner : IFormattedLinkLabelOwner
		{
			private FormattedTextUIElement formattedTextElem;

			/// <summary>
			/// Initializes a new <see cref="InternalFormattedLinkLabelOwner" />.
			/// </summary>
			/// <param name="formattedTextElem"></param>
			internal InternalFormattedLinkLabelOwner( FormattedTextUIElement formattedTextElem )
			{
				this.formattedTextElem = formattedTextElem;
			}

			// Implement IFormattedLinkLabelOwner
			public void ResolveAppearance( ref AppearanceData appData, ref ResolveAppearanceContext info )
			{
				// Only resolve if the context is of context value 0.
                // Context 0 means it's being resolved for NodeText or NodeTextLine.
                if (0 == (int)info.context)
                    this.formattedTextElem.InitAppearance( ref appData, ref info.flags );
			}
			
			/// <summary>
			/// With no host to notify, link clicks are ignored and links are never shown as
			/// visited.
			/// </summary>
			public void OnLinkClicked( NodeAnchor node )
			{
			}
			
			public bool IsLinkVisited( NodeAnchor node )
			{
				return false;
			}
			
			public Font BaseFont
			{
				get
				{
					// The base font comes from the hosting control; this requires Control to be
					// non-null.
					return this.formattedTextElem.Control.Font;
				}
			}

			public bool IsEnabled
			{
				get
				{
					// Return whether the parent formatted text element is enabled.
					return this.formattedTextElem.Enabled;
				}
			}

			public bool AreLinksSupported
			{
				get
				{
					// Internal owner always supports links.
					return true;
				}
			}

			public FormattedTextUIElement FormattedTextElem
			{
				get
				{
					return this.formattedTextElem;
				}
			}
		}
		#endregion //InternalFormattedLinkLabelOwner
	}
	#endregion //FormattedTextUIElement
}
