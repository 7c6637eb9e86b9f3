using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;

namespace Infragistics.Win.FormattedLinkLabel
{
	#region FormattedLinkEmbeddableUIElement Class
	/// <summary>
	/// Embeddable element for the formatted link editor; hosts a FormattedTextUIElement, wrapped in
	/// a scrollable area only while this element is the one being edited, plus any edit button
	/// elements.
	/// </summary>
	public class FormattedLinkEmbeddableUIElement : Infragistics.Win.UltraWinEditors.EmbeddableEditorButtonUIElementBase
	{
		#region Private Data Members
        
		/// <summary>
		/// Created lazily on first access and re-initialized in place by Initialize, so the same
		/// instance survives element reuse.
		/// </summary>
		private LinkEditorInfo linkEditorInfo;
		private FormattedTextUIElement formattedTextElem;
		/// <summary>
		/// Re-entrancy guard for PositionChildElements; SyncOwnerInfo also reads it to avoid
		/// dirtying child elements while positioning is in progress.
		/// </summary>
		private bool inPositionChildElements;

		#endregion Private Data Members

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="FormattedLinkEmbeddableUIElement"/> class.
		/// </summary>
		/// <param name="parentElement">The parent element.</param>
		/// <param name="owner">The owner.</param>
		/// <param name="editor">The editor.</param>
		/// <param name="ownerContext">The owner context.</param>
		/// <param name="includeEditElements">if set to <c>true</c> [include edit elements].</param>
		/// <param name="reserveSpaceForEditElements">if set to <c>true</c> [reserve space for edit elements].</param>
		/// <param name="drawOuterBorders">if set to <c>true</c> [draw outer borders].</param>
		/// <param name="isToolTip">if set to <c>true</c> [is tool tip].</param>
		public FormattedLinkEmbeddableUIElement( UIElement parentElement
												, EmbeddableEditorOwnerBase owner
												, EmbeddableEditorBase editor
												, object ownerContext
												, bool includeEditElements
												, bool reserveSpaceForEditElements
												, bool drawOuterBorders 
													, bool isToolTip )
			: base( 
					parentElement
					, owner
					, editor
					, ownerContext
					, includeEditElements
					, reserveSpaceForEditElements
					, drawOuterBorders 
					, isToolTip )
		{
		}

		#endregion Constructor

		#region Properties and Methods

		#region LinkEditor

		/// <summary>
		/// Gets the link editor.
		/// </summary>
		/// <value>The link editor.</value>
		internal FormattedLinkEditor LinkEditor
		{
			// Hard cast: the editor must be a FormattedLinkEditor, otherwise this throws
			// InvalidCastException.
			get { return (FormattedLinkEditor)this.Editor; }
		}

		#endregion LinkEditor
		
		#region LinkEditorInfo

		/// <summary>
		/// Gets the link editor info.
		/// </summary>
		/// <value>The link editor info.</value>
		internal LinkEditorInfo LinkEditorInfo
		{
			get
			{
				if ( null == this.linkEditorInfo )
				{
					// Built from the current editor, owner and context; later changes reach it
					// only through Initialize below.
					this.linkEditorInfo = new LinkEditorInfo( this.LinkEditor, 
																this.Owner, 
																this.OwnerContext );
				}

				return this.linkEditorInfo;
			}
		}

		#endregion LinkEditorInfo

		#region EditInfo

		/// <summary>
		/// Gets the editor info.
		/// </summary>
		/// <value>The editor info.</value>
		internal EditInfo EditInfo
		{
			get
			{
				// Edit info is returned only when this exact element is the one the editor is
				// editing; another element of the same editor gets null.
				if ( this.IsInEditMode && null != this.LinkEditor.ElementBeingEdited
					&& object.ReferenceEquals( this.LinkEditor.ElementBeingEdited, this ) )
					return this.LinkEditor.EditInfo;
				
				return null;
			}
		}

		#endregion EditInfo

		#region DisplayStyle

		/// <summary>
		/// Gets the display style.
		/// </summary>
		/// <value>The display style.</value>
		internal EmbeddableElementDisplayStyle DisplayStyle
		{
			get
			{
				EmbeddableEditorOwnerBase owner = this.Owner;
				object ownerContext = this.OwnerContext;

				// Without an owner the style falls back to Standard, which makes DrawAsActive
				// false and skips the Office-style border logic.
				if ( null != owner )
					return owner.GetDisplayStyle( ownerContext );

				return EmbeddableElementDisplayStyle.Standard;
			}
		}

		#endregion DisplayStyle

		#region DrawAsActive

		/// <summary>
		/// Gets a value indicating whether [draw as active].
		/// </summary>
		/// <value><c>true</c> if [draw as active]; otherwise, <c>false</c>.</value>
		internal bool DrawAsActive
		{
			get
			{
				EmbeddableEditorBase editor = this.Editor;

				if ( null == editor )
					return false;

				EmbeddableElementDisplayStyle displayStyle = this.DisplayStyle;

				// The Standard style never draws as active; only the other display styles consult
				// the owner and hot tracking.
				if ( EmbeddableElementDisplayStyle.Standard != displayStyle )
				{
					bool bActive = false;

					// An explicit True or False from the owner wins; only Default falls through to
					// the hot-tracking check.
					DefaultableBoolean db = this.Owner.DrawAsActive( 
																	this.OwnerContext );
					if ( DefaultableBoolean.True == db )
						bActive = true;
					else
						if ( DefaultableBoolean.False == db )
						bActive = false;
					else
						if ( this.Owner.IsHotTrackingEnabled(this.OwnerContext ) )
					{
						// Hot tracking is judged on the outermost element of the editor's
						// embeddable type, so a nested element follows the mouse state of the
						// whole cell or editor.
						UIElement uiElement = this.GetAncestor( editor.GetEmbeddableElementType() );

						if ( null == uiElement )
							uiElement = this;

						if ( uiElement is EmbeddableUIElementBase )
						{
							if ( ( (EmbeddableUIElementBase)uiElement ).IsMouseOverElement )
								bActive = true;
						}
						else
						{
							// For an element that is not embeddable, the screen mouse position is
							// converted to client coordinates; this is skipped for a disposed
							// control or one without a handle, since PointToClient needs a live
							// handle.
							Point p = Control.MousePosition;
							Control control = this.Owner.GetControl( this.OwnerContext );

							if ( null != control 
								&& !control.IsDisposed
								&& control.IsHandleCreated )
							{
								p = control.PointToClient( p );

								if ( uiElement.ClipRect.Contains( p ) )
									bActive = true;
							}
						}
					}

					return bActive;
				}
				else
					return false;
			}
		}

		#endregion DrawAsActive
		
		#region FormattedTextElem

		/// <summary>
		/// Gets the formatted text elem.
		/// </summary>
		/// <value>The formatted text elem.</value>
		internal FormattedTextUIElement FormattedTextElem
		{
			get
			{
				if ( null == this.formattedTextElem )
					this.formattedTextElem = new FormattedTextUIElement( this );

				return this.formattedTextElem;
			}
		}

		#endregion FormattedTextElem
		
		#region Initialize

		/// <summary>
		/// Initializes the specified owner.
		/// </summary>
		/// <param name="owner">The owner.</param>
		/// <param name="editor">The editor.</param>
		/// <param name="ownerContext">The owner context.</param>
		/// <param name="includeEditElements">if set to <c>true</c> [include edit elements].</param>
		/// <param name="reserveSpaceForEditElements">if set to <c>true</c> [reserve space for edit elements].</param>
		/// <param name="drawOuterBorders">if set to <c>true</c> [draw outer borders].</param>
		/// <param name="isToolTip">if set to <c>true</c> [is tool tip].</param>
		public override void Initialize( EmbeddableEditorOwnerBase owner
														, EmbeddableEditorBase editor
														, object ownerContext
														, bool includeEditElements
														, bool reserveSpaceForEditElements
														, bool drawOuterBorders 
															, bool isToolTip )
		{
			// The base must run first so that Owner, Editor and OwnerContext are updated before
			// the cached info is re-initialized with the new values.
			base.Initialize( owner
								, editor
								, ownerContext
								, includeEditElements
								, reserveSpaceForEditElements
								, drawOuterBorders 
									, isToolTip );

			// Only an info object that already exists is refreshed; otherwise it is built lazily
			// with the new values on first access.
			if ( null != this.linkEditorInfo )
				this.linkEditorInfo.Initialize( (FormattedLinkEditor)editor, 
												owner, 
												ownerContext );
		}

		#endregion Initialize
 
		#region GetContext

		/// <summary>
		/// Returns the link editor when it is the requested context, otherwise the base context.
		/// </summary>
		/// <param name="type">The requested context type.</param>
		/// <param name="checkParentElementContexts">if set to <c>true</c> [check parent element contexts].</param>
		/// <returns>The context object.</returns>
		public override object GetContext( Type type, bool checkParentElementContexts )
		{
			// A null type, the editor type itself or any base type of it resolves to the link
			// editor; other types go to the base lookup.
			if ( null == type 
				|| typeof( FormattedLinkEditor ) == type 
				|| typeof( FormattedLinkEditor ).IsSubclassOf( type ) )
			{
				if ( null != this.LinkEditor )
					return this.LinkEditor;
			}

			return base.GetContext( type, checkParentElementContexts );
		}

		#endregion GetContext

		#region InitAppearance
		/// <summary>
		/// Called when [init appearance].
		/// </summary>
		/// <param name="appData">The app data.</param>
		/// <param name="requestedProps">The requested props.</param>
		protected override void InitAppearance(ref AppearanceData appData,
												  ref AppearancePropFlags requestedProps)
		{
			if ( this.IsToolTip )
				EmbeddableEditorBase.ApplyToolTipAppearance( ref appData, 
																ref requestedProps, 
																this );

			// Order matters: values already set in appData are kept, so the link style wins over
			// the display style, which wins over the themed area. Tooltip appearance is applied
			// before all of these.
			EmbeddableElementDisplayStyle displayStyle = this.DisplayStyle;

			// Resolve appearance for specific link style
			this.LinkEditorInfo.ResolveAppearance( ref appData,
													ref requestedProps );

			// merge in the editor appearance for the current display style
			EmbeddableEditorBase.MergeDisplayStyleAppearance(	displayStyle, 
																ref appData, 
																ref requestedProps );

			// merge in the themed area appearance
			EmbeddableEditorBase.MergeThemedEditAreaAppearance(	this, 
																ref appData,
                                                                ref requestedProps);
        }
		#endregion InitAppearance

		#region PositionChildElements
		/// <summary>
		/// Called when [position child elements].
		/// </summary>
		protected override void PositionChildElements()
		{
			// Positioning can be re-entered through SyncOwnerInfo or child positioning; the nested
			// call returns at once.
			if ( this.inPositionChildElements )
				return;
            
			this.inPositionChildElements = true;
			try
			{
				// Update our LinkEditorInfo object
				this.SyncOwnerInfo();

				Rectangle rectNoOuterBorders = this.Rect;

				FormattedLinkEditor linkEditor = this.LinkEditor;
				EmbeddableEditorOwnerBase owner = this.Owner;
				object context = this.OwnerContext;

				Size sizeTotalBorders = new Size( 0, 0 );
				linkEditor.AdjustForBorderAndPadding( owner, 
														context, 
														ref sizeTotalBorders );

				// The total border size is split evenly between the two sides; for example, a
				// width of 4 moves X by 2 and shrinks Width by 4.
				rectNoOuterBorders.X += sizeTotalBorders.Width / 2;
				rectNoOuterBorders.Width -= sizeTotalBorders.Width;

				rectNoOuterBorders.Y += sizeTotalBorders.Height / 2;
				rectNoOuterBorders.Height -= sizeTotalBorders.Height;

				ICollection tempButtonUIElementCollection = null;

				// Buttons are created before ChildElements is cleared so that existing button
				// elements can be reused; they are added back last and so sit on top.
				if ( IncludeEditElements || ReserveSpaceForEditElements )
					tempButtonUIElementCollection = this.CreateButtonElements( ref rectNoOuterBorders, 
																				this.IncludeEditElements, 
																				DisplayStyle, 
																				rectNoOuterBorders, 
																				ChildElements );
        
				
				ScrollableAreaUIElement scrollableAreaElem = null;
				if ( CanDisplayScrollbars )
					scrollableAreaElem = (ScrollableAreaUIElement)Infragistics.Win.UIElement.ExtractExistingElement( this.childElementsCollection, typeof( ScrollableAreaUIElement ), true );

				ChildElements.Clear();

				// The text element's value is refreshed from the editor info on every positioning
				// pass.
				this.FormattedTextElem.Value = this.LinkEditorInfo.Value;

				if ( CanDisplayScrollbars )
				{
					// An existing scrollable area is reused so its scroll position is kept between
					// passes.

					if ( null == scrollableAreaElem )
						scrollableAreaElem = new ScrollableAreaUIElement( this );

					scrollableAreaElem.Rect = rectNoOuterBorders;
					ChildElements.Add( scrollableAreaElem );

					this.FormattedTextElem.Rect = rectNoOuterBorders;
					scrollableAreaElem.ClientElem = this.FormattedTextElem;
					// The text element is re-parented into the scroll client container, so its
					// parent chain is scroll container, then scrollable area;
					// FormattedTextUIElement.PositionChildElements relies on this.
					this.FormattedTextElem.InternalSetParent( scrollableAreaElem.ClientContainerElem );
				}
				else
				{
					this.FormattedTextElem.InternalSetParent( this );
					this.FormattedTextElem.Rect = rectNoOuterBorders;
					ChildElements.Add( this.FormattedTextElem );
				}

				// add our buttonElements and add them to Child Elements
				if ( null != tempButtonUIElementCollection )
					foreach ( UIElement e in tempButtonUIElementCollection )
						ChildElements.Add( e );
			}
			finally
			{
				this.inPositionChildElements = false;
			}
		}
		#endregion //PositionChildElements

		#region CanDisplayScrollbars

		/// <summary>
		/// Gets a value indicating whether [can display scrollbars].
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [can display scrollbars]; otherwise, <c>false</c>.
		/// </value>
		private bool CanDisplayScrollbars
		{
			// Scrollbars exist only while this element is the one in edit mode.
			get
			{
				// When in edit mode, we'll display scrollbars for this editor so the user
				// can scroll across.
				EditInfo editInfo = this.EditInfo;
				if ( null != editInfo )
					return true;

				return false;
			}
		}
		#endregion CanDisplayScrollbars

		#region VerifyChildElements
		/// <summary>
		/// Method to try to verify (create if necessary) the specified child element.
		/// </summary>
		/// <param name="controlElement">Control element that this element is associated with.</param>
		/// <param name="recursive">If true, calls this method recursively on child elements, if false only call this method on the specified +element.</param>
		protected override void VerifyChildElements(ControlUIElementBase controlElement,
			bool recursive)
		{
			// cache off the dirty state before calling the base so that we can see if it'll get
			// cleaned up by the base
			bool childElementsOutOfSync = this.childElementsCollectionDirty;

			// The flag is captured before the base call because the base resets it once the
			// children are repositioned.
			base.VerifyChildElements(controlElement, recursive);

			// if the flag was set before calling the base, then we notify the EditInfo
			// that we've repositioned elements, if not we'll assume the cached
			// elements are still valid
			if (childElementsOutOfSync)
			{
				// EditInfo is told only after a real repositioning, so cached caret and selection
				// data is refreshed only when the elements actually changed.
				EditInfo editInfo = this.EditInfo;
				if (editInfo != null)
					editInfo.OnAfterPositionChildElements(this);
			}
		}
		#endregion //VerifyChildElements
        
		#region IsDataFullyVisible

		/// <summary>
		/// Gets a value indicating whether [is data fully visible].
		/// </summary>
		/// <value><c>true</c> if [is data fully visible]; otherwise, <c>false</c>.</value>
		public override bool IsDataFullyVisible
		{
			get
			{
				// The text element is found by a descendant search because it may be nested inside
				// the scrollable area.
				FormattedTextUIElement formattedTextElem = (FormattedTextUIElement)this.GetDescendant( typeof( FormattedTextUIElement ) );

				return ( null != formattedTextElem ) && formattedTextElem.IsDataFullyVisible;
			}
		}

		#endregion IsDataFullyVisible
		
		#region SyncOwnerInfo

		/// <summary>
		/// Synchronize the owner info.
		/// </summary>
		internal void SyncOwnerInfo()
		{
			this.SyncOwnerInfo( false );
		}

		internal void SyncOwnerInfo( bool forceRegetValueFromOwner )
		{
			// The flag is not reset before the finally block, so a sync made during positioning
			// cannot dirty the children at that time.
			bool renderInfoChanged = this.LinkEditorInfo.SyncOwnerInfo( forceRegetValueFromOwner );

			// Don't call this method if we are still in the code in the base class's PositionChildElements method because
			// it will dirty the child elements and that will fail the assert in VerifyChildElements
			if ( renderInfoChanged && !this.inPositionChildElements )
				this.DirtyChildElements( false );
		}

		#endregion SyncOwnerInfo

		#region OnBeforeDraw

		/// <summary>
		/// Called when [before draw].
		/// </summary>
		protected override void OnBeforeDraw()
		{
			// The owner info is synced before drawing so that value or appearance changes dirty
			// the children before painting.
			this.SyncOwnerInfo();

			base.OnBeforeDraw();
		}

		#endregion OnBeforeDraw
        
		#region OnDoubleClick

		/// <summary>
		/// Called when [double click].
		/// </summary>
		/// <param name="adjustableArea">if set to <c>true</c> [adjustable area].</param>
		protected internal override void OnDoubleClick( bool adjustableArea )
		{
			// A double-click over a button is reported with a flag so the owner can tell a button
			// double-click from one on the text.
			bool overADescendantButton = false;

			// determine if we're over one of the buttons
			EmbeddableEditorOwnerBase owner = this.Owner;
			if ( null != owner )
			{
				Control control = owner.GetControl( this.OwnerContext );
				if ( null != control && !control.IsDisposed )
				{
					Point pt = control.PointToClient( Control.MousePosition );

					UIElement descendantUIElement = this.ElementFromPoint( pt, UIElementInputType.MouseDoubleClick );
					ButtonUIElementBase buttonElem = descendantUIElement != null ? ( ButtonUIElementBase ) descendantUIElement.GetAncestor( typeof( ButtonUIElementBase ) ) : null;

					if ( null != buttonElem )
						overADescendantButton = true;
				}
			}

			// determine whether or not to send the message to the owner.
			EmbeddableUIElementBase firstAncestor = ( EmbeddableUIElementBase ) this.GetAncestor( this.Editor.GetEmbeddableElementType() );
			// The event is raised only when this element has an ancestor of the editor's
			// embeddable type, but it is raised on this element.
			if ( null != firstAncestor )
				this.RaiseDoubleClickEvent( this, overADescendantButton );
		}
        
		#endregion OnDoubleClick
        
		#region OnMouseDown

		/// <summary>
		/// Called when [mouse down].
		/// </summary>
		/// <param name="e">The <see cref="System.Windows.Forms.MouseEventArgs"/> instance containing the event data.</param>
		/// <param name="adjustableArea">if set to <c>true</c> [adjustable area].</param>
		/// <param name="captureMouseForElement">The capture mouse for element.</param>
		protected internal override bool OnMouseDown( MouseEventArgs e
														, bool adjustableArea
															, ref UIElement captureMouseForElement )
		{
			// In design mode the link and button handling is bypassed.
			if ( this.Owner != null && this.Owner.DesignMode )
				return base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );

			bool overADescendantButton = false;

			Point pt = new Point( e.X, e.Y );

			UIElement descendantUIElement = this.ElementFromPoint( pt,
																	UIElementInputType.MouseDownUp );
			ButtonUIElementBase buttonElem = descendantUIElement != null ? ( ButtonUIElementBase )descendantUIElement.GetAncestor( typeof( ButtonUIElementBase ) ) : null;

			if ( null != buttonElem )
				overADescendantButton = true;

			EmbeddableUIElementBase firstAncestor = ( EmbeddableUIElementBase )this.GetAncestor( this.Editor.GetEmbeddableElementType() );

			// The mouse down is handled only if the outermost embeddable ancestor reports it
			// handled; otherwise false is returned and the base is not called.
			if ( null != firstAncestor 
				&& firstAncestor.RaiseMouseDownEvent( 
														firstAncestor, 
														e, 
														overADescendantButton ) )
				return true;

			return false;
		}
        
		#endregion OnMouseDown
        
		#region OnMouseEnter

		/// <summary>
		/// Called when [mouse enter].
		/// </summary>
		protected internal override void OnMouseEnter()
		{
			base.OnMouseEnter();

			// make sure our children are set dirty so they get
			// a chance to be positioned again in case they want 
			// to act differently when the mouse is over the editor
			this.DirtyChildElements();
		}

		#endregion OnMouseEnter
		
		#region OnMouseLeave

		/// <summary>
		/// Called when [mouse leave].
		/// </summary>
		protected internal override void OnMouseLeave()
		{
			base.OnMouseLeave();

			// make sure our children are set dirty so they get
			// a chance to be positioned again in case they want 
			// to act differently when the mouse is over the editor
			this.DirtyChildElements();
		}

		#endregion OnMouseLeave
        
		#region DrawBackColor

		/// <summary>
		/// Draws the back color.
		/// </summary>
		/// <param name="drawParams">The draw params.</param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			// the back color is drawn for the top level element only
			if ( !object.ReferenceEquals( this.HighestLevelEmbeddableElement, this ) )
				return;

			base.DrawBackColor( ref drawParams );
		}

		#endregion DrawBackColor

		#region DrawsFocusRect

		/// <summary>
		/// Gets a value indicating whether [draws focus rect].
		/// </summary>
		/// <value><c>true</c> if [draws focus rect]; otherwise, <c>false</c>.</value>
		protected override bool DrawsFocusRect
		{
			get
			{
				// We only want to draw the focus rect of the top element if we are not in edit mode.
				if ( this.HighestLevelEmbeddableElement.IsInEditMode )
					return false;

				return this.Owner.ShouldDrawFocus( this.OwnerContext );
			}
		}

		#endregion DrawsFocusRect

		#region BorderStyle

		/// <summary>Gets the border style</summary>
		/// <value>
		/// Returns a number greater than or equal to 0 which is the border style to draw for this element.
		/// </value>
		/// <remarks>
		/// <p class="body">Returns the border that the owner wants us to draw.</p>
		/// </remarks>
		public override UIElementBorderStyle BorderStyle
		{	
			get 
			{
				// Checks run in this order: outer borders allowed, editor present, then only the
				// element of the editor's own embeddable type may draw a border.
				if ( !this.DrawOuterBorders )
					return UIElementBorderStyle.None;

				// The editor must be non-null so return none
				EmbeddableEditorBase editor = this.Editor;
				if ( editor == null )
					return UIElementBorderStyle.None;

				// This is not the UIElement instance which can draw the border so return None.
				if ( this.GetType() != editor.GetEmbeddableElementType() )
					return UIElementBorderStyle.None;

				EmbeddableElementDisplayStyle displayStyle = this.DisplayStyle;
				UIElementBorderStyle determinedBorderStyle = UIElementBorderStyle.None;

				if ( EmbeddableElementDisplayStyle.Standard == displayStyle )
				{
					if ( !this.Owner.GetBorderStyle( this.OwnerContext, out determinedBorderStyle ) )
					{
						// to prevent flicker in the grid, we'll reset the determinedBorderStyle
						// to None in cases where the owner won't give us
						// a border to draw
						determinedBorderStyle = UIElementBorderStyle.None;
					}
				}
				else if ( EmbeddableElementDisplayStyle.Office2000 == displayStyle
					|| EmbeddableElementDisplayStyle.OfficeXP == displayStyle
					|| EmbeddableElementDisplayStyle.Office2003 == displayStyle
					|| EmbeddableElementDisplayStyle.VisualStudio2005 == displayStyle )
				{
					bool drawAsActive = this.DrawAsActive;

					// Don't ask the Owner about the states of this control, use the states directly from
					// the HighestLevelEmbeddableUIElement. This allows us to decouple this method from the
					// Owner and also allows us to check the HighestLevelEmbeddableUIElement's Enabled state,
					// which is important in many cases, such as cells in a grid.
					EmbeddableUIElementBase highestLevelEmbeddableUIElement = this.HighestLevelEmbeddableElement;
					if ( highestLevelEmbeddableUIElement != null )
					{
						// A disabled host control forces the active border so that disabled cells
						// keep a visible border.
						Control control = highestLevelEmbeddableUIElement.Owner.GetControl( highestLevelEmbeddableUIElement.OwnerContext );

						if ( control != null && control.Enabled == false )
							drawAsActive = true;
					}

					// Office2000 uses an inset border; the other Office and VisualStudio2005
					// styles use a solid border.
					if ( drawAsActive )
						determinedBorderStyle = EmbeddableElementDisplayStyle.Office2000 == displayStyle ?
						UIElementBorderStyle.Inset : UIElementBorderStyle.Solid;
				}

				return determinedBorderStyle;
			}
		}

		#endregion BorderStyle

		#region HighestLevelEmbeddableElement

		/// <summary>Returns the outer most instance of our EmbeddableUIElementBase derived object.</summary>
		/// <remarks>
		/// <p class="body">This property is used in many places because in some cases there may be a stack
		/// of EmbeddableUIElementBase derived objects. An example of this is in the grid where the cell 
		/// object is an EmebeddableUIElementBase derived object which contains a sub UIElement hierarchy
		/// with the EditorWithCombo containing its own EmbeddableUIElementBase derived object. This can
		/// make working with objects like the border style much more confusing than it should be so any
		/// state checks or actions should be made on the return value of this property.</p>
		/// </remarks>
		internal EmbeddableUIElementBase HighestLevelEmbeddableElement
		{
			get
			{
				// This can be null when there is no ancestor of that type; DrawsFocusRect
				// dereferences it without a check.
				EmbeddableUIElementBase highestEmbeddableElement = null;

				// we have to ask our editor what type of EmbeddableUIElementBase instance
				// it traficks in
				highestEmbeddableElement = this.GetAncestor( 
																					this.Editor.GetEmbeddableElementType() ) as EmbeddableUIElementBase;
				
				return highestEmbeddableElement;
			}
		}

		#endregion HighestLevelEmbeddableElement

		#endregion Properties and Methods

	}
	
	#endregion FormattedLinkEmbeddableUIElement Class

}
