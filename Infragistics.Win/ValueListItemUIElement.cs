using Infragistics.Win;
using System.Drawing;
using Infragistics.Shared;
using System.Windows.Forms;

namespace Infragistics.Win
{
	/// <summary>
	/// UI element that represents a value list item.
	/// </summary>
	public class ValueListItemUIElement : UIElement
	{
		// Private data members
		//
		private ValueListItem				valueListItem			= null;
		/// <summary>
		/// Filled in on first use by the ValueListDropDown property.
		/// </summary>
		private ValueListDropDown			valueListDropDown		= null;
		/// <summary>
		/// Set on mouse enter and cleared on mouse leave. Selected drawing uses the drop down's
		/// highlight index instead of this flag.
		/// </summary>
		private bool						isMouseOver				= false;
		private bool						isMruItem				= false;
		/// <summary>
		/// Set when the host draws the item itself. Initialize resets it because elements are
		/// reused for other items.
		/// </summary>
		private bool						isOwnerDrawn			= false;
		/// <summary>
		/// Starts at -1 until Initialize stores the real index.
		/// </summary>
		private int							listIndex				= -1;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">The <see cref="Infragistics.Win.ValueListItemContainerUIElement"/> that is the parent of the ValueListItemUIElement</param>
		/// <param name="valueListItem">The <see cref="ValueListItem"/> that this element represents</param>
		/// <param name="isMruItem">Indicates whether this element represents an item of the MRU list</param>
		/// <param name="listIndex">The index of the object in the list</param>
		public ValueListItemUIElement( ValueListItemContainerUIElement parent,
			ValueListItem valueListItem,
		    bool isMruItem,
			int listIndex ) : base( parent )
		{
			// Save all the parameters
			//
			this.Initialize( valueListItem, isMruItem, listIndex );
		}

		/// <summary>
		/// Initializes an existing element to hold a value specified.
		/// </summary>
		/// <param name="valueListItem">The <see cref="ValueListItem"/> that this element represents</param>
		/// <param name="isMruItem">Indicates whether this element represents an item of the MRU list</param>
		/// <param name="listIndex">The index of the object in the list</param>
		public void Initialize( ValueListItem valueListItem,
			bool isMruItem,
			int listIndex )
		{
			// Save all the parameters
			//
			this.valueListItem = valueListItem;

			// Set the context which will be used by the component
			// role element to exposed correct appearance settings.
			//
			this.PrimaryContext = valueListItem;

			// is this a mru item?
			//
			this.isMruItem = isMruItem;

			// what place does it hold in the list?
			//
			this.listIndex = listIndex;

			// reinitialize this flag
			this.isOwnerDrawn = false;
		}
		/// <summary>
		/// The <see cref="Infragistics.Win.ValueListItem"/> associated with this element.
		/// </summary>
		public ValueListItem ValueListItem
		{
			get
			{
				return this.valueListItem;
			}
		}

		/// <summary>
		/// The <see cref="Infragistics.Win.ValueList"/> associated with this element.
		/// </summary>
		public ValueList ValueList
		{
			get
			{
				return this.valueListItem.ValueList;
			}
		}

		// Cached ValueListDropDown.
		//
		internal ValueListDropDown ValueListDropDown
		{
			get
			{
				// This is only cached once it is non-null, so a failed cast is tried again on the
				// next call.
				if ( null == this.valueListDropDown )
					this.valueListDropDown = this.Control as ValueListDropDown;

				return this.valueListDropDown;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the mouse is over the item
		/// </summary>
		public bool IsHotTracking
		{
			get
			{
				return this.isMouseOver;
			}
		}

		/// <summary>
		/// Indicates whether this element represents an item of the MRU list.
		/// </summary>
		public bool IsMruItem
		{
			get
			{
				return this.isMruItem;
			}
		}

		/// <summary>
		/// The position of the represented item within the <see cref="Infragistics.Win.ValueList"/>'s list of possible values.
		/// </summary>
		public int ListIndex
		{
			get
			{
				return this.listIndex;
			}
		}

		/// <summary>
		/// Returns true when the host's draw handler cleared DoDefaultDrawing, meaning the host has
		/// already drawn the item.
		/// </summary>
		private bool FireDrawValueListItemHelper(UIElementDrawParams drawParams)
		{
			bool rslt = false;

			ValueListDropDown ddpown = this.ValueListDropDown;

			// All render properties are requested so that the handler receives the complete
			// resolved appearance.
			AppearanceData appData = new AppearanceData();
			// We must make sure that no properties are filtered out here. We need 
			// to pass all the available appearance properties.
			// 
			AppearancePropFlags flags = AppearancePropFlags.AllRender;
			InitAppearance( ref appData, ref flags );

			// The item is drawn as Selected only when the drop down's highlight index matches this
			// item's list index.
			bool isHighlighted = ddpown.HighlightItemIndex == this.listIndex;
			DrawItemState state = isHighlighted ? DrawItemState.Selected : DrawItemState.Default;

			// The element's own rect and the drop down's font are handed to the handler.
			DrawItemEventArgs dargs = new DrawItemEventArgs( drawParams.Graphics, ddpown.Font, this.Rect,
				(int)this.listIndex, state, appData.ForeColor, appData.BackColor );
			
			DrawValueListItemEventArgs args = new 
				DrawValueListItemEventArgs( dargs, this.valueListItem, appData );

			this.ValueList.FireDrawValueListItem( args );

			rslt = !args.DoDefaultDrawing;

			return rslt;
		}

		/// <summary>
		/// Gets the border sides.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				return Border3DSide.All;
			}
		}

		/// <summary>
		/// Gets the border style.
		/// </summary>
		public override UIElementBorderStyle BorderStyle 
		{
			get
			{
				return UIElementBorderStyle.None;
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
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			ValueListDropDown ddpown = this.ValueListDropDown;	

			ValueListDropDownAppearanceManager appearanceManager = ddpown.AppearanceManager;
			// Item appearance is resolved with this element as its context. The flags are then
			// cleared so the base class does not resolve anything again.
			appearanceManager.ResolveValueListItemAppearance( this, ref appearance, requestedProps );		

			// Set flags to 0 since we've resolved all the properties that we
			// are going to resolve.
			// 
			requestedProps = 0;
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

			ValueListDropDown valueListDropDown = this.ValueListDropDown;
			ValueList valueList = valueListDropDown.ValueList;
			ValueListItemMetrics itemMetrics = valueList.ItemMetrics;
			IValueListOwner valueListOwner = valueList.Owner;

			// get the rect inside the borders
			Rectangle rect = this.RectInsideBorders;

			// Get properties that we need from the ValueList
			//
			AppearanceData appData = new AppearanceData();
			// Only the image and text properties that layout needs are resolved here.
			AppearancePropFlags requestedProps = 
				ValueListDropDownAppearanceManager.ImagePropFlags |
				ValueListDropDownAppearanceManager.TextPropFlags;

			this.InitAppearance( ref appData , ref requestedProps );
			
			// Start the text and image areas with the whole rectangle.
			//
			Rectangle imageRect, newTextRect = imageRect = rect;

			// Get the item image.
			//
			ValueListDisplayStyle displayStyle = valueList.DisplayStyle;

			// Pictures are added only when the value list displays them; a missing image adds
			// nothing.
			if ( valueList.DisplayPicture )
			{
				// With no owner there is no image list to search.
				Image image = appData.GetImage( null != valueListOwner ? valueListOwner.ImageList : null );
				
				if ( null != image )
				{
					// The image is scaled against the item height, using the same rule as
					// measurement.
					Size imageSize = itemMetrics.GetImageSize( rect.Height, image.Size );
					imageRect.Size = imageSize;

					// now adjust both the new text rect and the image rect as appropriate

					// when the image is stacked on left or right we need to empty our rect
					// space available
					if ( appData.ImageHAlign == HAlign.Left ||
						appData.ImageHAlign == HAlign.Right )
					{
						// A left or right image takes width away from the text. For example, a 150
						// px item with a 16 px left image gives text x + 16 and width 134. With
						// any other alignment the text keeps the whole rect and may overlap the
						// image.
						newTextRect.Width -= imageSize.Width;

						// if it is on the left a we need to move our start forward
						// by the width of the image
						if ( appData.ImageHAlign == HAlign.Left )
							newTextRect.X += imageSize.Width;
					}

					// position the image
					//
					ValueListDropDownAppearanceManager.AdjustRectHorizontal(  rect, ref imageRect,  appData.ImageHAlign );
					ValueListDropDownAppearanceManager.AdjustRectVertical( rect, ref imageRect, appData.ImageVAlign );

					// get or create the image element
					//
					ValueListItemImageUIElement imageElement =
						UIElement.ExtractExistingElement( childElements, typeof(ValueListItemImageUIElement), true ) as ValueListItemImageUIElement;

					// A reused image element is reinitialized with the new image.
					if ( null != imageElement )
						imageElement.Initialize( image );
					else
						imageElement = new ValueListItemImageUIElement( this, image );

					// set our properties and make sure its in our list of child elements
					//
					imageElement.Rect             = imageRect;
					this.ChildElements.Add( imageElement );
				}
			}

			// Text is added for every display style except Picture.
			if ( displayStyle != ValueListDisplayStyle.Picture )
			{
				// get or create a text sub element for the item
				//
				TextUIElement textSubElement = 
					UIElement.ExtractExistingElement( childElements, typeof(TextUIElement), true ) as TextUIElement;

				// A reused text element only needs its text refreshed.
				if ( null != textSubElement )
					textSubElement.Text = this.valueListItem.DisplayString;
				else
					textSubElement = new TextUIElement( this, this.valueListItem.DisplayString );
			
				// first set properties that we know won't change, that is
				// the text rect, which doesn't vary below, halign and
				// valign won't change either, neither will wrap text
				//
				textSubElement.TextHAlign = appData.TextHAlign;
				textSubElement.TextVAlign = appData.TextVAlign;
				// Text is kept to a single line.
				textSubElement.WrapText   = false;

				// set our properties and make sure its in our list of child elements
				textSubElement.Rect = newTextRect;
				this.ChildElements.Add( textSubElement );
			}
		}

		/// <summary>
		/// Called when the mouse enters a <see cref="UIElement"/>.
		/// </summary>
		protected internal override void OnMouseEnter()
		{
			// Call the base method first.
			//
			base.OnMouseEnter();

			// get dropdown
			ValueListDropDown ddpown = this.ValueListDropDown;

			// set the flag and index
			//
			this.isMouseOver = true;
			// The drop down's highlight index is what makes an item draw as Selected.
			ddpown.HighlightItemIndex = this.listIndex;

			// make sure the dirty parent element get's repainted
			//
			this.parentElement.Invalidate( );
		}

		/// <summary>
		/// Called when the mouse leaves a <see cref="UIElement"/>.
		/// </summary>		
		protected internal override void OnMouseLeave()
		{
			// Reset the flag first and then call the base.
			//
			this.isMouseOver = false;

			// Call the base method.
			//
			base.OnMouseLeave();

			// get dropdown
			ValueListDropDown ddpown = this.ValueListDropDown;

			// Leaving any item clears the highlight for the whole drop down.
			ddpown.HighlightItemIndex = -1;

			// make sure the dirty parent element get's repainted
			//
			this.parentElement.Invalidate( );
		}
		
		/// <summary>
		/// Processes WM_LBUTTONDOWN messages.
		/// </summary>
		/// <param name="e">A MouseEventArgs that contains the event data.</param>
		/// <param name="adjustableArea">Specifies whether we are over an adjustable area</param>
		/// <param name="captureMouseForElement">Reference to an element that should capture mouse</param>
		/// <returns>True if an action was taken or false otherwise</returns>
		protected internal override bool OnMouseDown(System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			// Only a left-button press is recorded as the last pressed item.
			if ( e.Button == MouseButtons.Left )
				this.ValueListDropDown.LastMouseDownItemElement = this;
			
			return base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);
		}

		/// <summary>
		/// Draws the background of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			// Give the owner a chance to draw the item itself.
			//
			if ( this.FireDrawValueListItemHelper( drawParams ) )
			{
				// The image and text children are dropped so they do not paint over what the host
				// drew.
				if ( this.childElementsCollection != null && this.childElementsCollection.Count > 0 )
					this.childElementsCollection.Clear();

				// This makes the image background and foreground passes skip their default
				// drawing.
				this.isOwnerDrawn = true;
			}
			else
				base.DrawBackColor( ref drawParams );
		}


		/// <summary>
		/// Draws the background image of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
			// Nothing is drawn here when the host has drawn the item.
			if ( !this.isOwnerDrawn )
				base.DrawImageBackground( ref drawParams );
		}

		/// <summary>
		/// Draws the foreground of the element.
		/// </summary>
		/// <param name="drawParams">Provides parameters for drawing the element.</param>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			if ( !this.isOwnerDrawn )
				base.DrawForeground( ref drawParams );
		}

		#region UIRole

		/// <summary>
		/// Returns the default <see cref="UIRole"/> for this element.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole 
		{ 
			get
			{
				// Styling looks this element up under the "ValueListItem" role name.
				return this.GetUIRole( "ValueListItem" );
			}
		}

		#endregion //UIRole
	}
}
