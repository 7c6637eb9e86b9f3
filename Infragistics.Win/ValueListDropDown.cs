using System;
using System.Drawing;
using System.ComponentModel;
using System.Collections;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Text;
using System.Resources;
using System.Security.Permissions;
using Infragistics.Shared;
using Microsoft.Win32;

namespace Infragistics.Win
{
    /// <summary>
    /// Control that manages the display of a value list drop down.
    /// </summary>
	[ToolboxItem(false)]
    internal class ValueListDropDown : UltraControlBase
    {
	    private ValueList				valueList;
		private ValueListDropDownUIElement	mainElement;
		private ValueListDropDownScrollManager	scrollManager;
		private EventHandler			dropDownManagerCloseUpEventHandler;
		private ValueListDropDownAppearanceManager appearanceManager;

		/// <summary>
		/// Set on each mouse down; OnMouseUp falls back to this item when the release point is not
		/// over any item.
		/// </summary>
		private ValueListItemUIElement	lastMouseDownItemElement;
		/// <summary>
		/// Reset on every drop down and set only once the pointer enters the main element, so a
		/// mouse up arriving before that neither closes the list nor drives drag scrolling.
		/// </summary>
		private bool					mouseHasEnteredControl;

		// List of valueListItems in the MRU. Lazily initialized in MRUItems property.
		private ArrayList				mruItems;

		private ValueListDropDownItemsCollection		allItems;

		/// <summary>
		/// Index into ValueListItems, not into Items; the MRU rows before it are not counted.
		/// </summary>
		private int			selectedIndex = -1; 
		/// <summary>
		/// Index into Items, which puts the MRU rows first, so it differs from selectedIndex by the
		/// MRU count for items outside the MRU block.
		/// </summary>
		private int			highlightItemIndex = -1;
		/// <summary>
		/// Guards OnCloseUp against running again while it is already running, and makes
		/// IsDroppedDown report false during that time.
		/// </summary>
		private bool		isInOnCloseUp;
		/// <summary>
		/// True only while DropDownManager.DropDown runs, so enter events raised by showing the
		/// window do not count as the user moving the mouse in.
		/// </summary>
		private bool		isDroppingDown;


        /// <summary>
        /// Creates a new instance for the specified value list.
        /// </summary>
        /// <param name="valueList">The ValueList that manages this control.</param>
        public ValueListDropDown( ValueList valueList )
		{
            if ( valueList == null )
                throw new ArgumentNullException( "valueList" );
			this.valueList = valueList;
		}


		#region AppearanceManager

		internal ValueListDropDownAppearanceManager AppearanceManager
		{
			get
			{
				if ( this.appearanceManager == null )
					this.appearanceManager = new ValueListDropDownAppearanceManager(this);

				return this.appearanceManager;
			}
		}
		#endregion //AppearanceManager

		#region ControlUIElement

        /// <summary>
        /// The control's UI element hierarchy.
        /// </summary>
        protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.mainElement == null )
				{
					IValueListOwner owner = this.ValueListOwner;
					IUltraControl c = owner != null ? owner.UltraControl : null;
					// Created lazily because the owner can be null here; the wrapper control is
					// then built with a null IUltraControl.
					this.mainElement = new ValueListDropDownUIElement( this, new ValueListDropDownUltraControl( this, c ) );
				}

				return this.mainElement;
			}
		}
		#endregion //ControlUIElement

		#region CurrentState

		/// <summary>
		/// Gets the current state of the drop down.
		/// </summary>
		public ValueListDropDownStates CurrentState
		{
			get
			{
				ValueListDropDownStates states = ValueListDropDownStates.None;

				int	index = this.SelectedIndex;

				int	count = this.ValueListItems.Count;

				if ( index != -1 )
					states |= ValueListDropDownStates.HasSelectedItem;

				if ( index == 0 )
					states |= ValueListDropDownStates.FirstItemIsSelected;

				// With an empty list, count - 1 is -1 and index is -1, so "no selection" also
				// raises LastItemIsSelected.
				if ( index == count - 1 )
					states |= ValueListDropDownStates.LastItemIsSelected;
				
				if ( this.IsDroppedDown )
					states |= ValueListDropDownStates.IsDroppedDown;

				return states;
			}
		}
		#endregion //CurrentState

		#region DropDownManagerCloseUpEventHandler

		private EventHandler DropDownManagerCloseUpEventHandler
		{
			get
			{
				if ( this.dropDownManagerCloseUpEventHandler == null )
					this.dropDownManagerCloseUpEventHandler = new EventHandler( this.OnDropDownManagerCloseUp );
				return this.dropDownManagerCloseUpEventHandler;
			}
		}
		#endregion //DropDownManagerCloseUpEventHandler

		#region HasMRUItems

		/// <summary>
		/// Gets a value indicating whether the drop down has valueListItems in its MRU list.
		/// </summary>
		public bool HasMRUItems
		{
			get { return this.MRUItems.Count > 0; }
		}
		#endregion //HasMRUItems

		#region HighlightItemIndex

		/// <summary>
		/// The drop down element that is currently highlighted.
		/// </summary>
		internal int HighlightItemIndex
		{
			get { return this.highlightItemIndex; }
			set { this.highlightItemIndex = value; }
		}
		#endregion //HighlightItemIndex

		#region InitialHighlightItemIndex

		internal int InitialHighlightItemIndex
		{
			get
			{
				int selectedIndex = this.SelectedIndex;

				// With no MRU rows, Items and ValueListItems share the same indices, so the
				// selected index can be used as is.
				if ( selectedIndex < 0 || this.HasMRUItems == false )
					return selectedIndex;

				ValueListItem selectedItem = this.ValueListItems[ selectedIndex ];

				ArrayList list = this.MRUItems;

				int listIndex = -1;
				// Prefers the MRU copy of the item, but only when that row fits in the visible
				// part of the list.
				if ( this.IsMRUItemVisible( selectedItem, 0, out listIndex ) )
					return listIndex;

				// Otherwise the item is shown in the main list below the MRU block; for example,
				// with 3 MRU rows, selected index 5 becomes row 8.
				return selectedIndex + list.Count;
			}
		}
		#endregion //InitialHighlightItemIndex

		#region IsDroppedDown

		/// <summary>
		/// Gets a value that indicates whether the drop down is currently visible.
		/// </summary>
		public bool IsDroppedDown
		{
			get
			{
				IValueListOwner valueListOwner = this.ValueListOwner;
				Control parentControl = valueListOwner != null ? valueListOwner.Control : null;
				// Reports false during OnCloseUp even if the manager still shows the window, so
				// code run from the close notification sees the list as closed.
				return this.isInOnCloseUp == false && parentControl != null && DropDownManager.IsDroppedDown( parentControl );
			}
		}
		#endregion //IsDroppedDown

		#region Items

		/// <summary>
		/// Gets a collection of the items in the control, including MRU items.
		/// </summary>
		internal ValueListDropDownItemsCollection Items
		{
			get
			{
				if ( this.allItems == null )
					this.allItems = new ValueListDropDownItemsCollection( this );
                    
				return this.allItems;
			}
		}
		#endregion //Items

		#region LastMouseDownItemElement

		/// <summary>
		/// Gets or sets the element under the mouse at its most recent MouseDown.
		/// </summary>
		internal ValueListItemUIElement LastMouseDownItemElement
		{
			get { return this.lastMouseDownItemElement; }
			set { this.lastMouseDownItemElement = value; }
		}
		#endregion //LastMouseDownItemElement

		#region MaxDropDownItems
		/// <summary>
		/// Gets the maximum number of valueListItems that are displayed in the drop down.
		/// </summary>
		public int MaxDropDownItems
		{
			get { return this.valueList.MaxDropDownItems; }
		}
		#endregion //MaxDropDownItems

		#region MouseHasEnteredControl

		/// <summary>
		/// Returns whether the mouse has hovered inside of the control.
		/// </summary>
		internal bool MouseHasEnteredControl
		{
			get { return this.mouseHasEnteredControl; }
		}
		#endregion

		#region MRUItems

		// The items of the value list that are in the MRU list.
		internal ArrayList MRUItems
		{
			get
			{
				// The list is rebuilt only while it is empty. If the provider yields no matching
				// items, it is rebuilt again on every access.
				if ( this.mruItems == null )
					this.mruItems = new ArrayList( 0 );

				IMRUListProvider provider = this.valueList.MRUListProvider;

				// Clear happens only in Initialize, so later changes to the provider list do not
				// show up until the next drop down.
				if ( this.mruItems.Count == 0 )
				{
					if ( provider == null ||
						 provider.SupportsMRUList == false ||
						 provider.MaxItems == 0 )
						return this.mruItems;

					ArrayList list = provider.MRUList;

					for ( int i = 0; i < list.Count; i++ )
					{
						object value = list[i];

						int index = -1;
						// MRU values with no matching item in the value list are skipped, so the
						// MRU count can be smaller than the provider list.
						ValueListItem valueListItemTemp = this.ValueListItems.GetItemFromDataValue( ref index, value );

						if ( null != valueListItemTemp )
							this.mruItems.Add( valueListItemTemp );
					}
				}

				return this.mruItems;
			}
		}
		#endregion //MRUItems

		#region ScrollManager

		/// <summary>
		/// Gets the object reponsible for managing vertical scrolling in the list.
		/// </summary>
		internal ValueListDropDownScrollManager ScrollManager
		{
			get
			{
				if ( this.scrollManager == null )
					this.scrollManager = new ValueListDropDownScrollManager( this );

				return this.scrollManager;
			}
		}
		#endregion //ScrollManager

		#region SelectedIndex

		/// <summary>
		/// The index of the currently selected item in the drop down ValueListItems. -1 if no item is selected.
		/// </summary>
		public int SelectedIndex
		{
			get
			{
				// Clamps the field itself to -1 when the items list has shrunk below the stored
				// index.
				this.VerifySelectedIndex( ref selectedIndex );

				return selectedIndex;
			}

			set
			{
				this.SetSelectedIndexHelper( value, true );
			}
		}

		private void SetSelectedIndexHelper( int value, bool bringIntoView )
		{
			// Setting the same index again does nothing: no scrolling and no change notification.
			if ( value != this.selectedIndex )
			{
				int	count = this.ValueListItems.Count;

                // Valid values are -1 through count - 1. Other negative values are not rejected
                // here.
                if ( value != -1 && value >= count)
                    throw new IndexOutOfRangeException(); 

				this.selectedIndex = value;

				// The scroll position is given as a ValueListItems index, although the scroll
				// position counts rows of Items, which include the MRU rows.
				if ( bringIntoView )
					this.ScrollManager.SetScrollPosition( this.selectedIndex );

				OnSelectedIndexChanged( );
			}
		}

		/// <summary>
		/// Sets the field without a range check, without scrolling and without notification.
		/// </summary>
		internal void InitializeSelectedIndex( int value )
		{
			this.selectedIndex = value;
		}
		#endregion //SelectedIndex

		#region SelectedItem

		/// <summary>
		/// The currently selected ValueListItem in the drop down ValueListItems. null if no item is selected.
		/// </summary>
		public ValueListItem SelectedItem
		{
			get
			{
				int selectedIndex = this.SelectedIndex;
				if ( selectedIndex == -1 )
					return null;

				return this.ValueListItems[ selectedIndex ];
			}

			set
			{
				int index = this.ValueListItems.IndexOf( value );

				// Items not found in the list are ignored and the current selection is kept;
				// setting null never clears the selection.
				if ( index >= 0 )
					this.SelectedIndex = index;
			}
		}
		#endregion //SelectedItem

		#region Text

		/// <summary>
		/// The text display of the currently selected valueListItems in the drop down. Returns String.Empty if no item is selected.
		/// </summary>
		public override string Text
		{
			get
			{
				int selectedIndex = this.SelectedIndex;
				if ( selectedIndex < 0 ) 
					return string.Empty;

				return this.ValueListItems[selectedIndex].DisplayString;
			}

			set
			{
				IValueList valueList = this.ValueList;

				// set the SelectedIndex
				int index = this.SelectedIndex;

				// GetValue looks up the text and receives the current index by ref, so it may
				// update the index when it finds a match.
				object valueActual  = valueList.GetValue(value, ref index);

				// Text that matches no item clears the selection.
				if ( valueActual == null )
					index = -1;

				this.SelectedIndex = index;
			}
		}
		#endregion //Text


		#region UIElement

		/// <summary>
		/// Gets the main UI element of the control
		/// </summary>
		public ValueListDropDownUIElement UIElement
		{
			get { return this.ControlUIElement as ValueListDropDownUIElement; }
		}
		#endregion //UIElement

		#region Value

		/// <summary>
		/// The data value of the currently selected ValueListItem in the drop down valueListItems. null if no item is selected.
		/// </summary>
		public object Value
		{
			get
			{
				int selectedIndex = this.SelectedIndex;
				if ( selectedIndex < 0 )
					return null;

				return this.ValueListItems[selectedIndex].DataValue;
			}

			set
			{
				IValueList valueList = this.ValueList;

				int index = this.SelectedIndex;
				// The returned text is only used to test for a match; null means no item carries
				// this value, so the selection is cleared.
				string widthCheckString  = valueList.GetText(value, ref index);

				if ( widthCheckString == null )
					index = -1;
				
				this.SelectedIndex = index;
			}
		}
		#endregion //Value

		#region ValueList

		/// <summary>
		/// Returns the ValueList that manages this control.
		/// </summary>
		public ValueList ValueList
		{
			get { return this.valueList; }
		}
		#endregion //ValueList

		#region ValueListItems

		/// <summary>
		/// Returns the ValueListItems that are displayed in the control
		/// </summary>
		public ValueListItemsCollection ValueListItems
		{
			get { return this.ValueList.ValueListItems; }
		}
		#endregion //ValueListItems

		#region ValueListOwner

		internal IValueListOwner ValueListOwner
		{
			get { return this.ValueList.Owner; }
		}
		#endregion //ValueListOwner

		#region Misc Methods

		/// <summary>
		/// Scrolls the control so that the ValueListItem with the specified index is in view.
		/// </summary>
		/// <param name="index">The integer index of the item to ensure is visible.<seealso cref="ValueListDropDown.MaxDropDownItems"/></param>
		/// <param name="keyAction">The ValueListDropDownAction that represents the reason for the call.</param>
		/// <remarks>
		/// <para class="body">This method will only change the control's scroll position if the ValueListItem with the specified index is not in view when the method is called. 
		/// For the SelectNextItem and PageDown actions, the control is scrolled so that the desired ValueListItem is the last item that fits in the list; 
		/// otherwise the desired ValueListItem becomes the first visible item.</para>
		/// <para class="body">Possible reasons for calling this method includes responding to Page Up, Page Down, Down Arrow, or Up Arrow key presses so that the user can navigate 
		/// through the list.</para>
		/// <para class="body"><seealso cref="MaxDropDownItems"/></para>
		/// </remarks>
		public void BringItemIntoView( int index, ValueListDropDownAction keyAction )
		{
			// Does nothing if the row is already fully visible, so repeated key presses within the
			// page do not scroll.
			if ( this.IsItemInView( index ) )
				return;

			int	scrollToIndex = index;

			switch ( keyAction )
			{
				case ValueListDropDownAction.SelectNextItem:
					case ValueListDropDownAction.PageDown:
				{
					int	heightsum	= 0;
					int	lastIndex	= scrollToIndex;

					ValueListDropDownItemsCollection items = this.Items;

					ValueListItemMetrics itemMetrics  = this.valueList.ItemMetrics;

					int	verticalExtent = this.UIElement.RectInsideBorders.Height;

					// Walks upward from the target row, adding up row heights until the viewport
					// is filled, to find the first row that leaves the target at the bottom.
					for ( scrollToIndex = lastIndex; scrollToIndex >= 0; scrollToIndex-- )
					{
						ValueListItem valueListItem  = items[scrollToIndex];
						Size			 itemSize = itemMetrics.GetItemSize( valueListItem );

						heightsum += itemSize.Height;

						//	Check to see if sum of heights exceeds height of unmasked 
						//	portion of the list.  Note tha we must remove the 
						//	partial item which was calculated in the 'for' loop.
						if ( heightsum >= verticalExtent )
						{
							// An exact fit keeps the current row as the top row; an overflow drops
							// it so the top row is not cut off. If the loop runs past row 0, the
							// scroll position ends up as -1.
							if ( heightsum == verticalExtent )
								break;
							else
							{
								scrollToIndex++;
								break;
							}
						} // if ( heightsum >= vertExt - hgt )
					} // for scrollToIndex
				}
					break;
			} // switch
			
			this.ScrollManager.SetScrollPosition( scrollToIndex );

			this.UIElement.DirtyChildElements();
		}
    
		/// <summary>
		/// Closes up the drop down.
		/// </summary>
		public void DoCloseUp( ) 
		{
			this.DoCloseUp( false );
		}

        /// <summary>
        /// Closes up the drop down.
        /// </summary>
        /// <param name="closeDropDownManager">If true, also calls the CloseDropDown method of the DropDownManager object.</param>
		public void DoCloseUp( bool closeDropDownManager ) 
		{
			this.OnCloseUp( closeDropDownManager );
		}

        /// <summary>
        /// Causes the drop down to be dropped down.
        /// </summary>
        /// <param name="editRect">Must be in screen coordinates.</param>
        /// <param name="index">The index of the item to select.</param>
        public bool DoDropDown( Rectangle editRect, int index )
		{
			if ( this.IsDroppedDown )
				return true;

			IValueListOwner valueListOwner = this.ValueListOwner;

			// no owner?
			if ( valueListOwner == null )
				return false;

			// Stored directly so no SelectedIndexChanged is raised while opening; an index past
			// the end is then cleared to -1.
			this.selectedIndex = index;
			this.VerifySelectedIndex( ref this.selectedIndex );

			// Must run before the size is measured: it sets the font and item height, resets the
			// MRU rows, and sets the highlight and scroll position.
			this.Initialize( );			

			Control	parentControl = valueListOwner.Control;
			Size		dropDownSize = this.GetDropDownSize( editRect, false, true );
			Point		location = this.GetDropDownLocation( editRect, dropDownSize );

            EventHandler dropDownManagerCloseUpEventHandler = this.DropDownManagerCloseUpEventHandler;

		    try
		    {
		        this.isDroppingDown = true;
				DropDownManager.DropDown( parentControl, this, null,
                                                dropDownManagerCloseUpEventHandler,
                                                editRect, dropDownSize, location, false );

		    }
		    finally
		    {
		        this.isDroppingDown = false;
		    }


			// The drop down can fail to open or be closed at once, so the real state is read back
			// instead of assuming success.
			bool returnValue = DropDownManager.IsDroppedDown( parentControl );

			// Captures the mouse so that clicks and drags outside the list still arrive here and
			// can close it or drag scroll it.
			if ( returnValue && this.Capture == false)
			    this.Capture = true;


			return returnValue;

		}

		internal Point GetDropDownLocation( Rectangle editRect, Size dropdownSize )
		{
			DropDownListAlignment alignment = this.valueList.DropDownListAlignment;

			int		left = editRect.Left;

			int		vertical_extent = editRect.Width;
			int		dropdown_width  = dropdownSize.Width;

			switch ( alignment )
			{
				case DropDownListAlignment.Center:
					
					double	distance	 = 0;
					int	direction = 0;

					if ( dropdown_width > vertical_extent )
					{
						// Half the overflow goes on each side. For example, a list 120 wide under
						// an edit 100 wide starts 10 pixels left of the edit; an odd difference is
						// truncated.
						distance  = (int) ( (double) ( dropdown_width - vertical_extent ) / 2 );
						direction = -1;
					}
					else if ( dropdown_width < vertical_extent )
					{
						distance  = (int) ( (double) ( vertical_extent - dropdown_width ) / 2 );
						direction = 1;
					}

					left = editRect.Left + (int) distance * direction;
					break;

				case DropDownListAlignment.Right:
					// The right edges line up; the list may extend left of the edit.
					left = editRect.Right - dropdownSize.Width;
					break;

				default:
					break;
			}

			// The list always opens directly below the edit field; this method never flips it
			// above.
			return new Point( left, editRect.Bottom );
		}

		internal Size GetDropDownSize( Rectangle editRect, bool includeBorderWidth, bool includeBorderHeight )
		{
			
			int width  = 0;
			int height = 0;

			UIElementBorderWidths borderWidths = DrawUtility.CalculateBorderWidths( this.UIElement.BorderStyle );

			int horzBorderWidth = borderWidths.Left + borderWidths.Right;
			int vertBorderWidth = borderWidths.Top  + borderWidths.Bottom;


			int			itemHeight = this.GetItemHeight();

			
			// Get the maxDropDownItems
			//
			int	maxItems = this.valueList.MaxDropDownItems;

			// Get the number of items drop-down
			//
			int	dropDownCount = this.Items.Count;

			// Choose the number of valueListItems with valueListItems less than max.
			//
			dropDownCount = Math.Min( dropDownCount, maxItems );

			// Assumes every row has the same height, and counts MRU rows toward the maximum number
			// of items. For example, 10 items with a maximum of 8 and height 16 gives 128 before
			// borders and the separator.
			height = dropDownCount * itemHeight;

			// Add to the height for the borders
			//
			if ( includeBorderHeight )
				height += vertBorderWidth;

			// If the drop down has MRU items, add to height for the separator.
			if ( this.HasMRUItems )
				height += ValueListDropDownMRUSeparatorUIElement.defaultHeight;

			// Get the width to display.
			//
			int	dropDownListWidth	= this.valueList.DropDownListWidth;
			// A positive value raises any smaller width to this minimum.
			int	minWidth			= this.valueList.DropDownListMinWidth;

			// Positive DropDownListWidth means just set it.
			if ( dropDownListWidth > 0 )
				width = dropDownListWidth;

			// 0 means to use the textbox width
			else if ( dropDownListWidth == 0 )
				width = editRect.Width;

			// negative means to get width from text width
			else// if ( dropDownListWidth < 0 )
			{
				// Use the scroll extent, with a minimum of the edit width
				width = this.ScrollManager.ScrollExtent.Width;
				
				// If the height will require vertical scrolling, add in 
				// the vertical scrollbar width
				//
				if (this.ScrollManager.NeedsVerticalScrollbar(height))
					width += SystemInformation.VerticalScrollBarWidth;

				// An automatic width is never narrower than the edit field.
				width = Math.Max(editRect.Width, width);
			}

			if ( minWidth > 0 )
				width = Math.Max( width, minWidth );


			// Add to the width for the borders
			//
			if ( includeBorderWidth )
				width += horzBorderWidth;

			return new Size( width, height );
		}

		private int GetItemHeight()
		{
			// If there is an ItemHeightResolve handler use it.
			//
			if ( this.valueList.DrawMode == DrawMode.OwnerDrawVariable )
			{
				bool cancel   = false;
				int	heightArg = 0;

				// When the owner-draw handler cancels, its height is used without measuring and
				// without reading ItemHeight.
				this.valueList.ItemMetrics.GetItemHeightInfo( out cancel, out heightArg );

				if ( cancel )
					return heightArg;
			}
			
			// Fallback in case the measurement below throws.
			int	rect_height = this.Font.Height;

			// Put the try/catch around just the graphics usage
			// to guard against SecurityExceptions.
			//
			try
			{
				// Any exception here, not only security exceptions, is swallowed, and the font
				// height is kept.
				using( Graphics g =  this.CreateGraphics( ) )
				{
					rect_height = Size.Ceiling( DrawUtility.MeasureString( g, 
						ValueListItemMetrics.genericHeightMeasurementString, this.Font, 
						DrawUtility.GetGdiDrawStringFlags(this.valueList.Owner) ) ).Height;
				}
			}
			catch
			{
			}

			int	itemHeight = this.valueList.ItemHeight;

			// A zero or negative ItemHeight means the measured height is used.
			if ( itemHeight <= 0 )
				return rect_height;

			return itemHeight;
		}

		// initialize private members
		private void Initialize( )
		{
			if ( this.mruItems != null )
				this.mruItems.Clear( );

			this.lastMouseDownItemElement = null;
			// Depends on the MRU list that was just cleared, so this step must follow the Clear.
			this.highlightItemIndex = this.InitialHighlightItemIndex;
			this.ScrollManager.SetScrollPosition( this.highlightItemIndex );

			this.mouseHasEnteredControl = false;

			this.ScrollManager.IsDirty	= true;

			IValueListOwner owner = this.ValueListOwner;
			if ( owner != null )
			{
				// The drop down is parented to the owner control before the owner font is read.
				this.Parent = owner.Control;

				AppearanceData appData = new AppearanceData();
				AppearancePropFlags flags = AppearancePropFlags.FontData;
				owner.ResolveValueListAppearance( ref appData, flags );
				this.SetFont( ref appData );

				this.ScrollManager.ScrollBarLook = owner.ScrollBarLook;
			}

		}

		internal void InternalOnMouseWheel( MouseEventArgs args )
		{
			this.OnMouseWheel(args);
		}
		
		/// <summary>
		/// Returns a value that indicates whether an item is visible.
		/// </summary>
		/// <param name="index">integer. the zero-based index of the item</param>
		/// <returns>bool. true if the item is visible, false otherwise</returns>
		public bool IsItemInView( int index )
		{
			int	yScrollOffset = this.ScrollManager.ScrollPosition;

			// Rows above the top row are out of view. No check is made for indices past the end;
			// the loop just ends and returns false.
			if ( index < yScrollOffset )
				return false;

			int	heightsum	= 0;
			int	lastIndex	= yScrollOffset;

			ValueListDropDownItemsCollection items = this.Items;

			int	count = items.Count;


			ValueListItemMetrics itemMetrics  = this.valueList.ItemMetrics;

			int	verticalExtent = this.UIElement.RectInsideBorders.Height;

			for ( int i = lastIndex; i < count; i++ )
			{
				ValueListItem valueListItem  = items[i];
				Size			 itemSize = itemMetrics.GetItemSize( valueListItem );

				heightsum += itemSize.Height;

				//	Check to see if sum of heights exceeds height of unmasked 
				//	portion of the list.  Note tha we must remove the 
				//	partial item which was calculated in the 'for' loop.
				if ( heightsum >= verticalExtent )
					return false;

				if ( i == index )
					return true;
			}

			return false;
		}

		/// <summary>
		/// Returns whether the specified ValueListItem is shown among the visible MRU items.
		/// </summary>
		/// <param name="valueListItem">The ValueListItem of interest.</param>
		/// <param name="startIndex">An integer value from which to start the search. </param>
		/// <param name="listIndex">Receives the index of the item in the drop down, or -1.</param>
		/// <returns>true if the item is a visible MRU item, false otherwise.</returns>
		internal bool IsMRUItemVisible( ValueListItem valueListItem, int startIndex, out int listIndex )
		{
			listIndex = -1;

			if ( valueListItem == null || this.HasMRUItems == false )
				return false;

			ArrayList list  = this.MRUItems;
			int			count = list.Count;

			// Only the MRU rows are searched; a start index at or past their count cannot match.
			if ( startIndex >= count )
				return false;

			int	indexOfItem = list.IndexOf( valueListItem );

			if ( indexOfItem < 0 )
				return false;

			ValueListDropDownItemsCollection items = this.Items;

			ValueListItemMetrics itemMetrics  = this.valueList.ItemMetrics;

			Size	dropDownSize = this.UIElement.RectInsideBorders.Size;

			
			int runningTotal = 0;

			// Iterate through the displayed ValueListItems, summing the height of each until it either exceeds
			//the height of the drop down or the specified ValueListItem is found.
			//
			for ( int i = startIndex; i < count; i++ )
			{
				ValueListItem item  = items[i];

				if ( item == valueListItem )
				{
					// This is the ValueListItem we are looking for. Return the index.
					listIndex = i;
					return true;
				}

				Size	itemSize = itemMetrics.GetItemSize( item );
				runningTotal += itemSize.Height;
				
				// Unlike IsItemInView, a row that exactly reaches the bottom edge still counts as
				// visible.
				if ( runningTotal > dropDownSize.Height )
					return false;
			}

			return false;
		}

        /// <summary>
        /// Closes up the drop down and notifies the owner.
        /// </summary>
        /// <param name="closeDropDownManager">If true, also closes the drop down through the DropDownManager.</param>
		protected virtual void OnCloseUp( bool closeDropDownManager )
		{
		    // Closing the manager raises OnDropDownManagerCloseUp, which calls back in here; this
		    // guard stops that second call.
		    if (this.isInOnCloseUp)
		        return;

		    try
		    {
		        this.isInOnCloseUp = true;

		        IValueListOwner owner = this.ValueListOwner;
		        if (owner != null)
		        {
		            if (closeDropDownManager)
		                DropDownManager.CloseDropDown(owner.Control);

		            // The owner may open the list again from this notification. If so, the capture
		            // and drag timer are kept for the new drop down.
		            owner.OnCloseUp();

		            if (this.IsDroppedDown)
		                return;
		        }

				if ( this.Capture == true )
					this.UIElement.TerminateCapture( );

				this.Capture = false;

				// kill any drag scroll timer that might be running
				this.ScrollManager.KillDragScrollTimer( false );
		    }
		    finally
		    {
		        this.isInOnCloseUp = false;
		    }
		}

		private void OnDropDownManagerCloseUp( object sender, EventArgs e )
		{
			this.OnCloseUp( false );
		}
        

		internal void EditorTextChangedHelper( int index )
		{
		}
		
		# region Base Class Overrides

		/// <summary>
		/// Processes the specified action
		/// </summary>
		/// <param name="e">Event Args</param>
		protected override void OnMouseEnterElement( UIElementEventArgs e )
		{
			// Enter events raised while the window is first shown under a still cursor are
			// ignored.
			if ( this.isDroppingDown == false && e.Element is ValueListDropDownUIElement )
				this.mouseHasEnteredControl = true;

			base.OnMouseEnterElement( e );
		}

        /// <summary>
        /// Raises the MouseDown event.
        /// </summary>
        /// <param name="e">Event Args</param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown( e );
		}

        /// <summary>
        /// Scrolls the list while the left button is dragged above or below it.
        /// </summary>
        /// <param name="e">Event Args</param>
		protected override void OnMouseMove( MouseEventArgs e )
		{
			base.OnMouseMove( e );

			if ( this.mouseHasEnteredControl == true && e.Button == MouseButtons.Left )
			{
				Point mousePosition  = new Point( e.X, e.Y );
				Rectangle	rect  = this.UIElement.Rect;

				// We should use the bounds of the element not the
				// inside borders for this check. This was causing 
				// the value list to close when running the designer.
				//
				if ( mousePosition.Y < 0 || mousePosition.Y > rect.Bottom )
				{
					int direction			  = mousePosition.Y < 0 ? -1 : 1;
					int deltaFromExtremity = mousePosition.Y < 0 ? Math.Abs( mousePosition.Y ) : mousePosition.Y - rect.Bottom;

					this.ScrollManager.OnDragScrollPositionChanged( deltaFromExtremity, direction );
				}
				else
				{
					// Inside the list the drag scroll stops, but the timer is left in place.
					this.ScrollManager.OnDragScrollPositionChanged( 0, 0 );
				}
			}
			else
				this.ScrollManager.KillDragScrollTimer( false );
		}
		
		/// <summary>
		/// Processes the specified action
		/// </summary>
		/// <param name="e">Event Args</param>
		protected override void OnMouseUp( MouseEventArgs e )
		{
			base.OnMouseUp( e );

			if ( e.Button == MouseButtons.Left )
			{
				Point mousePosition  = new Point( e.X, e.Y );

				// Get the ValueListItem that is currently selected
				//
				ValueListItem previousSelectedItem = this.SelectedItem;

				ValueListItem itemToTest = null;

				// Get the ValueListItem (in the stack) that was hit when the mouse went down.
				//
				ValueListItemUIElement lastMouseDownItemElement		= this.LastMouseDownItemElement;

				// Returns null when the list is not dropped down, so the last mouse down item is
				// used instead.
				ValueListItem itemAtCurrentPosition			= this.ValueListItemFromPoint( mousePosition );

				// The item at the current position always overrides the item of the last mouse down
				//
				if ( itemAtCurrentPosition != null )
					itemToTest = itemAtCurrentPosition;
				else
					itemToTest = lastMouseDownItemElement != null ? lastMouseDownItemElement.ValueListItem : null;
				
				// If we found a ValueListItem, and it's different from the selected one, select it.
				if ( itemToTest != null && itemToTest != previousSelectedItem )
					this.SelectItemByMouse( itemToTest );
				
				// If the mouse has entered the control, turn off the capture
				if ( this.mouseHasEnteredControl && this.Capture )
					OnCloseUp( true );
			}
		}
		
		/// <summary>
		/// Processes the specified action
		/// </summary>
		/// <param name="e">Event Args</param>
		protected override void OnMouseWheel( MouseEventArgs e )
		{
			base.OnMouseWheel( e );

			HandledMouseEventArgs handled = e as HandledMouseEventArgs;
			if ( null != handled )
			{
				// Another handler already used the wheel event; marking it handled stops the
				// parent from scrolling as well.
				if ( handled.Handled )
					return;
				
				handled.Handled = true;
			}                
			
			// Use a mousewheel or scrollbar move to move the column page offsets.
			this.ScrollManager.DoDragScroll( e );
		}

		/// <summary>
		/// Notifies the value list that the selected index has changed.
		/// </summary>
		protected virtual void OnSelectedIndexChanged( )
		{
			this.valueList.ProcessSelectedIndexChanged( this.selectedIndex, false );
		}
		

		/// <summary>
		/// Notifies the value list that the selection change has been committed.
		/// </summary>
		protected virtual void OnSelectionChangeCommitted( )
		{
			this.valueList.ProcessSelectionChangeCommitted( );
		}
		#endregion

		/// <summary>
		/// Causes an action to be processed.
		/// </summary>
		/// <param name="actionCode"><see cref="ValueListDropDownAction"/></param>
		/// <returns>Indicates whether the Action was handled.</returns>
		public bool PerformAction( ValueListDropDownAction actionCode )
		{
			return this.PerformAction( actionCode, false, false );
		}
		
		/// <summary>
		/// Causes an action to be processed.
		/// </summary>
		/// <param name="actionCode">The action to process.</param>
		/// <param name="shift">Whether the Shift key is down.</param>
		/// <param name="control">Whether the Control key is down.</param>
		/// <returns>Indicates whether the Action was handled.</returns>
		public bool PerformAction( ValueListDropDownAction actionCode, bool shift, bool control )
		{
			int newIndex  = this.HighlightItemIndex;
			int	pageSize  = this.MaxDropDownItems;
			
			int yOffset = this.ScrollManager.ScrollPosition;

			bool returnValue = false;

			switch( actionCode )
			{
				case ValueListDropDownAction.SelectFirstItem:
				case ValueListDropDownAction.SelectNextItem:
				case ValueListDropDownAction.SelectPreviousItem:
				case ValueListDropDownAction.PageUp:
				case ValueListDropDownAction.PageDown:
					int oldIndex = newIndex;

					switch ( actionCode )
					{
						case ValueListDropDownAction.SelectFirstItem:
							// Moves to the top visible row, not to row 0.
							newIndex = yOffset;
							break;
                        case ValueListDropDownAction.SelectPreviousItem:
                            newIndex--;
                            break;
						case ValueListDropDownAction.SelectNextItem:
							newIndex++;
							break;
						case ValueListDropDownAction.PageUp:
							newIndex -= pageSize;
							break;
						case ValueListDropDownAction.PageDown:
							newIndex += pageSize;
							break;
					}

					// Actions that leave the index unchanged are not handled, which lets the
					// caller process the key itself.
					if ( newIndex != oldIndex && this.Items.Count > 0 )
					{
						// Clamped into Items, which includes the MRU rows. An empty list is not
						// handled here.
						newIndex = Math.Min( newIndex, this.Items.Count - 1 );
						newIndex = Math.Max( newIndex, 0 );

						this.HighlightItemIndex = newIndex;

						this.SelectItemByKeyboard( this.highlightItemIndex, actionCode );

						returnValue = true;
					}
					break;

				case ValueListDropDownAction.CommitSelection:
					this.OnSelectionChangeCommitted();
					returnValue = true;
					break;

				case ValueListDropDownAction.CloseDropDown:
					this.OnCloseUp(true);
					returnValue = true;
					break;
			}

			if ( returnValue == true )
				this.UIElement.DirtyChildElements();

			return returnValue;
		}

		internal void SelectItemByKeyboard( int index, ValueListDropDownAction keyAction )
		{
			// Converts the MRU-aware row into an index into ValueListItems for selecting, while
			// scrolling still uses the row index.
			ValueListItem item	= this.Items[index];
			int		i		= this.ValueListItems.IndexOf( item );

			if ( i >= 0 )
			{
				// No scroll here, because BringItemIntoView then scrolls using the direction of
				// the key.
				this.SetSelectedIndexHelper( i, false );
				this.BringItemIntoView( index, keyAction );
			}
		}

		internal void SelectItemByMouse( ValueListItem valueListItem )
		{
			int		valueListItemIndex = this.ValueListItems.IndexOf( valueListItem );

			if ( valueListItemIndex >= 0 )
			{
				this.SetSelectedIndexHelper( valueListItemIndex, false );
				// Mouse selection is committed at once; keyboard selection waits for
				// CommitSelection.
				this.OnSelectionChangeCommitted();
			}
		}

		/// <summary>
		/// Returns the element that is painted at the specified point.
		/// </summary>
		/// <param name="X">The X coordinate of the point. This value is relative to the upper left corner of the Control.</param>
		/// <param name="Y">The Y coordinate of the point. This value is relative to the upper left corner of the Control.</param>
		/// <returns>A <see cref="ValueListItem"/>.</returns>
		public ValueListItem ValueListItemFromPoint( int X, int Y )
		{
			return ValueListItemFromPoint( new Point( X, Y ) );
		}

		/// <summary>
		/// Returns the element that is painted at the specified point.
		/// </summary>
		/// <param name="point">The point for which to test.</param>
		/// <returns>The ValueListItem at the point, or null.</returns>
		public ValueListItem ValueListItemFromPoint( Point point )
		{
			if ( !this.IsDroppedDown )
				return null;

			ValueListDropDownUIElement dropDownElement = this.UIElement;

			UIElement resultElement  = dropDownElement.ElementFromPoint( point );

			// Climbs the parents so that clicking the text or image inside an item still finds the
			// item.
			while ( resultElement != null )
			{
				ValueListItemUIElement valueListItemUIElement = resultElement as ValueListItemUIElement;

				if ( valueListItemUIElement != null )
					return valueListItemUIElement.ValueListItem;

				resultElement = resultElement.Parent;
			}

			return null;
		}

		/// <summary>
		/// Sets the specified index to -1 if it is beyond the end of the ValueListItems.
		/// </summary>
		/// <param name="selectedIndex">The index to verify.</param>
		private void VerifySelectedIndex( ref int selectedIndex )
		{
			if ( selectedIndex >= 0 )
			{
				ValueListItemsCollection items = this.ValueListItems;

				if ( selectedIndex >= items.Count )
					selectedIndex = -1;
			}
		}


        /// <summary>
        /// Sets the font.
        /// </summary>
        /// <param name="appData">The resolved appearance holding the font data.</param>
        internal void SetFont(ref AppearanceData appData)
        {
            IValueListOwner owner = this.ValueListOwner;

            if ( owner == null || owner.Control == null )
                return;

            // Starts from the owner's font each time so that font data from an earlier appearance
            // does not carry over.
            this.Font = owner.Control.Font;

            if (appData.HasFontData)
            {
                Font newFont = appData.CreateFont(this.Font);

                if (newFont != null)
                    this.Font = newFont;
            }
        }

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="UltraControlBase"/>
        /// </summary>
        /// <param name="disposing">A boolean value indicating whether the object is currently being disposed.</param>
        protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if ( this.scrollManager != null )
					this.scrollManager.Dispose();
			}

			base.Dispose (disposing);
		}

		#endregion //Misc Methods
	}


    /// <summary>
    /// Object within the ValueListDropDown that represents its collection of ValueListItems.
    /// </summary>
	internal class ValueListDropDownItemsCollection : CollectionBase 
	{
        #region Private Members

		private ValueListDropDown control;

        #endregion //Private Members

        #region Constructor

        /// <summary>
        /// Creates a new instance of the ValueListDropDownItemsCollection, associating it with the specified ValueListDropDown.
        /// </summary>
        /// <param name="control">The owning ValueListDropDown.</param>
        public ValueListDropDownItemsCollection(ValueListDropDown control)
		{
			this.control = control;
		}

        #endregion //Constructor

        #region Methods

        /// <summary>
        /// Does nothing; the items come from the value list and the MRU list.
        /// </summary>
        public new void Clear( )
		{
        }
		/// <summary>
		/// Returns the index of the specified ValueListItem in the drop down.
		/// </summary>
		/// <param name="valueListItem">The ValueListItem for which to find the index.</param>
		/// <returns>An integer value of zero or greater if the ValueListItem is in the collection. -1 if it is not found.</returns>
		public int IndexOf( ValueListItem valueListItem )
		{
			int	index = this.MRUItems.IndexOf( valueListItem );

			if ( index >= 0 )
				return index;

			index = this.ValueListItems.IndexOf( valueListItem );

			if ( index >= 0 )
				index += this.MRUItems.Count;

			return index;
		}
        #endregion //Methods

        #region Properties

		#region Count
        /// <summary>
        /// Returns the number of items in the drop down.
        /// </summary>
        public new int Count
        {
            get
            {
				// An item in both lists is counted twice: once as an MRU row and once in the main
				// list.
				return this.MRUItems.Count + this.ValueListItems.Count;
            }
        }
		#endregion //Count

        #region ValueListItems
        
		// Returns the collection of valueListItems in the valueList.
        private ValueListItemsCollection ValueListItems
		{
			get	{ return this.control.ValueListItems; }
		}
		#endregion // ValueListItems

        #region MRUItems
        
		// Returns the collection of mru items.
		private ArrayList MRUItems
		{
			get { return this.control.MRUItems; }
		}
		#endregion //MRUItems

        #region Indexer

        /// <summary>
        /// Indexer that returns the ValueListItem at the specified index in the collection.
        /// </summary>
        public ValueListItem this[ int index ]
        {
            get
            {
				ArrayList mruItems = this.MRUItems;
				int			mruCount  = mruItems.Count;

				// Rows 0 to mruCount - 1 are MRU rows; the following rows map back into
				// ValueListItems. For example, with 2 MRU rows, row 5 is ValueListItems[3].
				if ( index < mruCount )
					return this.MRUItems[ index ] as ValueListItem;

                return this.ValueListItems[index - mruCount];
            }
        }
		#endregion //Indexer

		#endregion //Properties
	}
}
