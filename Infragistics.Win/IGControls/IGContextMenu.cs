using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Text;
using System.Runtime.InteropServices;
using Infragistics.Shared;

namespace Infragistics.Win.IGControls
{
	/// <summary>
	/// An object for displaying small pop-up menus.
	/// </summary>
    [ToolboxItem(false)]
    public class IGContextMenu : ContextMenu
	{
		/// <summary>
		/// <para>Fornatting for standard ImageSize</para>
		/// <para>Default: 16 x 16</para>
		/// </summary>
		internal static readonly Size ImageSizeDefault = new Size( 16, 16 );

		private const bool ShowShortcutsDefault = false;

		private const int WM_CREATE = 0x0001;
		
		private MenuStyle menuStyle = MenuStyle.OfficeXP;

        private bool showShortcuts;
        private DefaultableBoolean highlightDisableItems;
        private ImageList imageList;
        private Size imageSize = ImageSizeDefault;

        // hook utilities
        private IntPtr hookHandle = IntPtr.Zero;
        private NativeWindowMethods.HookProc hookCallBack;
        private bool pendingMenuLoopInit;

        /// <summary>
        /// Constructor
        /// </summary>
        public IGContextMenu()
        {
        }

        /// <summary>
        /// Constructor: Allows initializing the contextmenu with items
        /// </summary>
        /// <param name="menuItems">Array of MenuItem objects - The menu items to be added to the contextmenu.</param>
        public IGContextMenu( MenuItem[] menuItems ) : base( menuItems )
        {
        }

		/// <summary>
		/// Specifies the style of the menu.
		/// </summary>
		/// <seealso cref="Style"/>
		/// <seealso cref="StyleResolved"/>
		public MenuStyle Style
		{
			get
            {
                return this.menuStyle;
            }
            
			set
			{
				this.menuStyle = value;
			}
		}

		/// <summary>
		/// Gets the Style setting as used at design-time (this resolves to Standard if the menu cannot be subclasses)
		/// </summary>
		public MenuStyle StyleResolved
		{
			get
			{
				// If the subclassing didn't occur then resolve to standard.
				// 
				if ( IntPtr.Zero == this.hookHandle )
					return MenuStyle.Standard;
				else 
					return this.Style;
			}
		}
	
		/// <summary>
		/// Specifies whether entries that are disabled be highlighted
		/// </summary>
		/// <seealso cref="HighlightDisableItemsResolved"/>
        [DefaultValue(DefaultableBoolean.Default)]
		public DefaultableBoolean HighlightDisableItems
		{
			get { return this.highlightDisableItems; }
			set { this.highlightDisableItems = value; }
		}

		/// <summary>
		/// Resolves the value of HighlightDisableItems
		/// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
		public DefaultableBoolean HighlightDisableItemsResolved
		{
			get
			{
				if( this.highlightDisableItems != DefaultableBoolean.Default )
					return this.highlightDisableItems;
				switch ( this.Style )
				{
					case MenuStyle.Standard:
						return DefaultableBoolean.True;
					case MenuStyle.Office2000:
					case MenuStyle.OfficeXP:
						return DefaultableBoolean.False;
					default:
						return DefaultableBoolean.True;
				} // end of switch
			}
		}

        #region ShowShortcuts
        /// <summary>
		/// Indicates whether to display the accelerator for menu.
		/// </summary>
        [DefaultValue(false)]
		public bool ShowShortcuts
		{
			get { return this.showShortcuts; }
			set
			{
				if ( this.showShortcuts == value )
					return;

				this.showShortcuts = value;
			}
		}
        #endregion //ShowShortcuts

		/// <summary>
		/// Gets or sets the image size
		/// </summary>
		public Size ImageSize
		{
			get { return this.imageSize; }
			set
			{
				if ( value == this.imageSize )
					return;

				// validation
				//
				if ( this.imageSize.Width < 0 || this.imageSize.Height < 0 )
					throw new ArgumentOutOfRangeException( "Width and Height must be at least 0.");

				this.imageSize = value;
			}
		}

		/// <summary>
		/// Determines if the image size should be persisted
		/// </summary>
		protected bool ShouldSerializeImageSize()
		{
			return this.imageSize != IGContextMenu.ImageSizeDefault;
		}

		/// <summary>
		/// Resets the imagesize
		/// </summary>
		public void ResetImageSize()
		{
			this.ImageSize = IGContextMenu.ImageSizeDefault;
		}

		/// <summary>
		/// Gets or sets the image list
		/// </summary>
		public ImageList ImageList
		{
			get { return this.imageList; }
			set { this.imageList = value; }
		}

		internal MicrosoftColorTable MSColors
		{
			get
			{
				if ( this.Style == MenuStyle.Office2003 )
				{
					return Office2003ColorTable.Colors;
				}
				else if (this.Style == MenuStyle.VisualStudio2005)
				{
					return VisualStudio2005ColorTable.Colors;
				}
				return null;
			}
		}

		private bool HasMenuItems
		{ 
			get { return this.MenuItems.Count > 0; }
		}

		
		/// <summary>
		/// Called before the context menu is shown
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPopup( EventArgs e )
		{
			base.OnPopup( e );

            if (!this.HasVisibleMenuItems)
                return;

			if ( this.Style != MenuStyle.Standard && this.Style != MenuStyle.System )
				InstallHook();

			InitializeOwnerDrawState();
		}

		private bool HasVisibleMenuItems
		{
			get 
			{
				if ( this.HasMenuItems )
				{
					foreach( MenuItem menuItem in this.MenuItems )
					{
						if ( menuItem.Visible )
							return true;
					}
				}
				return false;
			}
		}

		private void ResetOwnerDrawState(bool value, Menu.MenuItemCollection items)
		{
			foreach (MenuItem item in items)
			{
				// If the style's resolved to standard and the item is a separator,
				// leave the owner draw state false.
				//
                if (item is IGMenuItem)
                {
                    if (this.StyleResolved == MenuStyle.Standard && item.Text == "-")
                    {
                        item.OwnerDraw = false;
                    }
                    else
                    {
                        item.OwnerDraw = value;
                    }
                }

				// Recurse for any submenus the item might have
				//
				ResetOwnerDrawState(value, item.MenuItems);
			}
		}

		#region Win32 support methods

		private void InitializeOwnerDrawState()
		{
			// Set Contextmenu selectable items to Non Owner draw in case Subclassing
			// fails. This ensures selectable items are rendered by the OS in the event
			// that the menu is poped-up even though subclassing has failed.
			// 
			this.ResetOwnerDrawState(false, this.MenuItems);
			this.ResetOwnerDrawState(!(Style == MenuStyle.System), this.MenuItems );
		}


		private bool InstallHook()
		{
			this.pendingMenuLoopInit = true;

			try
			{
				System.Security.Permissions.SecurityPermission perm = new System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode);
				perm.Assert();
				this.InstallHookUnsafe();
				return true;
			}
			catch 
			{
				return false;
			}
		}

		private void RemoveHook()
		{
			try
			{
				System.Security.Permissions.SecurityPermission perm = new System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode);
				perm.Assert();
				this.RemoveHookUnsafe();
			}
			catch
			{
			}
		}

		private void InstallHookUnsafe()
		{
			if (this.hookHandle != IntPtr.Zero) // reset handle
			{
				this.RemoveHookUnsafe();
			}
			if (this.hookCallBack == null)
			{
				this.hookCallBack = new NativeWindowMethods.HookProc(this.HookProc);
			}
			
			Application.ThreadExit += new EventHandler( this.OnApplicationThreadExit );
			this.hookHandle = NativeWindowMethods.SetWindowsHookEx((int)NativeWindowMethods.HookType.WH_CALLWNDPROC, this.hookCallBack, 0, NativeWindowMethods.GetCurrentThreadIdApi());
		}

		private void RemoveHookUnsafe()
		{
			if (this.hookHandle == IntPtr.Zero)
				return;
			
			Application.ThreadExit -= new EventHandler( this.OnApplicationThreadExit );
			NativeWindowMethods.UnhookWindowsHookEx(this.hookHandle);
			this.hookHandle = IntPtr.Zero;
		}


		private int HookProc(int ncode, IntPtr wParam, IntPtr lParam)
		{
			NativeWindowMethods.CWPSTRUCT msg = (NativeWindowMethods.CWPSTRUCT)Marshal.PtrToStructure(lParam, typeof(NativeWindowMethods.CWPSTRUCT));
			switch ( (int)msg.message )
			{
				case WM_CREATE:
					StringBuilder sb = new StringBuilder(40);
					NativeWindowMethods.GetClassName(msg.hwnd, sb, sb.Capacity );
					if ( sb.ToString().Trim() == "#32768" )
						ContextMenuPopupManager.Subclass(this, msg.hwnd);

					break;
				case NativeWindowMethods.WM_ENTERMENULOOP:
					if (this.pendingMenuLoopInit == true) // trying to work around os bug...
					{
						this.pendingMenuLoopInit = false;
					}
					else
					{
						this.RemoveHook();
					}
					break;
				case NativeWindowMethods.WM_EXITMENULOOP:
					this.RemoveHook();
					break;
			}
			// pass the message to the rest of the chain
			return NativeWindowMethods.CallNextHookEx(this.hookHandle, ncode, wParam, lParam);
		}

		private void OnApplicationThreadExit( object sender, EventArgs e )
		{
			this.RemoveHook();
		}


		#endregion Win32 support methods

		/// <summary>
		/// Triggered when the element is disposed.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			this.RemoveHook();
			base.Dispose( disposing );
		}

		/// <summary>
		/// Returns the width of the border size for the menu.
		/// </summary>
		protected internal virtual UIElementBorderWidths GetBorderWidth()
		{
			UIElementBorderWidths borderSize = new UIElementBorderWidths();
            
            switch ( this.StyleResolved )
			{
				case MenuStyle.Standard:
				case MenuStyle.Office2000:
					borderSize.Left =
						borderSize.Right =
						borderSize.Top =
						borderSize.Bottom = 3;
					break;
				case MenuStyle.OfficeXP:
				case MenuStyle.Office2003:
				case MenuStyle.VisualStudio2005:
				default:
					borderSize.Left = 1;
					borderSize.Right = 1;
					borderSize.Top = 2;
					borderSize.Bottom = 2;
					break;
			}
			
			return borderSize;
		}

		/// <summary>
		/// Used to erase the background of the popup menu.
		/// </summary>
		/// <param name="e">PaintEventArgs</param>
		/// <returns>Returns true if the background was painted, false otherwise.</returns>
		protected internal virtual bool EraseBackground( PaintEventArgs e )
		{
			return true;
		}

		/// <summary>
		/// Used to paint the non-client area of the popup menu.
		/// </summary>
		/// <param name="e">PaintEventArgs</param>
		/// <param name="displayRect">Rectangle inside the borders of the popup menu.</param>
		/// <returns>Returns true if the non-client area was painted, false otherwise.</returns>
		protected internal virtual bool NonClientPaint( PaintEventArgs e, Rectangle displayRect )
		{
			switch ( this.Style )
			{
				case MenuStyle.Office2003:
				case MenuStyle.VisualStudio2005:
			
					e.Graphics.Clear( this.MSColors.MenuDroppedBackColor );
					Color borderColor = this.MSColors.PopupMenuBorder;
					ControlPaint.DrawBorder( e.Graphics, displayRect, borderColor, ButtonBorderStyle.Solid );
					break;
				case MenuStyle.OfficeXP:
					e.Graphics.Clear( XPItemColor.MenuDroppedBackColor );
					Color color = XPItemColor.MenuDroppedBorder;
					ControlPaint.DrawBorder( e.Graphics, displayRect, color, ButtonBorderStyle.Solid );
					break;
				case MenuStyle.Standard:
				case MenuStyle.Office2000:
					e.Graphics.Clear( System.Drawing.SystemColors.Control );
					ControlPaint.DrawBorder3D( e.Graphics, displayRect, Border3DStyle.Raised, Border3DSide.All );
					break;
				default:
					break;
			}
		
			return true;
		}
	}

	/// <summary>
	/// Internal helper class that manages subclassing popup menus.
	/// </summary>
	internal class ContextMenuPopupManager
	{
		private static ContextMenuPopupManager manager;

		private Hashtable menus;
		private EventHandler destroyWindowHandler;

		private ContextMenuPopupManager()
		{
		}

		private EventHandler DestroyWindowHandler
		{
			get
			{
				if ( null == this.destroyWindowHandler )
					this.destroyWindowHandler = new EventHandler( this.OnDestroyWindow );

				return this.destroyWindowHandler;
			}
		}

		private void OnDestroyWindow( object sender, EventArgs e )
		{
			// Lock the type so there are no race conditions on this
			// static field.
			//
			lock ( typeof( ContextMenuPopupManager ) )
			{
				NativeContextMenu menu = sender as NativeContextMenu;

				Debug.Assert( null != menu );

				if ( null != menu )
					this.Menus.Remove( menu.Handle );
			}
		}

		private Hashtable Menus
		{
			get
			{
				if ( null == this.menus )
					this.menus = new Hashtable( 5 );

				return this.menus;
			}
		}

		private void AddItem( IGContextMenu contextMenu, IntPtr hwnd )
		{
			// validate the window handle - hook seems to be getting some invalid ones
			// so skip those rather than risk a fatal error
			if ( !NativeWindowMethods.IsWindow( hwnd ) )
				return;

			NativeContextMenu menu = ContextMenuPopupManager.manager.FindItem( hwnd );

			// if found, there's nothing to do
			if ( null != menu )
				return;

			menu = new NativeContextMenu( contextMenu, hwnd );

			this.Menus.Add( hwnd, menu );
			menu.DestroyWindow += this.DestroyWindowHandler;
		}

		private NativeContextMenu FindItem( IntPtr hwnd )
		{
			if ( !this.Menus.ContainsKey( hwnd ) )
				return null;

			return this.Menus[hwnd] as NativeContextMenu;
		}

		private static ContextMenuPopupManager GetManager()
		{
			if ( null == ContextMenuPopupManager.manager )
				ContextMenuPopupManager.manager = new ContextMenuPopupManager();

			return ContextMenuPopupManager.manager;
		}

		internal static void Subclass( IGContextMenu contextMenu, IntPtr hwnd )
		{
			// Lock the type so this static method can be thread-safe.
			//
			lock ( typeof( ContextMenuPopupManager ) )
			{
				ContextMenuPopupManager manager = ContextMenuPopupManager.GetManager();

				Debug.Assert( null != manager );

				if ( null != manager )
					manager.AddItem( contextMenu, hwnd );
			}
		}
	}
}
