/*
 * Provides the menu entry that toggles the toolbars manager's LockToolbars setting. The entry is
 * shown checked while toolbars are locked, takes its caption from LockToolbarsLiteral and its
 * style role from the manager, and draws through a LockToolbarsUIElement. Whether it starts a
 * group is fixed when it is constructed.
 */
namespace Infragistics.Win.UltraWinToolbars
{
	using System;
	using System.Windows.Forms;
	using System.Security.Permissions;
	using Infragistics.Win;

	#region LockToolbarsMenuItem

	internal class LockToolbarsMenuItem : SpecialCommandMenuItemBase
	{
		#region Private Vars

		/// <summary>
		/// Fixed at construction and returned unchanged by IsFirstInGroup.
		/// </summary>
		private bool isFirstInGroup;

		#endregion Private Vars

		#region Constructor

		internal LockToolbarsMenuItem(MenuAgentBase menuAgent, bool isFirstInGroup) : 
			base(menuAgent)
		{			
			this.isFirstInGroup = isFirstInGroup;
		}

		#endregion Constructor

		#region Base Class Overrides

            #region IsCheckedAsVisible

		protected internal override bool IsCheckedAsVisible		
		{
			get
			{
				// The checked state is read from the manager on each call, so it follows changes
				// made outside this menu.
				return this.ToolbarsManager.LockToolbars;
			}
		}

            #endregion IsCheckedAsVisible
        
            #region GetMenuUIElement
        protected override UIElement GetMenuUIElement(UIElement parentElement, UIElement previousElement)
        {
			LockToolbarsUIElement lockToolbarsUIElement = null;

			// An existing element is reused only if it is exactly a LockToolbarsUIElement, not a
			// subclass, and already belongs to the same parent; otherwise a new one is created,
			// and either way it is reinitialized with this item.
			if ( previousElement != null &&
				previousElement.GetType( ) == typeof( LockToolbarsUIElement ) &&
				previousElement.Parent == parentElement )
				lockToolbarsUIElement = (LockToolbarsUIElement)previousElement;
			
			if ( null == lockToolbarsUIElement ) 			
				lockToolbarsUIElement = new LockToolbarsUIElement( parentElement, this );

			lockToolbarsUIElement.InitializeElement( this ); 

			return lockToolbarsUIElement;
        }

            #endregion GetMenuUIElement
    
            #region GetMenuUIElementType
		protected internal override System.Type GetMenuUIElementType()
		{
			return typeof( LockToolbarsUIElement );
		}
            #endregion GetMenuUIElementType
        
            #region IsFirstInGroup
        protected internal override bool IsFirstInGroup
		{
			get
			{
				return this.isFirstInGroup;
			}
		}
            #endregion IsFirstInGroup
       
            #region IsSameMenuItem
		
		internal override bool IsSameMenuItem(MenuItemBase menuItem)
		{
			// Identity is by type alone: any other LockToolbarsMenuItem matches, whatever its
			// group flag.
			LockToolbarsMenuItem compareItem = menuItem as LockToolbarsMenuItem;

			return ( null != compareItem );
		}

            #endregion IsSameMenuItem
        
            #region OnClick

		protected internal override void OnClick()
		{
			// The dropdown is closed before the setting is flipped, so the toggle reads the
			// current LockToolbars value and writes its opposite after the menu is gone.
			this.MenuAgent.CloseDropDown( false );

			this.ToolbarsManager.LockToolbars = !this.ToolbarsManager.LockToolbars;
		}

            #endregion OnClick

            #region Text

		protected internal override string Text
		{
			get
			{
				return this.ToolbarsManager.LockToolbarsLiteral;
			}
		}

            #endregion Text
	
            #region UIRole
        
        public override Infragistics.Win.AppStyling.UIRole UIRole
        {
            get
            {
                UltraToolbarsManager tm = this.ToolbarsManager;

                // Without a toolbars manager there is no role to look up, so null is returned.
                if (tm != null)
                    return StyleUtils.GetRole(tm, StyleUtils.Role.MenuItemLockToolbars);

                return null;
            }
        }

            #endregion UIRole

		#endregion Base Class Overrides
	}

	#endregion LockToolbarsMenuItem

	#region LockToolbarsUIElement

	/// <summary>
	/// UIElement for the LockToolbars MenuItem
	/// </summary>
    public class LockToolbarsUIElement : PopupMenuItemUIElement
	{
		internal LockToolbarsUIElement(UIElement parent, MenuItemBase menuItem)
			: base(parent, menuItem)
		{
		}
	}

	#endregion LockToolbarsUIElement
}
