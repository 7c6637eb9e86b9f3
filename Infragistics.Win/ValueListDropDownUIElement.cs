using System.Windows.Forms;
using Infragistics.Win;
using System.Drawing;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win
{
	/// <summary>
	/// UI element that represents the value list drop down.
	/// </summary>
	public class ValueListDropDownUIElement : ControlUIElementBase
	{
		/// <summary>
		/// The drop down that owns this element. Its scroll manager decides whether a scrollbar is
		/// shown, and its appearance manager resolves the border appearance.
		/// </summary>
		private ValueListDropDown owningControl;

		internal ValueListDropDownUIElement(ValueListDropDown owningControl, IUltraControl ultraControl) : base(owningControl, ultraControl)
		{   
			this.owningControl = owningControl;
		}

		/// <summary>
		/// Gets the border style.
		/// </summary>
		public override UIElementBorderStyle BorderStyle 
		{
			// The border is always solid, so style settings cannot remove it.
			get
			{
				// The value list drop down always has a solid border so we are
				// hard coding this here.
				return UIElementBorderStyle.Solid;
			}
		}

		/// <summary>
		/// True only when the host control supports themes, a theme is active, and the resolved
		/// themed-element alpha is not transparent. A transparent alpha turns theming off for the
		/// border even when a theme is active.
		/// </summary>
		private bool IsBorderThemed 
		{
			get 
			{
				IUltraControl uc = this.UltraControl;

                if ( uc == null ||
					!uc.SupportThemes || 
					!XPThemes.IsThemeActive )
					return false;

				// Start from a fresh appearance so that only values resolved for this check are
				// tested.
				AppearanceData appDataTemp = new AppearanceData();
				AppearancePropFlags requestedProps = ValueListDropDownAppearanceManager.BorderPropFlags;
				// Request the themed-element alpha along with the border properties, because that
				// alpha decides the result below.
				requestedProps |= AppearancePropFlags.ThemedElementAlpha;

				// ResolveValueListAppearance will clear out non-relavent
				// props and resolve only the ones we are using. Then set
				// it on the appData
				//
				this.InitAppearance( ref appDataTemp, ref requestedProps );

				if ( appDataTemp.ThemedElementAlpha == Alpha.Transparent )
					return false;

				return true;
			}
		}


		/// <summary>
		/// Draws the element using themes.
		/// </summary>
		/// <param name="drawParams">provides common information for drawing the element.</param>
		protected override bool DrawTheme( ref UIElementDrawParams drawParams )
		{
			// Returning false makes the base class draw the normal, non-themed border.
			if ( !this.IsBorderThemed )
				return false;

			// Both of these overrides return at once in this class, so only the themed tree view
			// background is painted here.
			this.DrawBackColor( ref drawParams );
			this.DrawImageBackground( ref drawParams );

			return XPThemes.TreeView.DrawBackground(	true, 
														ref drawParams, 
														this.Rect, 
														drawParams.InvalidRect );			
		}

		/// <summary>
		/// Clipping keeps the item container and the scrollbar from painting over this element's
		/// border.
		/// </summary>
		protected override bool ClipChildren 
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Initializes the appearance passed in based on the control and it's state.
		/// </summary>
		/// <param name="appearance">Appearance instance</param>
		/// <param name="requestedProps">Bitflags indicating which properties are requested from the supplied appearance</param>
		/// <remarks>
		/// <p class="body">The object which is exposing this element will either be the actual control or one
		/// of its subelements which is exposing the control's appearance to end users. For example,
		/// the <see cref="ValueListDropDown"/> does not actually contain a <see cref="ValueListDropDownUIElement"/>, but the control will expose
		/// on of its elements deeper in the chain to expose the <see cref="ValueListDropDown"/>'s appearance.
		/// Therefore, an object may need to pass its parent element's appearance, or a cell may need to pass the row's
		/// appearance etc.</p>
		/// 
		/// <p class="body">Subclasses of <see cref="UIElement"/> should override this method to resolve the appearance based on 
		/// their data context and state. Overrides should set <see cref="AppearanceData"/> members directly on the appearance
		/// passed in and remove the corresponding values from the 'requestedProps' flag (by and-ing with the complement operator).  
		/// Use of the PropertyIsFlagSet method will simplify this task. The other responsibility of an override is to call the 
		/// base class' InitAppearance at the end of the override, passing along the appearance and requestedProps params. Use of 
		/// the <see cref="VerifyStateFlagIsNotSet"/> will prevent this from happening multiple times. The call should preferrably 
		/// occur immediately after the element determines its data context and sets its context up. Out of band sets should 
		/// occur after this point, not before.
		/// </p>
		/// </remarks>
		/// <seealso cref="AppearanceData"/><seealso cref="ComponentRole.StateFlags"/>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
            // By default all backcolors are transparent so that we can render
            // the background image if there is one by ThemedForegeroundAlpha setting
            // has an effect. IE this would allow us to have a simple black drop down
            // with a gradient.
            //
			appearance.BackColor = Color.Transparent;

			// Only border properties and the themed-element alpha are resolved at this level. Item
			// text and image appearance are resolved by the child elements.
			AppearancePropFlags mask = ValueListDropDownAppearanceManager.BorderPropFlags | AppearancePropFlags.ThemedElementAlpha; 

			// Remove all non-relavent bits using a bitmask
			//
			requestedProps = requestedProps & mask;

			// Value list settings are resolved first. Ultimate defaults then fill in whatever is
			// still requested, so the order matters.
			this.owningControl.AppearanceManager.ResolveValueListAppearance( ref appearance , requestedProps );
			this.owningControl.AppearanceManager.ResolveAppearanceUltimateDefaults( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Sets up positions and clipping for the child elements in the current rectangle.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Get the child elements collection. This will also cause the collection
			// to be initialized if it is null, and will also cause the 
			// PositionChildElements method to be called on us if we are dirty
			//
			UIElementsCollection childElements = this.ChildElements;

			// reset it to null since we may cause it to get re-initialized later
			this.childElementsCollection = null;
	
			// get the rect inside the borders
			Rectangle rect = this.RectInsideBorders;

            // The scrollbar decision uses the height inside the borders, which is the same height
            // the item container gets.
            bool hasScrollbar = this.owningControl.ScrollManager.NeedsVerticalScrollbar(rect.Height);
			Rectangle itemContainerRect = rect;
			
			if ( hasScrollbar ) 
			{
                // give the drop down room for the list's vertical scrollbar
                itemContainerRect.Width -= SystemInformation.VerticalScrollBarWidth;
			}


			// Now add the child elements that we need

			// Always add the item container element, otherwise a drop down that is empty
			// initially will never invalidate itself when items are added
			{			
				
				// Reuse the existing container if there is one, so no new element is created on
				// each layout pass.
				ValueListItemContainerUIElement itemContainer =
					UIElement.ExtractExistingElement( childElements, typeof(ValueListItemContainerUIElement), true ) as ValueListItemContainerUIElement;

				if ( null == itemContainer )
					itemContainer = new ValueListItemContainerUIElement( this );

				// The container loses the scrollbar width when a scrollbar is shown. For example,
				// with a 200 px wide inner rect and a 17 px scrollbar, the container is 183 px
				// wide and the scrollbar starts at x = 183.
				itemContainer.Rect = itemContainerRect;				               
				this.ChildElements.Add( itemContainer );
			}

            
            
			if ( hasScrollbar ) 
			{
				// get the scrollbar info for the vertical scrollbar
                ScrollBarInfo vsbInfo = this.owningControl.ScrollManager.VScrollBarInfo;

                // Reuse the existing scrollbar element; one is created only the first time a
                // scrollbar is needed.
                ScrollBarUIElement scrollbarElem = UIElement.ExtractExistingElement( childElements, typeof(ScrollBarUIElement), true )
                    as ScrollBarUIElement;

                // The scrollbar keeps the full inner height and sits just right of the item
                // container.
                Rectangle scrollbarRect = rect;
                scrollbarRect.Width = SystemInformation.VerticalScrollBarWidth;
                scrollbarRect.X = itemContainerRect.Right;

                if ( null == scrollbarElem )
                    scrollbarElem = new ScrollBarUIElement( this, vsbInfo ); 

                // set the rect
				scrollbarElem.Rect = scrollbarRect;

				// set the scrollbar element heirarchical information
				// and add it to our list of children.
                this.ChildElements.Add( scrollbarElem );
			}
		}

		/// <summary>
		/// Draws the background of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			return;
		}


		/// <summary>
		/// Draws the background image of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
			return;
		}		

		/// <summary>
		/// Indicates if a given element supports vertical panning using the mouse wheel.
		/// </summary>		
		protected override bool SupportsVerticalMousePanning
		{
			get
			{
				// Wheel panning is offered only while the items overflow, using the same test that
				// decides whether the scrollbar is shown.
				return this.owningControl.ScrollManager.NeedsVerticalScrollbar(this.RectInsideBorders.Height);
			}
		}

		/// <summary>
		/// Called when vertical panning is required of the element.
		/// </summary>
		/// <param name="delta">The wheel delta which typically comes from WM_MOUSEWHEEL</param>
		protected override void OnMousePanVertical( int delta )
		{
			// A zero delta has no direction, so it is ignored.
			if ( delta != 0 )
			{
				// Only the sign of the delta is used. A positive delta scrolls up, and every
				// notification is sent on as one standard 120 unit wheel notch, so larger deltas
				// still move one step.
				int dragScrollDelta = ( delta > 0 ) ? -1 : 1;
			
				MouseEventArgs e = new MouseEventArgs( MouseButtons.None,
					0, 
					0, 
					0, 
					120 * dragScrollDelta );

				this.owningControl.ScrollManager.DoDragScroll( e );
			}
		}

		// Called when the capture is aborted. This can happen if a new window
		// issues a capture, the control is disposed, the x button is pressed,
		// alt tab, win key etc.
		// 
		// In the case of our element, we need to stop panning quickly so that
		// the panning engine doesn't associate itself with another element
		//
		/// <summary>
		/// Called when the capture is aborted. This can happen if a new window issues a capture, the control is disposed, the x button is pressed, ALT+TAB, etc.
		/// </summary>
		protected internal override void OnCaptureAborted()
		{
			// Panning is stopped at once so the panning engine does not stay tied to this element
			// after capture is lost.
			this.StopPanning();
		}

		#region UIRole

		/// <summary>
		/// Returns the default <see cref="UIRole"/> for this element.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole 
		{ 
			get
			{
				// Styling looks this element up under the "ValueList" role name.
				return this.GetUIRole( "ValueList" );
			}
		}

		#endregion //UIRole
	}
}
