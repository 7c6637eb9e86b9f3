/*
 * Implements a toolbar's quick-customize chevron tool. It sizes itself from the chevron bitmap,
 * builds its main drop-down in CreateMenuAgent, and from that menu opens two child drop-downs: a
 * toolbar picker listing the customizable root toolbars, and an add/remove buttons list for one
 * toolbar. Each child menu is held by an agent that is created on first use, then reused with its
 * items cleared and rebuilt on every open. Closing the picker closes the add/remove menu first.
 * Closing either menu also cancels its pending delayed drop-down requests through the manager's
 * DropdownCloseupManager. Appearance defaults are resolved per phase, and a nested accessible
 * object exposes the add/remove entry.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Security.Permissions;
using Infragistics.Win.AppStyling;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinToolbars
{
	/// <summary>
	/// Represents a Toolbars tool that allows the user to add/remove buttons and to customize toolbars and application wide menus.
	/// </summary>
	internal sealed class QuickCustomizeTool : PopupToolBase
	{
		#region Private Vars
		internal const int MinimumToolHeight = 22;

		/// <summary>
		/// Toolbar that owns this chevron, fixed by the constructor; Clone passes it on and the UI
		/// element is initialized with it.
		/// </summary>
		private UltraToolbar toolbar = null;

		/// <summary>
		/// Agent for the add/remove buttons child menu, created by the first
		/// DropDownAddRemoveButtonsMenu call and reused afterwards with its items cleared.
		/// </summary>
		private AddRemoveButtonsAgent addRemoveButtonsAgent = null;

		/// <summary>
		/// Toolbar whose tools the add/remove menu currently lists. DropDownAddRemoveButtonsMenu
		/// sets it and compares against it, and CloseAddRemoveButtonsMenu resets it to null.
		/// </summary>
		private UltraToolbar addRemoveButtonsToolbar = null;

		// Toolbars menu that's shown for the quick customize button that shows
		// the qualifying toolbars and also lets the user to customize the toolbars
		// (if the toolbar is customizable).
		//
		private ToolbarPickerMenuAgent toolbarPickerAgent = null;

		/// <summary>
		/// Created on first request in GetAccessibleChild and then reused, so screen readers see
		/// the same object each time.
		/// </summary>
		private AddRemoveButtonAccessibleObject addRemoveButtonAccessibleObject = null;
		#endregion // Private Vars

		/// <summary>
		/// Constructor
		/// </summary>
		internal QuickCustomizeTool( UltraToolbar toolbar ) : base( "" )
		{
			// The tool is attached to its toolbar's Tools collection and then made its own root
			// tool, so SharedProps resolve against this instance.
			this.toolbar = toolbar;

			this.OnAddedToCollection( toolbar.Tools );

			this.SharedProps.InternalSetRootTool( this );
		}

		#region AddRemoveButtonsToolbar

		internal UltraToolbar AddRemoveButtonsToolbar
		{
			get
			{
				return this.addRemoveButtonsToolbar;
			}
		}

		#endregion // AddRemoveButtonsToolbar

		#region IsAddRemoveButtonsMenuOpen

		internal bool IsAddRemoveButtonsMenuOpen
		{
			get
			{
				// A menu whose agent was never created reads as closed, so callers need no null
				// check.
				return null != this.addRemoveButtonsAgent && this.addRemoveButtonsAgent.IsOpen;
			}
		}

		#endregion // IsAddRemoveButtonsMenuOpen

		#region IsToolbarPickerMenuOpen

		internal bool IsToolbarPickerMenuOpen
		{
			get
			{
				return null != this.toolbarPickerAgent && this.toolbarPickerAgent.IsOpen;
			}
		}

		#endregion // IsToolbarPickerMenuOpen

		#region Toolbar

		internal UltraToolbar Toolbar
		{
			get
			{
				return this.toolbar;
			}
		}

		#endregion // Toolbar

		#region AreAnyToolbarsCustomizable

		internal bool AreAnyToolbarsCustomizable
		{
			get
			{
				// Nothing is customizable when there is no in-control manager or the quick
				// customize button is hidden.
				if ( null == this.ToolbarsManagerInControl || ! this.ToolbarsManagerInControl.ShowQuickCustomizeButton )
					return false;

				UltraToolbar[] toolbars = this.Toolbar.GetToolbarPickerRootToolbars( );

				// With no picker root toolbars, only this chevron's own toolbar decides; otherwise
				// one customizable root toolbar is enough. For example, three root toolbars where
				// only the last allows customizing give true.
				if ( null == toolbars || toolbars.Length < 1 )
					return this.Toolbar.SettingsResolved.AllowCustomizeResolved;

				foreach ( UltraToolbar toolbar in toolbars )
				{
					if ( toolbar.SettingsResolved.AllowCustomizeResolved )
						return true;
				}

				return false;
			}
		}

		#endregion // AreAnyToolbarsCustomizable

		#region CalculateLogicalSizeOfToolInstance

		/// <summary>
		/// Calculates the logical size of the tool.
		/// </summary>
		protected internal override Size CalculateLogicalSizeOfToolInstance( )
		{
			// The chevron image sets both axes, and the height is twice the image extent. For a
			// horizontal toolbar with an 8-pixel-wide chevron, width is 9 plus two border widths
			// and height is 16 plus two border widths. Vertical toolbars use the image height
			// instead.
			Image chevron = ToolbarsManager.GetChevronBitmap( true, this.IsVertical, this.UseLargeImagesOnToolbarResolved );

			int logicalToolWidth;
			int logicalToolHeight;
			if ( this.IsVertical )
			{
				logicalToolWidth = chevron.Height + 1 + 2 * ToolBase.DEFAULT_BORDER_WIDTH;
				logicalToolHeight = chevron.Height * 2 + 2 * ToolBase.DEFAULT_BORDER_WIDTH;
			}
			else
			{
				logicalToolWidth = chevron.Width + 1 + 2 * ToolBase.DEFAULT_BORDER_WIDTH;
				logicalToolHeight = chevron.Width * 2 + 2 * ToolBase.DEFAULT_BORDER_WIDTH;
			}

			// When MSColors is set and the toolbar is docked, two extra pixels of width are added;
			// floating toolbars keep the base width.
			if ( null != this.ToolbarsManager.MSColors )
			{
				if ( this.Toolbar.DockedPosition != DockedPosition.Floating )
					logicalToolWidth += 2;
			}

			return new Size( logicalToolWidth, logicalToolHeight );
		}

		#endregion // CalculateLogicalSizeOfToolInstance

		#region CancelPendingDropDowns

		/// <summary>
		/// Drops any delayed open requests so no menu appears after the user has moved on. The main
		/// MenuAgent is always cancelled; the child agents are cancelled only once they exist.
		/// </summary>
		internal void CancelPendingDropDowns( )
		{
			if ( null != this.toolbarPickerAgent )
				this.ToolbarsManager.DropdownCloseupManager.CancelPendingDropdownRequest( this.toolbarPickerAgent );

			if ( null != this.addRemoveButtonsAgent )
				this.ToolbarsManager.DropdownCloseupManager.CancelPendingDropdownRequest( this.addRemoveButtonsAgent );

			this.ToolbarsManager.DropdownCloseupManager.CancelPendingDropdownRequest( this.MenuAgent );
		}

		#endregion // CancelPendingDropDowns

		#region CloseAddRemoveButtonsMenu

		internal void CloseAddRemoveButtonsMenu( )
		{
			if ( null != this.addRemoveButtonsAgent )
			{
				if ( this.addRemoveButtonsAgent.IsOpen )
					this.addRemoveButtonsAgent.CloseDropDown( false );

				// The pending request is cancelled even when the menu is already closed, so a
				// delayed open queued earlier cannot show it afterwards.
				ToolbarsManager.DropdownCloseupManager.CancelPendingDropdownRequest( this.addRemoveButtonsAgent );
			}

			// Clearing the listed toolbar makes the next DropDownAddRemoveButtonsMenu call rebuild
			// the list, even for the same toolbar.
			this.addRemoveButtonsToolbar = null;

			// Invalidate the popup control even when no Add/Remove agent exists, since the
			// control may have received the WM_NCACTIVATE before the toolbars manager loaded
			// on the form.
			//
			if ( MenuAgent.PopupControl != null )
				MenuAgent.PopupControl.Invalidate( );
		}

		#endregion // CloseAddRemoveButtonsMenu

		#region CloseToolbarPickerMenu

		internal void CloseToolbarPickerMenu( )
		{
			// Close the Add/Remove buttons menu too. We have a child menu mode here for the
			// Add/Remove Buttons popup menu.
			//
			this.CloseAddRemoveButtonsMenu( );
			
			if ( null != this.toolbarPickerAgent )
			{
				if ( this.toolbarPickerAgent.IsOpen )
					this.toolbarPickerAgent.CloseDropDown( false );

				ToolbarsManager.DropdownCloseupManager.CancelPendingDropdownRequest( this.toolbarPickerAgent );
			}

			// Invalidate the popup control even when no toolbar picker agent exists, since the
			// control may have received the WM_NCACTIVATE before the toolbars manager loaded
			// on the form.
			//
			if ( MenuAgent.PopupControl != null )
				MenuAgent.PopupControl.Invalidate( );
		}

		#endregion // CloseToolbarPickerMenu

		#region DropDownAddRemoveButtonsMenu

		internal void DropDownAddRemoveButtonsMenu( UltraToolbar toolbar, Control owningControl, Point point, 
			Rectangle exclusionRect, DropDownPosition dropDownPosition, 
			bool delay, bool closeIfAlreadyOpen, bool alignRight, bool autocloseDropdown )
		{
			// A request for the toolbar already shown is ignored and keeps the open menu
			// untouched. A request for a different toolbar closes the current menu before
			// rebuilding.
			if ( null != this.addRemoveButtonsAgent && this.addRemoveButtonsAgent.IsOpen )
			{
				if ( this.addRemoveButtonsToolbar == toolbar )
					return;

				this.CloseAddRemoveButtonsMenu( );
			}

			// Capture and activation go to the toolbar that owns the chevron, not to the toolbar
			// being listed.
			this.ToolbarsManager.ToolbarWithCapture = this.Toolbar;
			this.ToolbarsManager.InternalSetActiveTool( this, true, true );

			if ( null == this.addRemoveButtonsAgent )
				this.addRemoveButtonsAgent = new AddRemoveButtonsAgent( this );
			else
				this.addRemoveButtonsAgent.MenuItems.Clear( );

			this.addRemoveButtonsToolbar = toolbar;

			bool isDesignMode = this.ToolbarsManager.IsDesignMode;

			// Each tool of the listed toolbar gets one menu item, unless one of the following
			// checks filters it out.
			foreach (ToolBase tool in toolbar.Tools)
			{
				// We should not add tools that are hidden by mdi merging or invisible
				if ( tool.IsHiddenByMdiMerge || 
					 tool.UnderlyingTool == null ||
					 tool.SharedProps.Visible == false )
					continue;

				// InstanceProps is read only when HasInstanceProps is true; without instance
				// props, the instance Visible test is skipped.
				bool hasInstanceProps = tool.HasInstanceProps;
				InstanceProps instanceProps = hasInstanceProps ? tool.InstanceProps : null;

				// In the designer, allow the tools to be visible at design time regardless of
				// the Instance Settings.Visible so the user can add and remove the buttons.
				// 
				if ( ! isDesignMode && hasInstanceProps && instanceProps.Visible == DefaultableBoolean.False )
					continue;

				// Visibility is tested against the orientation of the listed toolbar, not of the
				// chevron's toolbar.
				if ( toolbar.IsVertical )
				{
					if ( ! tool.IsVisibleOnVerticalToolbars )
						continue;
				}
				else
				{
					if ( ! tool.IsVisibleOnToolbars )
						continue;
				}

				AddRemoveToolMenuItem menuItem = new AddRemoveToolMenuItem( tool );
				this.addRemoveButtonsAgent.MenuItems.Add( menuItem );
			}

			// The Reset item appears only for a toolbar that allows customizing while the quick
			// customize button is shown. The Customize item additionally needs the Office2000
			// style and the AllowCustomizeDialog option; under any other style, only Reset is
			// added.
			if ( toolbar.SettingsResolved.AllowCustomizeResolved && this.ToolbarsManagerInControl.ShowQuickCustomizeButton )
			{
				this.addRemoveButtonsAgent.MenuItems.Add( new ResetToolbarMenuItem( toolbar, this.addRemoveButtonsAgent ) );

				if ( ToolbarStyle.Office2000 == this.ToolbarsManager.StyleResolved 
					&& this.ToolbarsManager.IsCustomizeOptionEnabled( RuntimeCustomizationOptions.AllowCustomizeDialog ) )
					this.addRemoveButtonsAgent.MenuItems.Add( new CustomizeMenuItem( this.addRemoveButtonsAgent ) );
			}

			// All the positioning and timing arguments pass through unchanged; with delay set, the
			// open is queued and can later be cancelled.
			this.addRemoveButtonsAgent.DropDown( owningControl, point, exclusionRect, dropDownPosition, delay, closeIfAlreadyOpen, alignRight, autocloseDropdown );
		}

		#endregion // DropDownAddRemoveButtonsMenu

		#region DropDownToolbarPickerMenu

		internal void DropDownToolbarPickerMenu( Control owningControl, Point point, 
			Rectangle exclusionRect, DropDownPosition dropDownPosition, 
			bool delay, bool closeIfAlreadyOpen, bool alignRight, bool autocloseDropdown )
		{
			// Unlike the add/remove menu, an already open picker is never rebuilt or moved; the
			// call simply returns.
			if ( null != this.toolbarPickerAgent && this.toolbarPickerAgent.IsOpen )
				return;

			this.ToolbarsManager.ToolbarWithCapture = this.Toolbar;
			this.ToolbarsManager.InternalSetActiveTool( this, true, true );

			if ( null == this.toolbarPickerAgent )
				this.toolbarPickerAgent = new ToolbarPickerMenuAgent( this );
			else
				this.toolbarPickerAgent.MenuItems.Clear( );

			// The root toolbars come from the main menu agent, read as a QuickCustomizeAgent.
			QuickCustomizeAgent qcAgent = this.MenuAgent as QuickCustomizeAgent;
			// With the quick customize button hidden, no items are added, and the picker drops
			// down with whatever its cleared item list holds.
			if ( this.ToolbarsManagerInControl.ShowQuickCustomizeButton  )
			{
				bool hasToolbarPickerAgent = false;

				foreach ( UltraToolbar t in qcAgent.RootToolbars )
				{
					if ( t.SettingsResolved.AllowCustomizeResolved )
					{
						ToolbarPickerMenuItem tbarPickerMenuItem = new ToolbarPickerMenuItem( this, t );
						this.toolbarPickerAgent.MenuItems.Add( tbarPickerMenuItem );
						hasToolbarPickerAgent = true;
					}
				}

				// The Customize item is added only after at least one toolbar entry and only when
				// the dialog option is enabled, so it never appears on its own.
				if ( hasToolbarPickerAgent && this.ToolbarsManagerInControl.IsCustomizeOptionEnabled( RuntimeCustomizationOptions.AllowCustomizeDialog ) )
					this.toolbarPickerAgent.MenuItems.Add( new CustomizeMenuItem( this.toolbarPickerAgent ) );
			}

			this.toolbarPickerAgent.DropDown( owningControl, point, exclusionRect, dropDownPosition, delay, closeIfAlreadyOpen, alignRight, autocloseDropdown );
		}

		#endregion // DropDownToolbarPickerMenu

		#region Base Class Overrides

		#region AccessibleChildCount
		
		protected override int AccessibleChildCount
		{
			get
			{
				// A closed chevron exposes no children. When open, the children are the bumped
				// tools plus one add/remove entry; three bumped tools give a count of 4.
				if ( !this.IsOpen )
					return 0;

				int childCount = 1; // Add 1 because we're going to include the AddRemoveButtonsAgent accessible object too.

				QuickCustomizeAgent qcMenuAgent = this.MenuAgent as QuickCustomizeAgent;
				UltraToolbar bumpedToolbar = qcMenuAgent != null
					? qcMenuAgent.BumpedToolsToolbar
					: null;

				if ( bumpedToolbar != null )
					childCount += bumpedToolbar.Tools.Count;

				return childCount;
			}
		}

        #endregion // AccessibleChildCount

        #region ArrowSize

        protected internal override ArrowUIElement.ArrowSize ArrowSize
        {
            get
            {
                // A floating toolbar always gets the Medium arrow. A docked one gets ExtraLarge
                // with large images and Small otherwise.
                if ( null != this.Toolbar && DockedPosition.Floating == this.Toolbar.DockedPosition )
                    return ArrowUIElement.ArrowSize.Medium;
                else
                {
					if ( this.UseLargeImagesOnToolbarResolved )
						return ArrowUIElement.ArrowSize.ExtraLarge;
					else
						return ArrowUIElement.ArrowSize.Small;
                }
            }
        }

        #endregion // ArrowSize

        #region Clone

        internal protected override ToolBase Clone( bool cloneNewInstance )
        {
			// The new instance is built on the same toolbar, so its constructor registers it on
			// that toolbar's Tools before InitializeFrom copies the settings.
			QuickCustomizeTool newtool = new QuickCustomizeTool( this.toolbar );
            newtool.InitializeFrom( this, cloneNewInstance );
	 
            return newtool;
        }

        #endregion // Clone

        #region CreateMenuAgent
	  
		/// <summary>
		/// InheritanceDemand with StrongNameIdentityPermission restricts overriding to assemblies
		/// signed with the listed public key.
		/// </summary>
		[ StrongNameIdentityPermission(System.Security.Permissions.SecurityAction.InheritanceDemand,PublicKey="002400000480000094000000060200000024000052534131000400000100010001AFA6285B0AF5CDD03AA2B6FDAF33FC4759CF9CD9BCF8B778AE60B9FCF71FC8126B78DBF930519614013B7999297907DD9C00BCC487A14F4C6733FE9ADB96C053F005D7148F1666FCB882A0F9BA4307C85694B3322889DAB357AD5CEFD72CCC45E1B6973BDD2F15B2A300077B8D9DE30739200887C5407C8A68C90345CBC4F1")]	
        internal override MenuAgentBase CreateMenuAgent( )
        {
            QuickCustomizeAgent agent = new QuickCustomizeAgent( this );

			// The Add/Remove Buttons entry is added only when some toolbar is customizable, so the
			// main menu can start out with no items.
			if ( this.AreAnyToolbarsCustomizable )
                agent.MenuItems.Add( new AddRemoveButtonsMenuItem( this ) );

            return agent;
        }

        #endregion // CreateMenuAgent

        #region DefaultAccessibleRole

        /// <summary>
        /// Determines the accessible role assigned to the control.
        /// </summary>
        protected override AccessibleRole DefaultAccessibleRole
        {
            get { return AccessibleRole.ButtonMenu; }
        }

        #endregion //DefaultAccessibleRole

        #region DefaultDropDownArrowStyle

		protected override DropDownArrowStyle DefaultDropDownArrowStyle
		{
			get
			{
				return DropDownArrowStyle.Standard; 
			}
		}
	
		#endregion // DefaultDropDownArrowStyle

        #region GetAccessibleChild

		protected override AccessibleObject GetAccessibleChild( int index )
		{
			if ( !this.IsOpen )
				return null;

			QuickCustomizeAgent qcMenuAgent = this.MenuAgent as QuickCustomizeAgent;
			UltraToolbar bumpedTb = qcMenuAgent != null
				? qcMenuAgent.BumpedToolsToolbar
				: null;

			// Indexes 0 through bumped count minus one map to bumped tools; any other index,
			// including negatives, yields the add/remove entry. This matches the count of bumped
			// tools plus one.
			if ( bumpedTb != null && index >= 0 && index < bumpedTb.Tools.Count )
				return bumpedTb.Tools[index].AccessibilityObject;

			if ( this.addRemoveButtonAccessibleObject == null )
				this.addRemoveButtonAccessibleObject = new AddRemoveButtonAccessibleObject( this );

			// The wrapper is returned through its AccessibleObject property rather than directly.
			return this.addRemoveButtonAccessibleObject.AccessibleObject;
		}

        #endregion // GetAccessibleChild

        #region GetToolbarUIElement

		protected override UIElement GetToolbarUIElement( ToolBase tool,
														  UIElement parentElement,
														  UIElement previousElement, 
														  bool drawAsActive, bool drawAsPressed)
		{
			QuickCustomizeToolUIElement newElement = null;

            // The previous element is reused only when its exact type matches; a subclass does not
            // count.
            if ( previousElement != null && previousElement.GetType() == typeof(QuickCustomizeToolUIElement ) )
                newElement = previousElement as QuickCustomizeToolUIElement;

            // An element under a different parent is replaced. A reused element is re-initialized
            // with the toolbar, so its layout reflects current settings.
            if ( null == newElement || newElement.Parent != parentElement )
                newElement = new QuickCustomizeToolUIElement( parentElement, this.toolbar ); 
			else
				newElement.InitializeElement( this.toolbar );

            return newElement;
        }

        #endregion // GetToolbarUIElement

        #region GetToolbarUIElementType

        internal protected override System.Type GetToolbarUIElementType()
        {
            return typeof(QuickCustomizeToolUIElement);
        }

        #endregion GetToolbarUIElementType

        #region OnDeactivate

        internal protected override void OnDeactivate()
        {
            // Marks the owning UI elements dirty so the chevron is repainted after it stops being
            // active.
            this.DirtyOwnerElements();
        }
        #endregion //OnDeactivate

        #region RefreshDropDownContents

		// Refresh the drop down contents.
		//
        internal protected override void RefreshDropDownContents()
        {
            if ( this.MenuAgent != null )
            {
					// Re-initialize only removes dynamically added tools and re-adds them with
					// the new state, so retaining what is there doesn't hurt.
					//
					this.MenuAgent.ReInitialize();

					// The add/remove entry is appended under the same condition as in
					// CreateMenuAgent, so the refreshed menu follows the current customize
					// settings.
					if ( this.AreAnyToolbarsCustomizable )
						this.MenuAgent.MenuItems.Add( new AddRemoveButtonsMenuItem( this ) ); 
            }
        }

        #endregion //RefreshDropDownContents

        #region ResolveAppearancePhaseDefaults

        internal override void ResolveAppearancePhaseDefaults( ref ToolBase.ResolveAppearancePhaseInfo phaseInfo,
            ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
			// In each phase, a property is filled only when it is requested and, in most branches,
			// not yet set. The property's flag is then cleared from requestedProps, so later
			// phases and the base class leave it alone.
			if ( ToolBase.AppearanceResolutionPhase.HotTrack == phaseInfo.Phase )
			{
				// The hot-track colors apply only while the menu is closed. Floating toolbars get
				// a single back color, while docked ones also get a second color and a gradient.
				if ( null != phaseInfo.Manager.MSColors && ! this.IsOpen )
				{
					if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) 
						&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
					{
						if ( DockedPosition.Floating != this.Toolbar.DockedPosition )
							appearance.BackColor = ToolbarsManager.MSColors.HighlightQuickCustomizeGradientLight;
						else
							appearance.BackColor = ToolbarsManager.MSColors.HighlightQuickCustomizeFloating;

						requestedProps &= ~AppearancePropFlags.BackColor;
					}

					if ( 0 != ( requestedProps & AppearancePropFlags.BackColor2 ) 
						&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor2 )
						&& DockedPosition.Floating != this.Toolbar.DockedPosition )
					{
						appearance.BackColor2 = ToolbarsManager.MSColors.HighlightQuickCustomizeGradientDark;
						requestedProps &= ~AppearancePropFlags.BackColor2;
					}

					if ( 0 != ( requestedProps & AppearancePropFlags.BackGradientStyle ) 
						&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle )
						&& DockedPosition.Floating != this.Toolbar.DockedPosition )
					{
						// The gradient runs across the arrangement: a vertically arranged tool
						// gets a horizontal gradient, and a horizontal one gets a vertical
						// gradient.
						if ( this.IsArrangedVertically )
							appearance.BackGradientStyle = GradientStyle.Horizontal;
						else
							appearance.BackGradientStyle = GradientStyle.Vertical;

						requestedProps &= ~AppearancePropFlags.BackGradientStyle;
					}
				}
			}

			if ( ToolBase.AppearanceResolutionPhase.ToolOwner == phaseInfo.Phase )
			{
				// These two owner-phase branches do not test HasPropertyBeenSet, so while open on
				// a toolbar they replace any BorderColor or BackColor already resolved.
				if ( 0 != (requestedProps & AppearancePropFlags.BorderColor) &&
					this.OwnerIsToolbarInternal &&
					this.IsOpen &&
					phaseInfo.Manager.IsXpOr2003OrVS2005Style )
				{
					if ( ToolbarStyle.OfficeXP == phaseInfo.Manager.StyleResolved )
						appearance.BorderColor = Shared.XPItemColor.MenuDroppedBorder;
					else
						appearance.BorderColor = ToolbarsManager.MSColors.PopupMenuBorder;

					requestedProps &= ~AppearancePropFlags.BorderColor;
				}

				// In OfficeXP style, this clears the BackColor flag before the MSColors block
				// below, so an open XP chevron keeps SystemColors.Control.
				if ( 0 != (requestedProps & AppearancePropFlags.BackColor) 
					&& this.OwnerIsToolbarInternal && this.IsOpen
					&& ToolbarStyle.OfficeXP == phaseInfo.Manager.StyleResolved )
				{
					appearance.BackColor = SystemColors.Control;
					requestedProps &= ~AppearancePropFlags.BackColor;
				}

				if ( null != phaseInfo.Manager.MSColors )
				{
					// When open and docked, the gradient runs dark to light, the reverse of the
					// closed light to dark. An open floating chevron gets a single color, and a
					// closed floating one gets nothing from this block.
					if ( this.IsOpen )
					{
						if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) 
							&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
						{
							if ( DockedPosition.Floating == this.Toolbar.DockedPosition )
								appearance.BackColor = ToolbarsManager.MSColors.QuickCustomizeOpenFloating;
							else
								appearance.BackColor = ToolbarsManager.MSColors.QuickCustomizeOpenGradientDark;

							requestedProps &= ~AppearancePropFlags.BackColor;
						}

						if ( 0 != ( requestedProps & AppearancePropFlags.BackColor2 ) 
							&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor2 )
							&& DockedPosition.Floating != this.Toolbar.DockedPosition )
						{
							appearance.BackColor2 = ToolbarsManager.MSColors.QuickCustomizeOpenGradientLight;
							requestedProps &= ~AppearancePropFlags.BackColor2;
						}
					}
					else
					{
						if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) 
							&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor )
							&& DockedPosition.Floating != this.Toolbar.DockedPosition )
						{
							appearance.BackColor = ToolbarsManager.MSColors.QuickCustomizeGradientLight;
							requestedProps &= ~AppearancePropFlags.BackColor;
						}

						if ( 0 != ( requestedProps & AppearancePropFlags.BackColor2 ) 
							&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor2 )
							&& DockedPosition.Floating != this.Toolbar.DockedPosition )
						{
							appearance.BackColor2 = ToolbarsManager.MSColors.QuickCustomizeGradientDark;
							requestedProps &= ~AppearancePropFlags.BackColor2;
						}
					}

					if ( 0 != ( requestedProps & AppearancePropFlags.BackGradientStyle ) 
						&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle )
						&& DockedPosition.Floating != this.Toolbar.DockedPosition )
					{
						if ( this.IsArrangedVertically )
							appearance.BackGradientStyle = GradientStyle.Horizontal;
						else
							appearance.BackGradientStyle = GradientStyle.Vertical;

						requestedProps &= ~AppearancePropFlags.BackGradientStyle;
					}
				}
			} // if ( ToolBase.AppearanceResolutionPhase.ToolOwner == phaseInfo.Phase )

			if ( ToolBase.AppearanceResolutionPhase.Final == phaseInfo.Phase )
			{
				// On floating toolbars, an unset ForeColor is forced to Color.Empty and removed
				// from the request, so the base class does not supply one.
				if ( this.Toolbar.DockedPosition == DockedPosition.Floating && 
					! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) &&
					0 != ( requestedProps & AppearancePropFlags.ForeColor ) )
				{
					// System.Drawing.Color.Empty is the default for the ForeColor property
					appearance.ForeColor = Color.Empty;
					requestedProps &= ~AppearancePropFlags.ForeColor;
				}
			}

            // The base class runs last and sees only the flags still requested.
            base.ResolveAppearancePhaseDefaults(ref phaseInfo, ref appearance, ref requestedProps);
        }

		#endregion // ResolveAppearancePhaseDefaults

		#region StyleManager Implementation

		#region UIRoleOnMenus

		/// <summary>
		/// Gets the <see cref="UIRole"/> that identifies UI element and the object to be rendered when the tool is shown in a tools menu.
		/// </summary>
		public override UIRole UIRoleOnMenus
		{
			// No style role applies when the tool appears in a menu.
			get { return null; }
		}

		#endregion //UIRoleOnMenus

		#region UIRoleOnToolbars

		/// <summary>
		/// Gets the <see cref="UIRole"/> that identifies UI element and the object to be rendered when the tool is shown on a toolbar.
		/// </summary>
		public override UIRole UIRoleOnToolbars
		{
			get 
			{
				return StyleUtils.GetRole( ToolbarsManagerInControl, StyleUtils.Role.ToolbarItemQuickCustomize );
			}
		}

		#endregion //UIRoleOnToolbars			

		#endregion //StyleManager Implementation	
        #endregion // Base Class Overrides

		#region AddRemoveButtonAccessibleObject class

		/// <summary>
		/// Accessible leaf for the Add/Remove Buttons entry: a menu item with no children,
		/// navigation, focus or selection, parented to the chevron's own accessible object.
		/// </summary>
		private class AddRemoveButtonAccessibleObject : AccessibleObjectWrapper
		{
			private QuickCustomizeTool tool;

			public AddRemoveButtonAccessibleObject( QuickCustomizeTool tool )
			{
				this.tool = tool;
			}

			public override Rectangle Bounds
			{
				get
				{
					// Bounds are those of the chevron's UI element in screen coordinates. They are
					// empty when no element exists or when the conversion throws.
					UIElement element = this.tool.UIElement;
					if ( element == null )
						return Rectangle.Empty;

					try
					{
						return element.Control.RectangleToScreen( element.Rect );
					}
					catch
					{
						Debug.Fail( "Failed to convert from element coordinates to client coordinates!" );
						return Rectangle.Empty;
					}
				}
			}

			public override string Description
			{
				get
				{
					// Returning null means we will use the parent's name, which is currently the tool name + tooltip
					return null;
				}
			}

			public override AccessibleObject GetChild( int index )
			{
				return null;
			}

			public override int GetChildCount()
			{
				return 0;
			}

			public override AccessibleObject GetFocused()
			{
				return null;
			}

			protected override Control GetMarshallingControl()
			{
				// Accessibility calls are marshalled through the manager's dock container control.
				return this.tool.ToolbarsManagerInControl.DockWithinContainer;
			}

			public override AccessibleObject GetSelected()
			{
				return null;
			}

			public override AccessibleObject HitTest( int x, int y )
			{
				return base.HitTest( x, y );
			}

			public override string KeyboardShortcut
			{
				get
				{
					// The shortcut is the first mnemonic character of the Add/Remove Buttons text;
					// a default character means no mnemonic, reported as null.
					char mnemonic = Utilities.GetFirstMnemonicChar( this.tool.ToolbarsManager.AddRemoveButtonsLiteral );
					if ( mnemonic == default( char ) )
						return null;

					return new string( mnemonic, 1 );
				}
			}

			public override string Name
			{
				get
				{
					// An explicitly assigned name wins; otherwise, the Add/Remove Buttons text is
					// used with its mnemonic markers stripped.
					string name = base.Name;

					if ( name != null && name.Length > 0 )
						return name;

					return Utilities.StripMnemonics( this.tool.ToolbarsManager.AddRemoveButtonsLiteral );
				}
				set
				{
					base.Name = value;
				}
			}

			public override AccessibleObject Navigate( AccessibleNavigation navdir )
			{
				return null;
			}

			public override AccessibleObject Parent
			{
				get
				{
					return this.tool.AccessibilityObject;
				}
			}

			public override AccessibleRole Role
			{
				get { return AccessibleRole.MenuItem; }
			}

			public override void Select( AccessibleSelection flags )
			{
			}

			public override AccessibleStates State
			{
				get
				{
					// The entry reports only Selectable, although Select does nothing.
					return AccessibleStates.Selectable;
				}
			}
		} 

		#endregion  // AddRemoveButtonAccessibleObject class
    }
}
