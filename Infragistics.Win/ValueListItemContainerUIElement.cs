using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Shared;
using System.Drawing;
using System.Collections;

namespace Infragistics.Win
{
	/// <summary>
	/// UI element that serves as a container for the value list drop down child elements.
	/// </summary>
	public class ValueListItemContainerUIElement : UIElement
	{
		/// <summary>
		/// Filled in on first use by the ValueListDropDown property.
		/// </summary>
		ValueListDropDown valueListDropDown = null;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">The <see cref="Infragistics.Win.ValueListDropDownUIElement"/> that is the parent of the ValueListItemContainerUIElement</param>
		public ValueListItemContainerUIElement( ValueListDropDownUIElement parent ) : base( parent )
		{
		}

		/// <summary>
		/// The <see cref="ValueList"/> associated with this element.
		/// </summary>
		public ValueList ValueList
		{
			get
			{
				return this.ValueListDropDown.ValueList;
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
		/// Initializes the appearance passed in based on the control and it's state.
		/// </summary>
		/// <param name="appearance">Appearance instance</param>
		/// <param name="requestedProps">Bitflags indicating which properties are requested from the supplied appearance</param>
		/// <remarks>
		/// <p class="body">The object which is exposing this element will either be the actual control or one
		/// of its subelements which is exposing the control's appearance to end users. For example,
		/// the <see cref="ValueListDropDown"/> does not actually contain a <see cref="ValueListDropDownUIElement"/>, but the control will expose
		/// one of its elements deeper in the chain to expose the <see cref="ValueListDropDown"/>'s appearance.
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
			ValueListDropDown dropDown = this.ValueListDropDown;

			ValueListDropDownAppearanceManager appearanceManager = dropDown.AppearanceManager;
			// The value list manager resolves everything requested. The flags are then cleared so
			// the base class does not resolve anything again.
			appearanceManager.ResolveValueListAppearance( ref appearance , requestedProps );		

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

			// Get the display range of the items collection
			//
			int firstItem = valueListDropDown.ScrollManager.ScrollPosition;			
			// The loop below starts at the scroll position, so items above it get no elements.
			ValueListDropDownItemsCollection items = valueListDropDown.Items;
			// Item indexes below the MRU count are treated as MRU entries, which assumes the MRU
			// entries come first in Items.
			ArrayList mruItems = valueListDropDown.MRUItems;
			int itemCount = items.Count;
			int mruItemCount = mruItems.Count;

			// Start off with the first rect in 
			Rectangle itemRect = rect;

			// Only items from the first scrolled-in index onward are laid out.
			for ( int itemIndex = firstItem; itemIndex < itemCount; itemIndex++ )
			{
				ValueListItem item = items[itemIndex];
				// An item that would only partly fit is not added. For example, with an inner
				// bottom of 100, a top of 90 and an item height of 18, layout stops there.
				Size itemSize = itemMetrics.GetItemSize( item );

				// If we have reached the bottom of the visible rect, we don't
				// need to bother adding any more elements
				//
				if ( itemRect.Top + itemSize.Height > rect.Bottom )
					break;

				// With no MRU entries the count is 0, so no index counts as MRU and no separator
				// is added.
				bool isMruItem = itemIndex < mruItemCount;
				// With an MRU count of 0 this compares against -1, which never matches.
				bool isLastMruItem = itemIndex == mruItemCount - 1;

				// get an existing element
                ValueListItemUIElement itemElement =
					UIElement.ExtractExistingElement( childElements, typeof(ValueListItemUIElement), true ) as ValueListItemUIElement;

				// Reused elements are reinitialized with the new item, because the same element
				// may have shown a different item before scrolling.
				if( null != itemElement )
					itemElement.Initialize( item, isMruItem, itemIndex );
				else
					itemElement = new ValueListItemUIElement( this, item, isMruItem, itemIndex );
                

				// set the rect
				itemRect.Height = itemSize.Height;
				// The item takes the full container width and its own measured height.
				itemElement.Rect = itemRect;


				// add it to our list of children. We are doing additional work
				// to prevent duplicate elements from coming into the heirarchy
				//
				this.ChildElements.Add( itemElement );

				// Increment the element position variable by the item height
				itemRect.Y += itemRect.Height;

				// The separator goes right after the last MRU entry and takes defaultHeight (5
				// px). It appears only while that entry is scrolled into view.
				if ( isLastMruItem ) 
				{
					// Add an item to indicate separation between mru and regular items
					ValueListDropDownMRUSeparatorUIElement separator = 
						UIElement.ExtractExistingElement( childElements, typeof(ValueListDropDownMRUSeparatorUIElement), true ) as ValueListDropDownMRUSeparatorUIElement;

					if( null == separator )
						separator = new ValueListDropDownMRUSeparatorUIElement( this );

					// The separator starts where the next item would have started.
					Rectangle mruSeparatorRect = itemRect;
					mruSeparatorRect.Height = ValueListDropDownMRUSeparatorUIElement.defaultHeight;
					separator.Rect = mruSeparatorRect;

					// Add it to our list of children. We are doing additional work
					// to prevent duplicate elements from coming into the heirarchy
					//
					this.ChildElements.Add( separator );

					// Increment the element position variable by the separator height
					itemRect.Y += mruSeparatorRect.Height;
				}

				// If we've passed the bottom of the visible rect, we don't
				// need to bother adding any more elements
				//
				if ( itemRect.Top > rect.Bottom )
					break;
			}
		}

	}
}
