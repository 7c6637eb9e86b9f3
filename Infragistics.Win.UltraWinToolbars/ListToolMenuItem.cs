/*
 * Represents one entry in a list tool's dropdown menu, identified only by an index into the tool's
 * ListToolItems collection. Values below -1 mark command entries such as cascade or tile rather
 * than list items. Nearly every property resolves through the underlying ListTool: text comes from
 * GetItemText, and appearance and clicks are forwarded with the same index. Enabled state comes
 * from the matching item or, for command entries, from whether the list has any items. Activate
 * and Deactivate toggle a local flag that DrawAsActive combines with the menu agent's state, and
 * in checkmark mode the selected item is drawn pressed while images are hidden.
 */
namespace Infragistics.Win.UltraWinToolbars
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Diagnostics;

    using Infragistics.Shared;
	using Infragistics.Win;
	using System.Drawing.Imaging;

	#region ListToolMenuItem

	internal class ListToolMenuItem : ToolMenuItem
	{
		#region Constants

		/// <summary>
		/// Negative codes stored in listToolItemIndex for command entries; IsSpecialEntry treats
		/// any index below -1 as one of these, so -1, the field's initial value, is not a special
		/// entry.
		/// </summary>
		internal const int MOREITEMS_ENTRY = -2;		
		internal const int ARRANGEICONS_ENTRY = -3;
		internal const int CASCADE_ENTRY = -4;
		internal const int CLOSEWINDOWS_ENTRY = -5;
		internal const int TILEHORIZONTAL_ENTRY = -6;
		internal const int TILEVERTICAL_ENTRY = -7;
        internal const int MINIMIZE_ENTRY = -8;
        internal const int MAX_COMMANDS = 6;

		#endregion //Constants

		#region Private Vars

		/// <summary>
		/// Set by Activate only when the entry is enabled and activatable, cleared by Deactivate,
		/// and read by DrawAsActive.
		/// </summary>
		private bool	  activated			= false;
		/// <summary>
		/// When true, IsFirstInGroup returns true regardless of the index or the list tool's own
		/// settings.
		/// </summary>
		private bool	  forceFirstInGroup	= false;
		private bool	  isBeingCustomized = false;
		/// <summary>
		/// Zero or more selects ListTool.ListToolItems[index]; a value below -1 is one of the
		/// command codes above and has no list item.
		/// </summary>
		private int   listToolItemIndex	= -1;

		#endregion Private Vars

		#region Constructor

		public ListToolMenuItem (ToolBase listTool, int listToolItemIndex)
            : base(listTool)
        {
            this.listToolItemIndex = listToolItemIndex;
        }

		#endregion Constructor
		
		#region Base Class Overrides

            #region ActivatesTool

        protected override bool ActivatesTool
        {
            get
            {
                return true;
            }
        }

            #endregion ActivatesTool

            #region Activate

		protected internal override void Activate()
		{
            // call base class implementation
            //
			base.Activate();

            // in order to activate, this item must be both enabled and activatable
            //
			if ( this.Enabled && this.CanActivate )
			{
				// Activate self
				this.activated = true;
			}
		}

            #endregion Activate

            #region CanActivate

		protected internal override bool CanActivate
		{
			get
			{
				return base.CanActivate;
			}	
		}

            #endregion CanActivate

            #region Deactivate

		protected internal override void Deactivate()
		{
            // call base class implementation
            //
			base.Deactivate ();

			this.activated = false;
		}

            #endregion Deactivate

            #region DefaultAction
		internal override System.String DefaultAction
		{
			get
			{
				// The default-action description is offered only while the entry is enabled; a
				// disabled entry reports null.
				return this.Enabled ? SR.GetString("DefaultAction_Item_On_Menu") : null;
			}
		}
            #endregion DefaultAction
        
            #region DisplayCustomizeContextMenu
		protected internal override void DisplayCustomizeContextMenu (System.Drawing.Point location)
		{
			// no Customize menu for this type
		}
            #endregion DisplayCustomizeContextMenu

            #region DisplayImage

		protected internal override bool DisplayImage
		{
			get
			{
				// In checkmark mode the checkmark takes the image's place, so the image is hidden;
				// DrawAsPressed can only return true in that same mode.
				return !this.DrawStateUsingCheckmark;
			}
		}

            #endregion DisplayImage

            #region DisplayText
		
		protected internal override bool DisplayText
		{
			get
			{
				return true;
			}
		}
            #endregion DisplayText

            #region DoDefaultAction
		internal override void DoDefaultAction()
		{
			// Mirrors a click but does nothing for a disabled entry, since OnClick itself has no
			// Enabled check.
			if ( false == this.Enabled )
				return;

            this.OnClick();
		}

            #endregion DoDefaultAction
        
            #region DrawAsActive
		protected internal override bool DrawAsActive
		{
			get
			{
				// Highlighting needs both this entry's activated flag and the menu agent reporting
				// that menu items are activated; with no menu agent the entry is never drawn
				// active.
				return this.activated && this.MenuAgent != null && this.MenuAgent.MenuItemsActivated;
			}
		}
            #endregion DrawAsActive
        
            #region DrawAsPressed
		protected internal override bool DrawAsPressed
		{
			get
			{
				// Command entries and entries outside checkmark mode are never pressed; otherwise
				// only the entry whose ListToolItem is the list tool's SelectedItem is, which is
				// how the checkmark marks the current selection.
				if ( null == this.ListTool || this.IsSpecialEntry || false == this.DrawStateUsingCheckmark )
					return false;

				return this.ListTool.SelectedItem == this.ListToolItem && false == this.IsSpecialEntry;
			}
		}
		#endregion DrawAsPressed

            #region DrawStateUsingCheckmark
		protected internal override bool DrawStateUsingCheckmark
		{
			get
			{
				return null != this.ListTool && this.ListTool.DisplayCheckmark == true;
			}
		}
            #endregion DrawStateUsingCheckmark

            #region DropDown
		protected internal override void DropDown(Control owningControl,
			Point point, 
			Rectangle exclusionRect, 
			DropDownPosition dropDownPosition, 
			bool delay, 
			bool closeIfAlreadyOpen, 
			bool alignRight, 
			bool autocloseDropdown)
		{
			// No popup
		}

            #endregion DropDown

            #region Editor
		protected internal override EmbeddableEditorBase Editor
		{
			get
			{
				Debug.Fail("ToolMenuItem.Editor should not be called.");
				return null;
			}
		}
            #endregion Editor

            #region Enabled

		protected internal override bool Enabled
		{
			get
			{
                // Command entries act on the whole list, so they are enabled only while it has at
                // least one item; for example a cascade entry (index -4) over an empty list is
                // disabled.
                if ( IsArrangeIconsEntry
                    || IsCascadeEntry
                    || IsCloseWindowsEntry
                    || IsTileHorizontalEntry
                    || IsTileVerticalEntry
                    || IsMoreItemsEntry
                    || IsMinimizeEntry )
				{
					return this.ListTool.ListToolItems.Count > 0;
				}
                // Entries of a MdiWindowListTool are always enabled since their
                // ListToolItem can be null.
                else if (this.Tool is MdiWindowListTool)
                {
                    return true;
                }

				// A regular entry needs its item to exist and be enabled and the owning tool to be
				// enabled as resolved, so disabling either the item or the tool greys it out.
				return this.ListToolItem != null && this.ListToolItem.Enabled && this.Tool.EnabledResolved;
			}
		}

            #endregion Enabled

            #region OnClick

		protected internal override void OnClick()
		{
			// Forwards the raw index, including negative command codes, so the list tool receives
			// command codes as well as item positions and handles both.
			this.ListTool.DoDefaultActionForItem(this.listToolItemIndex);
		}

            #endregion OnClick

            #region GetMenuUIElement

		protected override UIElement GetMenuUIElement (UIElement parentElement, UIElement previousElement)
		{
			return base.GetMenuUIElement (parentElement, previousElement);
		}

            #endregion GetMenuUIElement
        
            #region GetMenuUIElementType

		protected internal override System.Type GetMenuUIElementType()
		{
			return base.GetMenuUIElementType();
		}

            #endregion GetMenuUIElementType
        
            #region GetTextSize

		protected internal override System.Drawing.Size GetTextSize ()
		{
			// Builds the appearance used for measuring. When the style resolution order uses
			// control info, the item's own appearance (or item 0's for command entries) is merged
			// first. ResolveAppearance then adds the tool-level settings into the same appData and
			// requestedProps before the text is measured.
			AppearanceData appData = new AppearanceData ();
            AppearancePropFlags requestedProps = (AppearancePropFlags)0x03E00008;

			// If we are in a specific style, get the appearance from the item
            if ( StyleUtils.GetResolutionOrder(this.ToolbarsManager).UseControlInfo )
            {
                // Special entries have no item of their own, so they borrow the appearance of item
                // 0. The Enabled rule does not stop this running on an empty list, so the
                // item count is checked before ListToolItems[0] is used.
                if (this.IsSpecialEntry)
                {
                    if (this.ListTool.ListToolItems.Count > 0)
                        this.ListTool.ListToolItems[0].Appearance.MergeData(ref appData, ref requestedProps);
                }
                else
                {
                    this.ListToolItem.Appearance.MergeData(ref appData, ref requestedProps);
                }
            }

            this.ResolveAppearance(ref appData, ref requestedProps, this.DrawAsActive);

			return GetTextSize (appData);
		}

            #endregion GetTextSize
        
            #region GetTextSize

		protected internal override System.Drawing.Size GetTextSize (AppearanceData appearance)
		{
			// Measures the string returned by Text, so command entries are measured with the
			// caption GetItemText gives for their code.
			return MeasureString(ref appearance, null, this.Text);
		}

            #endregion GetTextSize
        
            #region ImageList

		protected internal override System.Windows.Forms.ImageList ImageList
		{
			get
			{
				return null;
			}
		}

            #endregion ImageList

            #region IncrementClickCount

		protected internal override int IncrementClickCount()
		{
			return base.IncrementClickCount();
		}

            #endregion IncrementClickCount

            #region IsBeingCustomized
		protected internal override bool IsBeingCustomized
		{
			get
			{
				return this.isBeingCustomized;
			}
			set
			{
				this.isBeingCustomized = value;
				
				// Only turning customization on registers the tool with the toolbars manager;
				// setting false clears the local flag but leaves ToolBeingCustomized unchanged.
				if (value)					
					this.ToolbarsManager.ToolBeingCustomized = this.Tool;				
			}
		}
            #endregion IsBeingCustomized
        
            #region IsFirstInGroup

		protected internal override bool IsFirstInGroup
		{
			get
			{
				// A forced flag wins; otherwise only the entry at index 0 can start a group, so
				// command entries and later items return false.
				if (this.forceFirstInGroup)
                    return true;

				if (this.listToolItemIndex != 0)
					return false;

				MdiWindowListTool mdiWindowListTool = MdiWindowListTool;

				// The MdiWindowListTool will show visible command entries, so if
				// it has visible items, then it should be first in group.
				//
				if (null != mdiWindowListTool)
					return mdiWindowListTool.HasVisibleMenuCommands;

				// For a plain list tool, the first item follows the tool's own resolved
				// first-in-group setting.
				return this.ListTool.IsFirstInGroupResolved;
			}
		}
            #endregion IsFirstInGroup
        
            #region IsOpen

		protected internal override bool IsOpen
		{
			get 
			{ 
				return false;
			}
		}

            #endregion IsOpen

            #region IsPopup

		protected internal override bool IsPopup
		{
			get
			{
				return false;
			}
		}

            #endregion IsPopup

            #region IsSameMenuItem

		internal override bool IsSameMenuItem(MenuItemBase menuItem)
		{
			// After the base check, entries match when they refer to the same ListToolItem;
			// command entries all have a null item, so two command entries that pass the base
			// check also compare as equal.
			if ( false == base.IsSameMenuItem( menuItem ) )
				return false;
			
			// don't need to check type since base class handles that
			ListToolMenuItem compareItem = menuItem as ListToolMenuItem;
			return null != compareItem && this.ListToolItem == compareItem.ListToolItem;
		}

            #endregion IsSameMenuItem

            #region RecentlyUsed

		protected internal override bool RecentlyUsed
		{
			get
			{
				return true;
			}
		}

            #endregion RecentlyUsed

            #region ResolveAppearance

		protected internal override void ResolveAppearance (ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool drawAsActive)
		{
			// Passes the index and the pressed state so the list tool can resolve per-item
			// appearance; if the underlying tool is not a ListTool the appearance is left as
			// given.
			ListTool listTool = this.Tool.UnderlyingTool as ListTool;
			if ( null != listTool )
				listTool.ResolveAppearance (this.listToolItemIndex, ref appearance, ref requestedProps, drawAsActive, this.DrawAsPressed);
		}

            #endregion ResolveAppearance

            #region ShortcutText

		protected internal override string ShortcutText
		{
			// ListTool entries never have shortcuts
			get { return string.Empty; }
		}

            #endregion ShortcutText

            #region Text

		protected internal override string Text
		{
			get
			{
				ListTool listTool = this.ListTool;
				if ( null == listTool )
					return string.Empty;

				// The index is passed through unchanged, so command entries also get their
				// captions from the list tool.
				return listTool.GetItemText (this.listToolItemIndex);
			}
		}

            #endregion Text
        
            #region TextAreaSize
		protected internal override System.Drawing.Size TextAreaSize
		{
			get
			{
				// Starts from the base text size, replaces its width with a serialized Width
				// (instance props before shared props), then clamps it. For example, a 300-pixel
				// width with MaxWidthResolved 200 becomes 200, a 60-pixel width with
				// MinWidthResolved 100 becomes 100, and a maximum of zero or less means no upper
				// limit.
				Size textSize = base.TextAreaSize; 
                
                // The minimum and maximum sizes for menu entries restrict the text of the entry.
                //
                int minWidth = this.ListTool.MinWidthResolved;
                int maxWidth = this.ListTool.MaxWidthResolved;

                // Use the ShouldSerializeXXX methods on the ListTool's instance and shared props
                // so that serialized widths are honored.
                // 
                if ( this.ListTool.HasInstanceProps && this.ListTool.InstanceProps.ShouldSerializeWidth( ) )
					textSize.Width = this.ListTool.InstanceProps.Width;
                else if ( this.ListTool.SharedProps.ShouldSerializeWidth( ) )
					textSize.Width = this.ListTool.SharedProps.Width;

                // The minimum is checked first, so when MinWidthResolved exceeds a positive
                // MaxWidthResolved, a narrower width ends up at the minimum, above the maximum.
                if (textSize.Width < minWidth)
                    textSize.Width = minWidth;
                else if (textSize.Width > maxWidth && maxWidth > 0)
                    textSize.Width = maxWidth;

				return textSize;
			}
		}
            #endregion TextAreaSize
        
            #region Tool
		protected internal override ToolBase Tool
		{
			get
			{
				return base.Tool;
			}
		}
            #endregion Tool
		
		#endregion Base Class Overrides

		#region Properties

            #region ForceFirstInGroup

	internal bool ForceFirstInGroup
	{
		get
		{
			return this.forceFirstInGroup;
		}
		set
		{
			this.forceFirstInGroup = value;
		}
	}

            #endregion ForceFirstInGroup

            #region ListToolItemIndex

        internal int ListToolItemIndex
        {
            get
            {
                return this.listToolItemIndex;
            }
        }

            #endregion ListToolItemIndex

            #region IsArrangeIconsEntry

        private bool IsArrangeIconsEntry
        {
            get
            {
                return this.listToolItemIndex == ARRANGEICONS_ENTRY;
            }
        }

            #endregion IsArrangeIconsEntry

            #region IsCascadeEntry

        private bool IsCascadeEntry
        {
            get
            {
                return this.listToolItemIndex == CASCADE_ENTRY;
            }
        }

            #endregion IsCascadeEntry
        
            #region IsCloseWindowsEntry

        private bool IsCloseWindowsEntry
        {
            get
            {
                return this.listToolItemIndex == CLOSEWINDOWS_ENTRY;
            }
        }

            #endregion IsCloseWindowsEntry
        
            #region IsMinimizeEntry

		private bool IsMinimizeEntry
		{
			get { return this.listToolItemIndex == MINIMIZE_ENTRY; }
		}

			#endregion IsMinimizeEntry

			#region IsMoreItemstEntry

        private bool IsMoreItemsEntry
        {
            get
            {
                return this.listToolItemIndex == MOREITEMS_ENTRY;
            }
        }

            #endregion IsMoreItemstEntry

            #region IsSpecialEntry

        private bool IsSpecialEntry
        {
            get
            {
                // Covers every command code from -2 through -8 and any other value below -1; -1
                // and non-negative indexes are not special.
                return this.listToolItemIndex < -1;
            }
        }

            #endregion IsSpecialEntry

            #region IsTileHorizontalEntry

        private bool IsTileHorizontalEntry
        {
            get
            {
                return this.listToolItemIndex == TILEHORIZONTAL_ENTRY;
            }
        }

            #endregion IsTileHorizontalEntry

            #region IsTileVerticalEntry

        private bool IsTileVerticalEntry
        {
            get
            {
                return this.listToolItemIndex == TILEVERTICAL_ENTRY;
            }
        }

            #endregion IsTileVerticalEntry

			#region ListTool

		private ListTool ListTool
		{
			get
			{
				// If tool is null then return null
				if (this.Tool == null)
					return null;

				// Null when there is no tool or the underlying tool is not a ListTool; Text and
				// DrawAsPressed check for that case.
				return this.Tool.UnderlyingTool as ListTool;
			}
		}

            #endregion ListTool

            #region ListToolItem
		private ListToolItem ListToolItem
		{
			get
			{
				// Command entries have no backing item and return null; any other index is used
				// directly as a position in ListToolItems.
				if ( this.IsSpecialEntry )
					return null;

				return this.ListTool.ListToolItems[this.listToolItemIndex];
			}
		}
            #endregion ListToolItem

            #region MdiWindowListTool
		private MdiWindowListTool MdiWindowListTool
		{
			get
			{
				// If tool is null then return null
				if (this.Tool == null)
					return null;

				// Non-null only when the underlying tool is an MdiWindowListTool, which
				// IsFirstInGroup uses to decide whether the first window entry opens a group.
				return this.Tool.UnderlyingTool as MdiWindowListTool;
			}
		}
            #endregion MdiWindowListTool

		#endregion Properties
	}

	#endregion ListToolMenuItem
}
