using System;


using Infragistics.Win;
using System.Drawing;
using System.Collections;
using Infragistics.Shared;
using System.Windows.Forms;
using System.Drawing.Text;


namespace Infragistics.Win
{
	/// <summary>
	/// Caches measured item sizes per item. A value of Size.Empty marks an entry as dirty, and the
	/// next GetItemSize call remeasures it.
	/// </summary>
	internal class ValueListItemMetrics
	{
		private ValueList valueList = null;
		private Hashtable valueListItemSizeCache = null;
		private Control cachedValueListOwnerControl = null;

		/// <summary>
		/// Adds 1 px above and 1 px below an image when an item height is measured.
		/// </summary>
		internal static readonly Size imagePadding = new Size( 0, 1 );

		/// <summary>
		/// Stands in for empty display text, so blank items still get a text line height.
		/// </summary>
		internal static readonly string genericHeightMeasurementString = "Wj";
		/// <summary>
		/// Extra width added to each measured text width.
		/// </summary>
		internal static readonly int textMeasurementErrorCorrection = 2;

		public ValueListItemMetrics( ValueList valueList )
		{
			// A null value list is rejected at once.
			if ( null == valueList )
				throw new ArgumentNullException( "valueList" );

			this.valueList = valueList;

			IValueListOwner valueListOwner = this.valueList.Owner;
			// The owner control's font changes dirty every cached size.
			if ( null != valueListOwner && null != valueListOwner.Control )
				this.HookFontChanged( valueListOwner.Control, true );
		}

		private void HookFontChanged( Control control, bool hook ) 
		{
			if ( null != control )
			{
				if ( hook )
					control.FontChanged += new EventHandler( this.OnValueListOwnerControlFontChanged );
				else
					control.FontChanged -= new EventHandler( this.OnValueListOwnerControlFontChanged );
			}
		}

		/// <summary>
		/// An added or removed item dirties only that one entry. Any other change marks every entry
		/// dirty and closes the drop down if it is open.
		/// </summary>
		internal void OnValueListItemsCollectionContentsChanged( object sender, ValueListChangedEventArgs e )
		{
			switch ( e.ChangeType )
			{
				case ValueListChangeType.ItemAdded :
				case ValueListChangeType.ItemRemoved :
					this.DirtyCachedValueListItemSize( e.ValueListItem );
					break;
				default :
					// A rebuild clears the cache first, so entries for removed items are dropped
					// as well.
					this.InitializeValueListItemsSizeCache( true );
					
					// if the drop down has been created than close it up if it's showing
					//
					if ( this.valueList.HasDropDownControlBeenCreated )
						this.valueList.DropDown.DoCloseUp( );
					break;
			}

			// if the drop down has been created and is showing, dirty its child elements
			//
			if ( this.valueList.HasDropDownControlBeenCreated && this.valueList.DropDown.IsDroppedDown )
				this.valueList.DropDown.UIElement.DirtyChildElements( );
		}
		
		/// <summary>
		/// Marks every item dirty without clearing, so all sizes are remeasured with the new font.
		/// </summary>
		private void OnValueListOwnerControlFontChanged( object sender, EventArgs e )
		{
			this.InitializeValueListItemsSizeCache( false );
		}

		internal void OnValueListPropertyChanged( PropChangeInfo propChangeInfo )
		{
			// FindSource tells whether the change came from an item, the list or the drop down.
			ValueListItem item = propChangeInfo.FindSource( typeof( ValueListItem ) ) as ValueListItem;
			ValueList valueList = propChangeInfo.FindSource( typeof( ValueList ) ) as ValueList;
			ValueListDropDown ddpown = propChangeInfo.FindSource( typeof( ValueListDropDown ) ) as ValueListDropDown;

			if ( null != item )
			{
				// check if the data value or display text properties have changed
				//
				bool valueChanged       = null != propChangeInfo.FindPropId( ValueListPropIds.DataValue );
				bool displayChanged     = null != propChangeInfo.FindPropId( ValueListPropIds.DisplayText );
				bool fontPropsChanged   = null != propChangeInfo.FindPropId( AppearancePropIds.FontData );

				// Any of these changes can alter an item's measured text, so the item is
				// remeasured.
				if ( fontPropsChanged || displayChanged || valueChanged )
				{
					this.DirtyCachedValueListItemSize( item );
				}
			}
			else if ( null != valueList )
			{
				// check if the font properties have changed
				//
				bool fontPropsChanged = null != propChangeInfo.FindPropId( AppearancePropIds.FontData );
				bool displayStyleChanged = null != propChangeInfo.FindPropId( ValueListPropIds.DisplayStyle );

				// List-wide font or display style changes affect every item.
				if ( fontPropsChanged || displayStyleChanged )
				{
					this.InitializeValueListItemsSizeCache( false );
				}
			}			
		}
	
		/// <summary>
		/// With rebuild set to false, existing keys are kept and marked dirty. Entries for items no
		/// longer in the collection remain in the cache.
		/// </summary>
		private void InitializeValueListItemsSizeCache( bool rebuild )
		{
			ValueListItemsCollection items = this.valueList.ValueListItems;
			Hashtable sizeCache = this.ValueListItemsSizeCache;

			// cleanup first
			//
			if ( rebuild )
				sizeCache.Clear( );
			
			// add all the items in the collection to the hashtable
			//
			for ( int i = 0; i < items.Count; i++ )
			{
				ValueListItem item = items[i];

				// don't add the element if it's already in the collection
				//
				if ( !rebuild && sizeCache.Contains( item ) )
					sizeCache[item] = Size.Empty;
				else
					sizeCache.Add( item, Size.Empty ); // mark all the nodes as dirty
			}

			// Scroll extents depend on item sizes, so the scroll manager is marked for
			// recalculation.
			if ( this.valueList.HasDropDownControlBeenCreated )
				this.valueList.DropDown.ScrollManager.IsDirty = true;
		}

		private void DirtyCachedValueListItemSize( ValueListItem item )
		{
			ValueListItemsCollection items = this.valueList.ValueListItems;
			Hashtable sizeCache = this.ValueListItemsSizeCache;

			// An item that is gone from the collection is removed from the cache, a new item is
			// added as dirty, and an item that is still present is marked dirty.
			bool contains     = items.Contains( item );
			bool htContains   = sizeCache.Contains( item );
	
			// if the item is no longer in the collection than remove it from the hashtable
			//
			if ( !contains  &&  htContains != false )
				sizeCache.Remove( item );

				// add it to the size cache if it's in the items collection
				//
			else if ( contains && !htContains )
				sizeCache.Add( item, Size.Empty ); // mark dirty
				
				// if the item is already in the collection than mark it as dirty
				//
			else if ( contains )
			{
				if ( htContains )
					sizeCache[item] = Size.Empty; // mark dirty
			}

			if ( this.valueList.HasDropDownControlBeenCreated )
				this.valueList.DropDown.ScrollManager.IsDirty = true;
		}

		/// <summary>
		/// Returns the size of the specified item.
		/// </summary>
		/// <param name="valueListItem">The item for which the size is to be obtained.</param>
		/// <returns>Size of the item bounds.</returns>
		public Size GetItemSize( ValueListItem valueListItem )
		{
			ValueList valueList		  = this.valueList;
			IValueListOwner ddowner   = valueList.Owner;
			// Measuring needs a control to create a Graphics from. Without an owner control the
			// size is empty.
			Control control		  = ( null != ddowner ) ? ddowner.Control : null;

			// This could probably never happen except for maybe corner cases.
			//
			if ( null == control )
				return Size.Empty;
			
			// Tracks the owner control. When it changes, the FontChanged hook moves to the new
			// control and every size is dirtied.
			if ( null == this.cachedValueListOwnerControl && null != ddowner.Control )
				this.cachedValueListOwnerControl = ddowner.Control;
			else if ( null != this.cachedValueListOwnerControl )
			{
				Control ownerCtrl = ddowner.Control;

				if ( null != ownerCtrl && ownerCtrl != this.cachedValueListOwnerControl )
				{
					this.HookFontChanged( this.cachedValueListOwnerControl, false );
					this.cachedValueListOwnerControl = ownerCtrl;
					this.HookFontChanged( this.cachedValueListOwnerControl, true );
					this.InitializeValueListItemsSizeCache( false );
				}
			}

			Hashtable sizeCache = this.ValueListItemsSizeCache;

			// An item that is not in the cache gets an empty size, which lays it out with zero
			// height.
			if ( !sizeCache.Contains( valueListItem ) )
				return Size.Empty;

			Size size = (Size)sizeCache[valueListItem];

			// An empty size means the cached size is dirty, so measure the item again.
			//
			if ( size.IsEmpty )
			{
				Graphics g = control.CreateGraphics( );
				Size itemSize = Size.Empty;

				AppearancePropFlags flags = AppearancePropFlags.FontName |
					AppearancePropFlags.Image |
					AppearancePropFlags.FontBold |
					AppearancePropFlags.FontItalic |
					AppearancePropFlags.FontUnderline |
					AppearancePropFlags.FontStrikeout |
					AppearancePropFlags.FontSize;

				// Only font and image properties are needed for measuring.
				AppearanceData appData = ValueList.GetResolvedAppearance( valueListItem, valueList, flags );
				Font createdFont = null;

				// measure the text
				//
				if ( valueList.DisplayStyle != ValueListDisplayStyle.Picture )
				{
					Font font = null;

					if ( null != ddowner )
						font = ( null != control ) ? control.Font : Control.DefaultFont;

					// A font created from the appearance data is disposed below; the owner
					// control's font is not.
					if ( appData.HasFontData )
					{
						createdFont = appData.CreateFont( font );

						if ( null != createdFont )
							font = createdFont;
					}

					string text = valueListItem.DisplayString;

					// use a generic string so that empty items still get a height
					//
					if ( text.Length == 0 )
						text = genericHeightMeasurementString;

					// If measuring fails, the text size stays empty and only the image, the
					// explicit item height or the host can give the item a size.
					try
					{
						itemSize = Size.Ceiling( DrawUtility.MeasureString( g, text, font, DrawUtility.GetGdiDrawStringFlags( valueList.Owner ) ) );
						// Size.Ceiling rounds up, and 2 px are then added to the width.
						itemSize.Width += textMeasurementErrorCorrection;
					}
					catch
					{
					}
				}

				// add the image
				//
				if ( valueList.DisplayPicture )
				{
					Image image = appData.GetImage( ddowner.ImageList );
					Size imageSize = Size.Empty;

					if ( null != image )
						imageSize = this.GetImageSize( itemSize.Height, image.Size );

					// For example, a 16 px high image with 13 px high text is scaled to 11 px
					// unless scaling is Never. Padding makes it 13, so the item is 13 px high.
					imageSize.Height += imagePadding.Height * 2;

					itemSize.Width += imageSize.Width;
					itemSize.Height = Math.Max( itemSize.Height, imageSize.Height );
				}

				// an explicit item height overrides the measured one
				//
				int itemHeight = valueList.ItemHeight;
				// An explicit ItemHeight wins over the measured height, but it is applied before
				// the event so the host can still change it.
				if ( itemHeight > 0 )
					itemSize.Height = itemHeight;

				// let the owner measure the item
				//
				int index = valueList.ValueListItems.IndexOf( valueListItem );
				MeasureItemEventArgs measureArgs = new MeasureItemEventArgs( g, index, itemSize.Height );
				measureArgs.ItemWidth = itemSize.Width;

				MeasureValueListItemEventArgs args = new MeasureValueListItemEventArgs( measureArgs, valueListItem, appData );
				valueList.FireMeasureValueListItem( args );

				// The host's width and height replace the measured size only when it turns off
				// default measuring.
				if ( !args.DoDefaultMeasuring )
					itemSize = new Size( args.MeasureItemEventArgs.ItemWidth, args.MeasureItemEventArgs.ItemHeight );

				if ( null != createdFont )
					createdFont.Dispose( );

				if ( null != g )
					g.Dispose( );

				size = itemSize;
				// If the result is still empty, the entry stays dirty and is measured again on the
				// next call.
				sizeCache[valueListItem] = size;
			}

			return size;
		}

		/// <summary>
		/// Returns the specified size of the image.
		/// </summary>
		/// <param name="itemHeight"><see cref="ValueListItem"/> height</param>
		/// <param name="imageSize">Initial image size</param>
		/// <returns>Calculated image size. If <see cref="ValueList.ScaleItemImage"/> is not set to ScaleImage.Never then an image can be scaled down if it exceeds the height of the item.</returns>
		public Size GetImageSize( int itemHeight, Size imageSize )
		{
			Size size = imageSize;
			// With Never, images keep their natural size.
			if ( ( ScaleImage.Never == this.valueList.ScaleItemImage ) )
				return size;

			// Scaling leaves 1 px above and below. With an item height of 2 or less nothing is
			// scaled.
			if ( itemHeight > 2 )
			{
				// For example, with an item height of 18, a 32x32 image becomes 16x16. With
				// Always, a 10x10 image is enlarged to 16x16 as well.
				if ( size.Height > (itemHeight - 2) || this.valueList.ScaleItemImage == ScaleImage.Always )
				{
					size.Width = (int)(size.Width * ( (double)(itemHeight - 2) / size.Height ));
					size.Height = itemHeight - 2;
				}
			}

			return size;
		}

		/// <summary>
		/// fixedHeight is true when the list is empty (itemHeight 0) or when every item measures
		/// the same height, which is then returned. It stops at the first item that differs.
		/// </summary>
		internal void GetItemHeightInfo( 
			out bool fixedHeight, 
			out int itemHeight )
		{
			fixedHeight = false;
			itemHeight = 0;
				
			ValueListItemsCollection items = this.valueList.ValueListItems;

			// get the initial count
			//
			int count = items.Count;

			if ( 0 == count )
			{
				fixedHeight = true;
				return;
			}

			// Save the first item calculation
			//
			int min, j, height;
			ValueListItem item;

			
			
			Size s = this.GetItemSize( items[0] );
			min = s.Height;

			// Step thru the items
			//
			for ( j = 1; j < count; j++ )
			{
				item = items[j];

				
				
				// Each call may measure an item that is dirty.
				height = this.GetItemSize( item ).Height;
				

				// If we detect a condition that would cause
				// us to not meet the criteria, then set the flag and exit
				//
				if ( height != min )
					return;
			}
			
			// This point indicates what all items in this collection are
			// the same height, so mark it so and save the height.
			//
			fixedHeight = true;
			itemHeight = min;
		}

		public Hashtable ValueListItemsSizeCache
		{
			get
			{		
				// In case it wasn't already created, create it here.
				//
				if ( null == this.valueListItemSizeCache )
				{
					// The table is created and filled with dirty entries for every current item on
					// first access.
					this.valueListItemSizeCache = new Hashtable( this.valueList.ValueListItems.Count );
					this.InitializeValueListItemsSizeCache( true );
				}

				return this.valueListItemSizeCache;
			}
		}
	}
}
