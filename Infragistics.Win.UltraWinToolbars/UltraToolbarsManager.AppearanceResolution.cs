/*
 * Resolves the appearance of popup menu items, menu side strips and toolbars, and also routes
 * sub-object change notifications, context menu extender values, tool collection rules and
 * initialization for the toolbars manager. Each resolver takes an AppearanceData and a set of
 * requested flags by reference and walks a fixed chain of sources. The application style role is
 * applied before or after the control's own settings, as the resolution order decides. Instance
 * settings come before manager-wide settings, and hard-coded defaults come last. Every default
 * here acts only on bits still requested and clears each bit it fills, so a value from an earlier
 * source is not overwritten. Resolution returns early once nothing is left to resolve.
 */
#region Using directives

using System;
using System.ComponentModel;
using System.Configuration;
using System.Drawing.Imaging;
using System.Drawing.Design;
using System.Security.Permissions;
using System.Windows.Forms.Design;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.AppStyling;
using WinControls  = System.Windows.Forms;
using Drawing      = System.Drawing;

#endregion // Using directives

namespace Infragistics.Win.UltraWinToolbars
{
	public partial class UltraToolbarsManager : UltraComponentControlManagerBase, IUltraLicensedComponent, System.ComponentModel.ISupportInitialize, IToolsCollectionOwner, IExtenderProvider, System.Windows.Forms.IMessageFilter, IImageListProvider, IPopupItemProvider, System.Configuration.IPersistComponentSettings
	{
        #region Private Members

		/// <summary>
		/// Resolves a popup menu item. When drawAsActive is set, a hot-tracked pass runs first: the
		/// style role in the HotTracked state, the menu's HotTrackAppearance, the manager's
		/// MenuSettings.HotTrackAppearance, then fixed highlight colors. Only after that are the
		/// normal-state sources consulted, for whatever is still requested. Each step clears the
		/// bits it resolves, so hot-track values take precedence over normal ones for an active
		/// item.
		/// </summary>
		internal void ResolvePopupItemAppearance(
			PopupToolBase popupTool, AppStyling.UIRole role, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool drawAsActive)
		{
			
			// The resolution order says whether the application style role is applied before the
			// control's own appearance settings, after them, and whether control settings are used
			// at all.
			AppStyling.ResolutionOrderInfo resOrder = AppStyling.StyleUtils.GetResolutionOrder( this );

			PopupMenuTool popupMenu = null;

			if ( popupTool != null )
			{
				// popupMenu stays null for popup tools that are not menus, so only the
				// manager-wide MenuSettings contribute to those.
				popupMenu = popupTool as PopupMenuTool;
			}

			if ( drawAsActive )
			{
				if ( role != null && resOrder.UseStyleBefore )
					role.ResolveAppearance( ref appearance, ref requestedProps, RoleState.HotTracked );

				if ( resOrder.UseControlInfo )
				{
					// The menu's own settings are merged before the manager-wide MenuSettings, so
					// an instance-level hot-track appearance is consulted first.
					if ( ( popupMenu != null && popupMenu.Settings.HasHotTrackAppearance ) )
					{
						popupMenu.Settings.HotTrackAppearance.MergeData( ref appearance, ref requestedProps );
					}
                
					if ( this.MenuSettings.HasHotTrackAppearance )
					{
						this.MenuSettings.HotTrackAppearance.MergeData( ref appearance, ref requestedProps );
					}
				}

				if ( role != null && resOrder.UseStyleAfter )
					role.ResolveAppearance( ref appearance, ref requestedProps, RoleState.HotTracked );

				// In these styles a hot-tracked item gets a fixed fill and border from the
				// XPItemColor or MSColors tables. ForeColor is not assigned here and falls through
				// to the normal-state chain below.
				if ( this.IsXpOr2003OrVS2005Style )
				{
					if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
					{
						if ( this.StyleResolved == ToolbarStyle.OfficeXP )
							appearance.BackColor = XPItemColor.HighlightMouseOver;
						else
							appearance.BackColor = this.MSColors.HighlightPopupMenuItem;
							
							
						// XOR clears the bit only because the enclosing test proved it set;
						// without that test the same XOR would set the bit instead.
						requestedProps ^= AppearancePropFlags.BackColor;
					}

					if ( ( requestedProps & AppearancePropFlags.BackGradientStyle ) != 0 )
					{
						// Forcing no gradient keeps a later stage from turning the solid highlight
						// fill into a gradient.
						appearance.BackGradientStyle = GradientStyle.None;
						requestedProps ^= AppearancePropFlags.BackGradientStyle;
					}

					if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 )
					{
						appearance.BorderColor = XPItemColor.HighlightBorder;

						requestedProps ^= AppearancePropFlags.BorderColor;
					}
				}
				else
				{
					AppearancePropFlags tempFlag;

					// Outside those styles the hot item uses the system selection colors:
					// Highlight behind HighlightText.
					if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
					{
						appearance.BackColor = System.Drawing.SystemColors.Highlight;

						requestedProps ^= AppearancePropFlags.BackColor;

					}

					if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 )
					{
						appearance.ForeColor = System.Drawing.SystemColors.HighlightText;

						requestedProps ^= AppearancePropFlags.ForeColor;
					}

					// tempFlag groups the gradient and border flags, but only BackGradientStyle is
					// assigned inside; the border bits stay requested and are left to later
					// stages.
					tempFlag = ( AppearancePropFlags.BackGradientStyle | AppearancePropFlags.BorderColor | AppearancePropFlags.BorderColor2 | AppearancePropFlags.BorderColor3DBase );

					if ( 0 != ( requestedProps & tempFlag ) )
					{
                        if (0 != (requestedProps & AppearancePropFlags.BackGradientStyle))
						{
							appearance.BackGradientStyle = GradientStyle.None;
							requestedProps ^= AppearancePropFlags.BackGradientStyle;
						}
					}

				}													
			}

			// The normal-state pass runs for both active and inactive items; for an active item it
			// only fills what the hot-tracked pass left requested.
			if ( ( role != null && resOrder.UseStyleBefore ) )
				role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Normal );

			if ( ( resOrder.UseControlInfo ) )
			{
				if ( ( popupMenu != null && popupMenu.Settings.HasToolAppearance ) )
				{
					popupMenu.Settings.ToolAppearance.MergeData( ref appearance, ref requestedProps );
				}
                
				if ( this.MenuSettings.HasToolAppearance )
				{
					this.MenuSettings.ToolAppearance.MergeData( ref appearance, ref requestedProps );
				}
			}

			// Returning once every requested bit is resolved skips the popup-level lookup and the
			// defaults.
			if ( 0 == requestedProps )
				return;

            // Any properties still requested are handed to ResolvePopupAppearance along with the
            // same role.
            this.ResolvePopupAppearance(popupTool, role, ref appearance, ref requestedProps);
           

            if (0 == requestedProps)
            {
                return;
            }

			// The style-after pass runs only if ResolvePopupAppearance left some bits requested.
			if ( ( role != null && resOrder.UseStyleAfter ) )
				role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Normal );

			// The defaults below assign a value only when the bit is still requested and
			// HasPropertyBeenSet reports the property unset, so a value from an earlier source is
			// kept.
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
				{
					// The back color default tries the XPItemColor table for the OfficeXP style
					// first, then the MSColors table when one exists, and otherwise the system
					// Control color.
					if ( this.StyleResolved == ToolbarStyle.OfficeXP )
						appearance.BackColor = XPItemColor.MenuDroppedBackColor;
                    else if (this.MSColors != null)
						appearance.BackColor = this.MSColors.MenuDroppedBackColor;
					else
						appearance.BackColor = System.Drawing.SystemColors.Control;
					
					requestedProps ^= AppearancePropFlags.BackColor;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
				{
					appearance.ForeColor = System.Drawing.SystemColors.MenuText;
					requestedProps ^= AppearancePropFlags.ForeColor;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
				{
					if ( this.StyleResolved == ToolbarStyle.OfficeXP )
						appearance.BorderColor = XPItemColor.MenuDroppedBorder;
                    else if (this.MSColors != null)
                        appearance.BorderColor = this.MSColors.PopupMenuBorder;
					else
						appearance.BorderColor = DefaultForeColor;
					
					requestedProps ^= AppearancePropFlags.BorderColor;
				}
			}

			// Alignment defaults: the image is centered horizontally, the text is left aligned,
			// and both are vertically middle.
			if ( ( requestedProps & AppearancePropFlags.ImageHAlign ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign))
				{
					appearance.ImageHAlign = HAlign.Center;

					requestedProps ^= AppearancePropFlags.ImageHAlign;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.ImageVAlign ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.ImageVAlign))
				{
					appearance.ImageVAlign = VAlign.Middle;

					requestedProps ^= AppearancePropFlags.ImageVAlign;
				}
			}

			if ((requestedProps & AppearancePropFlags.TextHAlign) != 0)
			{
				if (!appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
				{
					appearance.TextHAlign = HAlign.Left;

					requestedProps ^= AppearancePropFlags.TextHAlign;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.TextVAlign ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
				{
					appearance.TextVAlign = VAlign.Middle;

					requestedProps ^= AppearancePropFlags.TextVAlign;
				}
			}
		}

		/// <summary>
		/// Resolves the side strip of a popup menu. It applies the MenuSideStrip style role, then
		/// the menu's SideStripAppearance, then the manager's SideStripAppearance, then fixed
		/// defaults: Highlight and HighlightText colors, with image and text centered horizontally
		/// and bottom aligned vertically. There is no hot-tracked pass. popupMenu may be null, in
		/// which case only manager settings and defaults apply.
		/// </summary>
		public void ResolveSideStripAppearance(PopupMenuTool popupMenu, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			AppStyling.ResolutionOrderInfo resOrder = AppStyling.StyleUtils.GetResolutionOrder( this );

			AppStyling.UIRole role = AppStyling.StyleUtils.GetRole( this, AppStyling.StyleUtils.Role.MenuSideStrip );

			if ( resOrder.UseStyleBefore )
				role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Normal );

			if ( resOrder.UseControlInfo )
			{
				if ( ( popupMenu != null && popupMenu.Settings.HasSideStripAppearance ) )
				{
					popupMenu.Settings.SideStripAppearance.MergeData( ref appearance, ref requestedProps );
				}
                
				if ( this.MenuSettings.HasSideStripAppearance )
				{
					this.MenuSettings.SideStripAppearance.MergeData( ref appearance, ref requestedProps );
				}
			}

			if ( resOrder.UseStyleAfter )
				role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Normal );

			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
				{
					appearance.BackColor = System.Drawing.SystemColors.Highlight;

					requestedProps ^= AppearancePropFlags.BackColor;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
				{
					appearance.ForeColor = System.Drawing.SystemColors.HighlightText;

					requestedProps ^= AppearancePropFlags.ForeColor;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.ImageHAlign ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign))
				{
					appearance.ImageHAlign = HAlign.Center;

					requestedProps ^= AppearancePropFlags.ImageHAlign;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.ImageVAlign ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.ImageVAlign))
				{
					appearance.ImageVAlign = VAlign.Bottom;

					requestedProps ^= AppearancePropFlags.ImageVAlign;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.TextHAlign ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
				{
					appearance.TextHAlign = HAlign.Center;

					requestedProps ^= AppearancePropFlags.TextHAlign;
				}
			}

			if ( ( requestedProps & AppearancePropFlags.TextVAlign ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
				{
					appearance.TextVAlign = VAlign.Bottom;

					requestedProps ^= AppearancePropFlags.TextVAlign;
				}
			}

            // Anything still requested after the defaults is passed to the popup menu's own
            // ResolveAppearance, but only when the menu is owned by a menu or a toolbar; otherwise
            // those bits are returned still requested.
            if (requestedProps != 0 && popupMenu != null)
            {
                if (popupMenu.OwnerIsMenuInternal  || popupMenu.OwnerIsToolbarInternal)
                {
                    popupMenu.ResolveAppearance(ref appearance, ref requestedProps, false, false);
                }
            }
		}

		/// <summary>
		/// Resolves a toolbar's appearance. For a non-null toolbar the order is: the active task
		/// pane caption (when it applies), the style role before, the toolbar's floating or docked
		/// settings, its general Appearance, the manager's floating or docked settings, the
		/// manager's ToolbarSettings.Appearance, the style role after, and then
		/// ResolveToolbarAppearanceDefaults. A null toolbar skips every toolbar-specific step.
		/// </summary>
		public void ResolveToolbarAppearance( UltraToolbar toolbar, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			ToolbarType toolbarType = ToolbarType.Standard;

			AppStyling.UIRole role;

			AppStyling.ResolutionOrderInfo resOrder = AppStyling.StyleUtils.GetResolutionOrder( this );

			// With no toolbar there is no UIRole, so the generic ToolbarBase role is used instead.
			// Its style-before pass runs here because the later style-before pass only runs for a
			// non-null toolbar.
			if ( toolbar == null )
			{
				role = AppStyling.StyleUtils.GetRole( this, AppStyling.StyleUtils.Role.ToolbarBase );

				if ( resOrder.UseStyleBefore )
					role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Normal );
			}
			else
				role = toolbar.UIRole;

			if ( toolbar != null )
			{
				toolbarType = toolbar.ToolbarType;

				bool isLayoutOnly = toolbar.IsMainMenuBar;

				// A task pane header whose owning task pane is active is resolved first in the
				// Active role state. The underlying task pane toolbar's ActiveCaptionAppearance is
				// merged before the owning one's, and the normal-state steps afterward only fill
				// what remains.
				if ( toolbarType == ToolbarType.TaskPaneHeader && toolbar.OwningTaskPaneToolbar != null && this.IsTaskPaneToolbarActive(toolbar.OwningTaskPaneToolbar) )
				{
					if ( resOrder.UseStyleBefore )
						role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Active );

					if ( resOrder.UseControlInfo )
					{
						if ( toolbar.OwningTaskPaneToolbar.UnderlyingTaskPaneToolbar != null && toolbar.OwningTaskPaneToolbar.UnderlyingTaskPaneToolbar.HasActiveCaptionAppearance )
						{
							toolbar.OwningTaskPaneToolbar.UnderlyingTaskPaneToolbar.ActiveCaptionAppearance.MergeData( ref appearance, ref requestedProps );
						}
                    
						if ( toolbar.OwningTaskPaneToolbar.HasActiveCaptionAppearance )
						{
							toolbar.OwningTaskPaneToolbar.ActiveCaptionAppearance.MergeData( ref appearance, ref requestedProps );
						}
					}

					if ( resOrder.UseStyleAfter )
						role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Active );

					MicrosoftColorTable colors = this.MSColors;

					// We don't need the background color in office 2000 style as we 
					// render the caption with a solid color
					if(StyleResolved != ToolbarStyle.Office2000 &&
						ShouldSetAppearanceProperty(ref appearance, ref requestedProps, AppearancePropFlags.BackColor))
					{
						if ( colors != null )
							appearance.BackColor = colors.TaskPaneActiveCaptionLight;
						else if ( this.StyleResolved == ToolbarStyle.OfficeXP )
							appearance.BackColor = XPItemColor.HighlightMouseOver;

						requestedProps ^= AppearancePropFlags.BackColor;
					}
					
					// The second color and the gradient style are supplied only when a color table
					// exists, pairing TaskPaneActiveCaptionLight with TaskPaneActiveCaptionDark in
					// a Vertical gradient.
					if ( colors != null )
					{
						if(ShouldSetAppearanceProperty(ref appearance, ref requestedProps, AppearancePropFlags.BackColor2))
						{
							appearance.BackColor2 = colors.TaskPaneActiveCaptionDark;

							requestedProps ^= AppearancePropFlags.BackColor2;
						}

						if(ShouldSetAppearanceProperty(ref appearance, ref requestedProps, AppearancePropFlags.BackGradientStyle))
						{
							appearance.BackGradientStyle = GradientStyle.Vertical;

							requestedProps ^= AppearancePropFlags.BackGradientStyle;
						}
					}
				}

				if ( resOrder.UseStyleBefore )
					role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Normal );

				// Floating toolbars use their floating settings and docked toolbars their docked
				// settings; the manager-wide counterparts are merged later, after the toolbar's
				// general Appearance.
				if ( toolbar.DockedPosition == DockedPosition.Floating )
				{
					// For popup toolbars, we want to use the tool's appearance, so that the
					// launch tool has the same appearance as the toolbar.
				
					if ( toolbarType == ToolbarType.Popup )
					{
						// A floating popup toolbar tied to a tearaway tool or to root toolbars
						// takes its whole appearance from ResolvePopupAppearance and returns. That
						// path skips the manager settings, the style-after pass and the defaults
						// below.
						if ( toolbar.TearawayToolOwner != null || toolbar.RootToolbars != null )
						{
							this.ResolvePopupAppearance( toolbar.TearawayToolOwner, role, ref appearance, ref requestedProps );
							return;						
						}
					}

					if ( resOrder.UseControlInfo )
						if ( ( toolbar.Settings.HasFloatingAppearance ) )
						{
							toolbar.Settings.FloatingAppearance.MergeData( ref appearance, ref requestedProps );								
						}
				}
				else
				{
					if ( resOrder.UseControlInfo )
						if ( ( toolbar.Settings.HasDockedAppearance ) )
						{
							toolbar.Settings.DockedAppearance.MergeData( ref appearance, ref requestedProps );
						}
				}	
				
				if ( resOrder.UseControlInfo )
					if ( ( toolbar.Settings.HasAppearance ) )
					{
						toolbar.Settings.Appearance.MergeData( ref appearance, ref requestedProps );
					}

				// do this after the toolbar specific settings
				if ( resOrder.UseControlInfo )
				{
					if ( toolbar.DockedPosition == DockedPosition.Floating )
					{
						if ( this.ToolbarSettings.HasFloatingAppearance )
						{
							this.ToolbarSettings.FloatingAppearance.MergeData( ref appearance, ref requestedProps );
								
						}
					}
					else if ( this.ToolbarSettings.HasDockedAppearance )
					{
						this.ToolbarSettings.DockedAppearance.MergeData( ref appearance, ref requestedProps );
					}
				}
			
			}

			// This step also runs for a null toolbar, where the manager's
			// ToolbarSettings.Appearance is the first control-level source.
			if ( resOrder.UseControlInfo )
				this.ResolveToolbarAppearanceManagerSettings(ref appearance, ref requestedProps);

			if ( resOrder.UseStyleAfter )
				role.ResolveAppearance( ref appearance, ref requestedProps, AppStyling.RoleState.Normal );

			// The defaults run last and only fill bits that are still requested.
			this.ResolveToolbarAppearanceDefaults( toolbar, ref appearance, ref requestedProps );
			return;
			
		}

		/// <summary>
		/// Merges only the manager-wide ToolbarSettings.Appearance. Its caller in
		/// ResolveToolbarAppearance checks UseControlInfo before calling, so this method does not.
		/// </summary>
		internal void ResolveToolbarAppearanceManagerSettings( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( ( this.ToolbarSettings.HasAppearance ) )
			{
				this.ToolbarSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			}

			return;
		}

		/// <summary>
		/// Fills toolbar defaults after merging the manager's own Appearance, choosing values by
		/// style, toolbar type and orientation. A null toolbar is treated as Standard. With a color
		/// table, a horizontal docked standard toolbar gets ToolbarGradientLight to
		/// ToolbarGradientDark with a Vertical gradient and Element alignment. A horizontal main
		/// menu bar gets MainMenuBarGradientDark to MainMenuBarGradientLight with a Horizontal
		/// gradient and Container alignment.
		/// </summary>
		internal void ResolveToolbarAppearanceDefaults( UltraToolbar toolbar, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			ToolbarType toolbarType = ToolbarType.Standard;
			if ( toolbar != null )
				toolbarType = toolbar.ToolbarType;

			// isLayoutOnly can only be true for a non-null toolbar, so the IsVertical checks
			// inside the isLayoutOnly branches below always have a toolbar.
			bool isLayoutOnly = toolbar != null && toolbar.IsMainMenuBar;

			if ( AppStyling.StyleUtils.GetResolutionOrder( this ).UseControlInfo && this.HasAppearance)
				this.Appearance.MergeData( ref appearance, ref requestedProps );
				
			// now resolve the appearance with the toolbars manager appearance
			// we only need to resolve those flags that the toolbar didn't already
			// initialize
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
				{
					// In these styles popup toolbars use the dropped-menu background color instead
					// of a toolbar gradient color.
					if ( this.IsXpOr2003OrVS2005Style && toolbarType == ToolbarType.Popup )
					{
						if ( this.StyleResolved == ToolbarStyle.OfficeXP )
							appearance.BackColor = XPItemColor.MenuDroppedBackColor;
						else
							appearance.BackColor = this.MSColors.MenuDroppedBackColor;
					}
					else if ( this.MSColors != null )
					{
						if ( isLayoutOnly )
							appearance.BackColor = this.MSColors.MainMenuBarGradientDark;
						else if ( toolbarType == ToolbarType.Tearaway && toolbar.TearawayToolOwner != null && toolbar.TearawayToolOwner is PopupControlContainerToolBase )
							appearance.BackColor = this.MSColors.FloatingControlContainerToolbar;
						else
							appearance.BackColor = this.MSColors.ToolbarGradientLight;
					}
					else if ( this.StyleResolved == ToolbarStyle.OfficeXP && !isLayoutOnly )
					{
						// The OfficeXP style without a color table lightens DefaultBackColor for
						// ordinary toolbars, while the main menu bar keeps DefaultBackColor.
						appearance.BackColor = LightenColor( DefaultBackColor );
					}
					else
					{
						appearance.BackColor = DefaultBackColor;
					}
						
					requestedProps ^= AppearancePropFlags.BackColor;

					// Until we determine how the border3dbase interacts with
					// the painting, just set it to the outer backcolor.
					// This will effectively stop it from being combined
					// with backcolors.
					//
					if ( ( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 )
					{
						if(!appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase))
						{
							appearance.BorderColor3DBase = DefaultBackColor;
							requestedProps ^= AppearancePropFlags.BorderColor3DBase;
						}
					}
				}
			}

			if(0 != (requestedProps & AppearancePropFlags.BackColor2)) 
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor2))
				{
					if ( this.MSColors != null )
					{
						// toolbarType can only be Tearaway when toolbar is non-null, so the
						// TearawayToolOwner access here always has a toolbar.
						if ( toolbarType != ToolbarType.Tearaway || toolbar.TearawayToolOwner == null || ! ( toolbar.TearawayToolOwner is PopupControlContainerToolBase ) )
						{
							if ( isLayoutOnly )
							{
								// A vertical main menu bar gets no second color here, so
								// BackColor2 stays requested when this method returns.
								if ( !toolbar.IsVertical )
								{
									appearance.BackColor2 = this.MSColors.MainMenuBarGradientLight;
									requestedProps ^= AppearancePropFlags.BackColor2;
								}
							}
							else
							{
								appearance.BackColor2 = this.MSColors.ToolbarGradientDark;
								requestedProps ^= AppearancePropFlags.BackColor2;
							}
						}
					}
				}
			}

			// Now handle the gradient stuff
			//
			if(0 != (requestedProps & AppearancePropFlags.BackGradientStyle) &&
				!appearance.HasPropertyBeenSet(AppearancePropFlags.BackGradientStyle))
			{
				if ( this.MSColors != null )
				{
					if ( toolbarType != ToolbarType.Tearaway || toolbar.TearawayToolOwner == null || ! ( toolbar.TearawayToolOwner is PopupControlContainerToolBase ) )
					{
						// Gradient direction: horizontal main menu bars and vertical toolbars get
						// Horizontal, and other toolbars, including a null toolbar, get Vertical.
						// A vertical main menu bar is left unresolved.
						if ( isLayoutOnly )
						{
							if ( !toolbar.IsVertical )
							{
								appearance.BackGradientStyle = GradientStyle.Horizontal;
								requestedProps ^= AppearancePropFlags.BackGradientStyle;
							}
						}
						else if (toolbar != null && toolbar.IsVertical)
						{
							appearance.BackGradientStyle = GradientStyle.Horizontal;
							requestedProps ^= AppearancePropFlags.BackGradientStyle;
						}
						else
						{
							appearance.BackGradientStyle = GradientStyle.Vertical;
							requestedProps ^= AppearancePropFlags.BackGradientStyle;
						}
					}
				}
			}

            if (0 != (requestedProps & AppearancePropFlags.BackGradientAlignment) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackGradientAlignment))
            {
                if (this.MSColors != null)
                {
                    if (toolbarType != ToolbarType.Tearaway || toolbar.TearawayToolOwner == null || !(toolbar.TearawayToolOwner is PopupControlContainerToolBase))
                    {
                        // Main menu bars align the gradient to the container, and other toolbars
                        // align it to their own element.
                        if (isLayoutOnly)
                        {
                            if (!toolbar.IsVertical)
                            {
                                appearance.BackGradientAlignment = GradientAlignment.Container;
                                requestedProps ^= AppearancePropFlags.BackGradientAlignment;
                            }
                        }
                        else
                        {
                            appearance.BackGradientAlignment = GradientAlignment.Element;
                            requestedProps ^= AppearancePropFlags.BackGradientAlignment;
                        }
                    }
                }
            }

			// ForeColor defaults to DefaultForeColor whatever the style.
			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 )
			{
				if(!appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
				{
					appearance.ForeColor = DefaultForeColor;

					requestedProps ^= AppearancePropFlags.ForeColor;
				}
			}
		}
        #endregion //Private Members

        #region Protected

       

		/// <summary>
		/// The delegate is created on first access and cached, so every subscription and every
		/// later unsubscription uses the same instance bound to OnSubObjectPropChanged.
		/// </summary>
		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if (null == this.subObjectPropChangeHandler)
					this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);

				return this.subObjectPropChangeHandler;
			}
		}

		/// <summary>
		/// Uses the same lazy caching as SubObjectPropChangeHandler, bound to
		/// OnChildToolbarPropChanged.
		/// </summary>
		protected internal Infragistics.Shared.SubObjectPropChangeEventHandler ChildToolbarPropChangeHandler
		{
			get
			{
				if (null == this.childToolbarPropChangeHandler)
					this.childToolbarPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler(this.OnChildToolbarPropChanged);

				return this.childToolbarPropChangeHandler;
			}
		}
	
		
		/// <summary>
		/// Ignored until Initialized. After that, child elements are dirtied first. The source is
		/// then compared by reference against the manager's sub-objects in a fixed order, and the
		/// first match is re-raised under its own PropertyIds value. A source that matches none
		/// still causes the dirtying but raises nothing.
		/// </summary>
		protected virtual void OnSubObjectPropChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			if (this.Initialized)
			{
 				this.DirtyChildElements();
   				
				if (null != toolbarSettings && toolbarSettings == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.ToolbarSettings, propChangeInfo );
				}
				else if (null != menuSettings && menuSettings == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.MenuSettings, propChangeInfo );
				}
				else if (this.HasAppearance && this.appearanceHolder.RootAppearance == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.Appearance, propChangeInfo );
				}
				else if (null != this.appearances && this.appearances == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.Appearances, propChangeInfo );
				}
				else if (this.HasDockAreaAppearance && this.dockAreaAppearanceHolder.RootAppearance == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.DockAreaAppearance, propChangeInfo );
				}
				else if (this.HasDockAreaVerticalAppearance && this.dockAreaVerticalAppearanceHolder.RootAppearance == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.DockAreaVerticalAppearance, propChangeInfo );
				}
				else if (this.HasHorizontalToolbarGrabHandleAppearance && this.horizontalToolbarGrabHandleAppearanceHolder.RootAppearance == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.HorizontalToolbarGrabHandleAppearance, propChangeInfo );
				}
				else if (this.HasVerticalToolbarGrabHandleAppearance && this.verticalToolbarGrabHandleAppearanceHolder.RootAppearance == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.VerticalToolbarGrabHandleAppearance, propChangeInfo );
				}		
				else if (null != this.toolbars && this.toolbars == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.Toolbars, propChangeInfo );

                    // When the floating location changes we want to update
                    // the floating toolbar window. We need to do it for the
                    // toolbar since the same window may be used for a supporting
                    // tool.
                    //
                    if (this.floatingWindows != null)
                    {
                        // FindPropId searches the change for a FloatingLocation entry; only the
                        // first floating window whose Toolbar is that toolbar is moved.
                        PropChangeInfo pci = propChangeInfo.FindPropId(PropertyIds.FloatingLocation);

                        if (pci != null)
                        {
                            UltraToolbar toolbar = pci.Source as UltraToolbar;

                            if (toolbar != null)
                            {
                                foreach(FloatingToolbarWindowBase window in this.floatingWindows)
                                {
                                    if (window.Toolbar == toolbar)
                                    {
                                        window.Location = toolbar.FloatingLocation;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
				else if (this.tools == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.Tools, propChangeInfo );
				}
				else if (this.optionSets == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.OptionSets, propChangeInfo );
				}
				else if (this.mergedTools == propChangeInfo.Source)
				{
					this.NotifyPropChange( PropertyIds.MergedTools, propChangeInfo );
				}
			}
		}

		/// <summary>
		/// Empty virtual hook; a derived class can override it to react to changes in child
		/// toolbars.
		/// </summary>
		protected internal virtual void OnChildToolbarPropChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			
		}
		#endregion // Protected
		
		// IExtender methods

		bool IExtenderProvider.CanExtend(object extendee )
		{
			// Every Control and every NotifyIcon can carry the extended context menu property;
			// anything else is rejected.
			if ( extendee is System.Windows.Forms.NotifyIcon )
				return true;
			
			if ( extendee is System.Windows.Forms.Control )
				return true;

			return false;
		}

		/// <summary>
		/// Returns the menu key stored for component, or null when no entry exists. The attributes
		/// supply the designer default, the type converter, the description and the category.
		/// </summary>
		[ DefaultValue( null ),
		TypeConverter( typeof( Infragistics.Win.UltraWinToolbars.Design.ContextMenuUltraConverter ) ),
		LocalizedDescription("LD_UltraToolbarsManager_M_GetContextMenuUltra")
		]
		[LocalizedCategory("LC_Behavior")]
		public string GetContextMenuUltra( Component component )
		{
			if ( !this.ContextMenuUltras.Contains( component ) )
				return null;

			return ((this.ContextMenuUltras[component] as ContextMenuUltraData).Key);
		}

		/// <summary>
		/// Stores or clears the context menu key for a component. A clearing key removes an
		/// existing entry, unhooks its Popup handler and disposes its menu. Any other key updates
		/// an existing entry in place and keeps its menu. A new entry gets a ContextMenu with a
		/// Popup handler only at run time; in design mode its stored menu is null.
		/// </summary>
		public void SetContextMenuUltra( Component component, string menuKey )
		{
			if ( component == null )
				throw new ArgumentNullException();

			if ( !( this as IExtenderProvider).CanExtend( component ) )
				throw new ArgumentException( "component" );

			// Null, an empty string and NoneLiteral all count as removal. A removal key for a
			// component with no entry changes nothing.
			bool deleteProperty = menuKey == null || menuKey.Length == 0 || menuKey == NoneLiteral;

			ContextMenuUltraData menuData = null;

			if ( this.ContextMenuUltras.Contains( component ) )
			{
				menuData = this.ContextMenuUltras[component] as ContextMenuUltraData;
			}

			if ( menuData != null )
			{
				if ( deleteProperty )
				{
					// remove the data from the hashtable since we want to remove
					// the extended value now
					//
					this.ContextMenuUltras.Remove( component );

					if ( menuData.Menu != null )
					{
						menuData.Menu.Popup -= new System.EventHandler( this.OnContextMenuPopup );
						menuData.Menu.Dispose();
					}
				}
				else
				{
					menuData.Key = menuKey;
				}
			}
			else if ( !deleteProperty )
			{
				// create a path to the menu for speed
				System.Windows.Forms.ContextMenu menu = null;

				if ( !this.IsDesignMode )
				{
					menu = new System.Windows.Forms.ContextMenu();
					menu.Popup += new System.EventHandler( this.OnContextMenuPopup );
				}

				// The entry is added before the menu is assigned, so it stays registered even if
				// the assignment throws; any exception from that assignment is swallowed.
				this.ContextMenuUltras.Add( component, new ContextMenuUltraData( menuKey, menu ) );

				try
				{
					if ( component is System.Windows.Forms.Control )
					{
						(component as System.Windows.Forms.Control).ContextMenu = menu;
					}
					else if ( component is System.Windows.Forms.NotifyIcon )
					{
						(component as System.Windows.Forms.NotifyIcon).ContextMenu = menu;
					}
				}
				catch
				{
				}
			}
		}

		#region IImageListProvider

		/// <summary>
		/// Returns the small image list when it exists and holds at least one image; otherwise
		/// returns the large list, which may itself be null.
		/// </summary>
		System.Windows.Forms.ImageList IImageListProvider.ImageList
		{
			get
			{
				return null != this.imageListSmall && this.imageListSmall.Images.Count > 0
					? this.imageListSmall : this.imageListLarge;
			}
		}
		#endregion //IImageListProvider	

		#region IToolsCollectionOwner Members

		/// <summary>
		/// Types are compared exactly, so only a MergedToolsCollection allows duplicate keys; a
		/// root collection, any other type, and any subclass do not.
		/// </summary>
		bool IToolsCollectionOwner.AllowDuplicateKeysInCollection( ToolsCollectionBase toolsCollection )
		{
			Type colName = toolsCollection.GetType();

			if ( colName == typeof( RootToolsCollection ) )
				return false;

			if ( colName == typeof( MergedToolsCollection ) )
				return true;

			return false;
		}
		
		bool IToolsCollectionOwner.AllowEmptyKeysInCollection( ToolsCollectionBase toolsCollection )
		{
			return false;
		}

		bool IToolsCollectionOwner.CloneToolsWhenAddedToCollection( ToolsCollectionBase toolsCollection )
		{
			return false;
		}

		/// <summary>
		/// Root collections are writable, while merged collections and every other type are
		/// read-only. For example, a subclass of RootToolsCollection fails the exact GetType match
		/// and is reported read-only.
		/// </summary>
		bool IToolsCollectionOwner.CollectionIsReadOnly( ToolsCollectionBase toolsCollection )
		{
			Type colName = toolsCollection.GetType();

			if ( colName == typeof( RootToolsCollection ) )
				return false;

			if ( colName == typeof( MergedToolsCollection ) )
				return true; // for now
									
			return true;
		}

		UltraToolbarsManager IToolsCollectionOwner.ToolbarsManager
		{
			get
			{
				return this;
			}
		}

		object IToolsCollectionOwner.Object
		{
			get
			{
				return this;
			}
		}

		void IToolsCollectionOwner.OnToolAddedToCollection( ToolBase tool, ToolsCollectionBase toolsCollection )
		{
		}
       		
		/// <summary>
		/// Only for the root tools collection, the underlying popup tool is closed before removal,
		/// so its popup is not left open after its tool is gone.
		/// </summary>
		void IToolsCollectionOwner.OnBeforeToolRemovedFromCollection( ToolBase tool, ToolsCollectionBase toolsCollection )
		{
			if ( toolsCollection == this.tools )
			{
				// unpop it up
				PopupToolBase popupTool = tool.UnderlyingTool as PopupToolBase;
				if ( popupTool != null )
					popupTool.ClosePopup();
			}
		}
		
		/// <summary>
		/// A removed StateButtonTool is also removed from the option set named by its OptionSetKey,
		/// when that key is non-empty and the set exists.
		/// </summary>
		void IToolsCollectionOwner.OnToolRemovedFromCollection( ToolBase tool, ToolsCollectionBase toolsCollection )
		{
			if ( tool is StateButtonTool )
			{
				StateButtonTool stateTool = tool as StateButtonTool;

				if ( stateTool.OptionSetKey != string.Empty && this.OptionSets.Exists( stateTool.OptionSetKey ) )
				{
					this.OptionSets[ stateTool.OptionSetKey ].Tools.Remove( stateTool );
				}
			}
		}

		/// <summary>
		/// Determines whether another Type can be added to the collection
		/// </summary>
		/// <param name="type">Type to be checked</param>
		/// <param name="toolsCollection">ToolsCollection</param>
		/// <returns>Value indicating whether the specified subclass of ToolBase can be added to the collection</returns>
		bool IToolsCollectionOwner.CanAddType( Type type, ToolsCollectionBase toolsCollection )
		{
			// IsSubclassOf is false for ToolBase itself, so only derived tool types are accepted.
			return type.IsSubclassOf( typeof( ToolBase ) );
		}
		#endregion // IToolsCollectionOwner
	
		#region ISupportInitialize Implementation
		/// <summary>
		/// Marks the manager as initializing. In design mode it sets DesignModeBeginInitCalled
		/// through its property, and only if it is not already set. It then calls OnBeginInit.
		/// </summary>
		void System.ComponentModel.ISupportInitialize.BeginInit()
		{
			this.initializing = true;

			if (this.DesignMode)
				if (!this.designModeBeginInitCalled)
					this.DesignModeBeginInitCalled = true;

			this.OnBeginInit();
		}
		#endregion //ISupportInitialize Implementation	
	
	}
}
