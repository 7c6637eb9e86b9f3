/*
 * Loads embedded icon resources on first request into an enum-indexed cache, turning a shared
 * source image so it points the way the enum value names. It translates Win32 mouse message ids
 * into WinForms buttons and actions, and walks the toolbar collection and tool ownership chains to
 * find neighbouring or root toolbars. Most of the remaining code subscribes this manager to events
 * of its container, form, MDI parent, active MDI child, owned form, designer change service and
 * embedded editors. Before each hook the previous one is undone, and the hooked object is kept in
 * a field. After deserialization it reconnects appearance holders, settings, collections and
 * tools, then places toolbars into their dock areas.
 */
#region Using directives

using System;
using System.IO;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Security.Permissions;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using System.Windows.Forms;
using System.Collections;

#endregion //Using directives

namespace Infragistics.Win.UltraWinToolbars
{
	/// <summary>
	/// A component that facilitates the display and layout of a set of toolbars and an associated set of tools.
	/// </summary>
	public partial class UltraToolbarsManager : UltraComponentControlManagerBase, Infragistics.Shared.IUltraLicensedComponent, ISupportInitialize, IToolsCollectionOwner, IExtenderProvider, IMessageFilter, IImageListProvider, IPopupItemProvider, System.Configuration.IPersistComponentSettings
	{
		#region CachedBitmapIndex
		/// <summary>
		/// The numeric values double as indexes into cachedBitmaps and cachedBitmapStreams, so
		/// those arrays must have a slot for every value up to the highest, 42.
		/// </summary>
		private enum CachedBitmapIndex
		{
			DefaultForm = 0,
			CloseWindow = 1,
			RestoreWindow = 2,
			MaximizeWindow = 3,
			MinimizeWindow = 4,
			ChevronDownLarge = 5,
			ChevronRightLarge = 6,
			ChevronDownSmall = 7,
			ChevronRightSmall = 8,
			ArrowRightSmall = 9,
			ArrowDownSmall = 10,
			ArrowLeftSmall = 11,
			ArrowUpSmall = 12,
			ArrowRightMedium = 13,
			ArrowDownMedium = 14,
			ArrowLeftMedium = 15,
			ArrowUpMedium = 16,
			ArrowRightExtraLarge = 17,
			ArrowDownExtraLarge = 18,
			ArrowLeftExtraLarge = 19,
			ArrowUpExtraLarge = 20,
			ArrowRightLarge = 21,
			ArrowDownLarge = 22,
			ArrowLeftLarge = 23,
			ArrowUpLarge = 24,
            CheckMark = 25,
			DefaultButtonImage = 26,
			DefaultVerticalTextboxToolImage = 27,
			DefaultPopupColorPicker = 28,
            QuickCustomizeHorzBumpedLarge2003 = 29,
            QuickCustomizeVertBumpedLarge2003 = 30,
            QuickCustomizeHorzBumpedSmall2003 = 31,
            QuickCustomizeVertBumpedSmall2003 = 32,
            QuickCustomizeHorzLarge2003 = 33,
            QuickCustomizeVertLarge2003 = 34,
            QuickCustomizeHorzSmall2003 = 35,
			QuickCustomizeVertSmall2003 = 36,
			TaskPaneNavigationHome = 37,
			TaskPaneNavigationBack = 38,
			TaskPaneNavigationForward = 39,
			TaskPaneNavigationHome2003 = 40,
			TaskPaneNavigationBack2003 = 41,
			TaskPaneNavigationForward2003 = 42
		}

		/// <summary>
		/// Returns the cached image for the index, loading it only when the slot is still null.
		/// Several indexes share one resource file but each gets its own Image in its own slot,
		/// because each may be rotated differently. If the resource is missing, nothing is stored
		/// and null is returned, so the next call tries the load again. An index with no case
		/// returns null without touching either array.
		/// </summary>
		private System.Drawing.Image GetCachedBitmap( CachedBitmapIndex index )
		{
			if ( cachedBitmaps[(int)index] == null )
			{
				string fileName;
				switch(index)
				{
					case CachedBitmapIndex.DefaultForm:
						fileName = "DefaultForm.ico";
						break;
					case CachedBitmapIndex.CloseWindow:
						fileName = "CloseWindow.ico";
						break;
					case CachedBitmapIndex.RestoreWindow:
						fileName = "RestoreWindow.ico";
						break;
					case CachedBitmapIndex.MaximizeWindow:
						fileName = "MaximizeWindow.ico";
						break;
					case CachedBitmapIndex.MinimizeWindow:
						fileName = "MinimizeWindow.ico";
						break;
					case CachedBitmapIndex.ChevronRightLarge:
					case CachedBitmapIndex.ChevronDownLarge:
						fileName = "ChevronLarge.ico";
						break;
					case CachedBitmapIndex.ChevronRightSmall:
					case CachedBitmapIndex.ChevronDownSmall:
						fileName = "ChevronSmall.ico";
						break;
					case CachedBitmapIndex.ArrowRightSmall:
					case CachedBitmapIndex.ArrowDownSmall:
					case CachedBitmapIndex.ArrowLeftSmall:
					case CachedBitmapIndex.ArrowUpSmall:
						fileName = "ArrowSmall.ico";
						break;
					case CachedBitmapIndex.ArrowRightMedium:
					case CachedBitmapIndex.ArrowDownMedium:
					case CachedBitmapIndex.ArrowLeftMedium:
					case CachedBitmapIndex.ArrowUpMedium:
						fileName = "ArrowMedium.ico";
						break;
					case CachedBitmapIndex.ArrowRightExtraLarge:
					case CachedBitmapIndex.ArrowDownExtraLarge:
					case CachedBitmapIndex.ArrowLeftExtraLarge:
					case CachedBitmapIndex.ArrowUpExtraLarge:
						fileName = "ArrowExtraLarge.ico";
						break;
					case CachedBitmapIndex.ArrowRightLarge:
					case CachedBitmapIndex.ArrowDownLarge:
					case CachedBitmapIndex.ArrowLeftLarge:
					case CachedBitmapIndex.ArrowUpLarge:
						fileName = "ArrowLarge.ico";
						break;
					case CachedBitmapIndex.CheckMark:
						fileName = "CheckMark.ico";
						break;
					case CachedBitmapIndex.DefaultButtonImage:
						fileName = "DefaultButtonImage.ico";
						break;
					case CachedBitmapIndex.DefaultVerticalTextboxToolImage:
						fileName = "DefaultVerticalTextboxToolImage.ico";
						break;
					case CachedBitmapIndex.DefaultPopupColorPicker:
						fileName = "PopupColorPicker.ico";
						break;
					case CachedBitmapIndex.QuickCustomizeHorzBumpedLarge2003:
					case CachedBitmapIndex.QuickCustomizeVertBumpedLarge2003:
						fileName = "QuickCustomizeBumpedLarge2003.ico";
						break;
					case CachedBitmapIndex.QuickCustomizeHorzBumpedSmall2003:
					case CachedBitmapIndex.QuickCustomizeVertBumpedSmall2003:
						fileName = "QuickCustomizeBumpedSmall2003.ico";
						break;
					case CachedBitmapIndex.QuickCustomizeHorzLarge2003:
					case CachedBitmapIndex.QuickCustomizeVertLarge2003:
						fileName = "QuickCustomizeLarge2003.ico";
						break;
					case CachedBitmapIndex.QuickCustomizeHorzSmall2003:
					case CachedBitmapIndex.QuickCustomizeVertSmall2003:
						fileName = "QuickCustomizeSmall2003.ico";
						break;
					case CachedBitmapIndex.TaskPaneNavigationHome:
						fileName = "Images.TaskPaneHome.ico";
						break;
					case CachedBitmapIndex.TaskPaneNavigationBack:
						fileName = "Images.TaskPaneBack.ico";
						break;
					case CachedBitmapIndex.TaskPaneNavigationForward:
						fileName = "Images.TaskPaneForward.ico";
						break;
					case CachedBitmapIndex.TaskPaneNavigationHome2003:
						fileName = "Images.TaskPaneHome2003.ico";
						break;
					case CachedBitmapIndex.TaskPaneNavigationBack2003:
						fileName = "Images.TaskPaneBack2003.ico";
						break;
					case CachedBitmapIndex.TaskPaneNavigationForward2003:
						fileName = "Images.TaskPaneForward2003.ico";
						break;
					default:
						return null;
				}

				// The Type overload of GetManifestResourceStream prefixes the name with the type's
				// namespace, so "Images.TaskPaneHome.ico" is looked up one level below the
				// namespace, while the other names sit directly in it.
				Type type = typeof(UltraToolbarsManager);
				// The stream is kept in a field rather than disposed, because an Image built by
				// Image.FromStream needs its stream to stay open for as long as the image is used.
				this.cachedBitmapStreams[(int)index] = type.Module.Assembly.GetManifestResourceStream( 
					type, 
					fileName );

				System.IO.Stream imageFromStream = cachedBitmapStreams[(int)index];

				if ( null != imageFromStream )
				{
					cachedBitmaps[(int)index] = System.Drawing.Image.FromStream( imageFromStream );
					
					// The source art is used as loaded for the Right and Horz values; the other
					// directions are produced by rotating that cached copy. Values listed in no
					// case, such as ArrowRightLarge and QuickCustomizeHorzSmall2003, are also left
					// as loaded.
					switch ( index )
					{
						case CachedBitmapIndex.ChevronRightLarge:
						case CachedBitmapIndex.ChevronRightSmall:
						case CachedBitmapIndex.ArrowRightSmall:
						case CachedBitmapIndex.ArrowRightMedium:
						case CachedBitmapIndex.ArrowRightExtraLarge:
						case CachedBitmapIndex.QuickCustomizeHorzLarge2003:
						case CachedBitmapIndex.QuickCustomizeHorzBumpedSmall2003:
						case CachedBitmapIndex.QuickCustomizeHorzBumpedLarge2003:
							break;
						case CachedBitmapIndex.ChevronDownLarge:
						case CachedBitmapIndex.ChevronDownSmall:
						case CachedBitmapIndex.ArrowDownSmall:
						case CachedBitmapIndex.ArrowDownMedium:
						case CachedBitmapIndex.ArrowDownExtraLarge:
						case CachedBitmapIndex.ArrowDownLarge:
							// RotateFlip turns the image clockwise, so for example ArrowDownSmall
							// loads ArrowSmall.ico and turns its rightward art a quarter turn to
							// point down; Rotate180 then gives left and Rotate270 gives up.
							cachedBitmaps[(int)index].RotateFlip( RotateFlipType.Rotate90FlipNone );
							break;
						case CachedBitmapIndex.ArrowLeftSmall:
						case CachedBitmapIndex.ArrowLeftMedium:
						case CachedBitmapIndex.ArrowLeftExtraLarge:
						case CachedBitmapIndex.ArrowLeftLarge:
							cachedBitmaps[(int)index].RotateFlip( RotateFlipType.Rotate180FlipNone );
							break;
						case CachedBitmapIndex.ArrowUpSmall:
						case CachedBitmapIndex.ArrowUpMedium:
						case CachedBitmapIndex.ArrowUpExtraLarge:
						case CachedBitmapIndex.ArrowUpLarge:
							cachedBitmaps[(int)index].RotateFlip( RotateFlipType.Rotate270FlipNone );
							break;
						case CachedBitmapIndex.QuickCustomizeVertSmall2003:
						case CachedBitmapIndex.QuickCustomizeVertLarge2003:
						case CachedBitmapIndex.QuickCustomizeVertBumpedSmall2003:
						case CachedBitmapIndex.QuickCustomizeVertBumpedLarge2003:
							// The Vert QuickCustomize images are turned a quarter turn and then
							// mirrored horizontally, not only rotated like the down arrows.
							cachedBitmaps[(int)index].RotateFlip( RotateFlipType.Rotate90FlipX );
							break;
					}
				}
			}

			return cachedBitmaps[(int)index];
		}

		/// <summary>
		/// These three accessors each hand out one shared cached default image and return null when
		/// its resource cannot be found.
		/// </summary>
		internal System.Drawing.Image GetDefaultButtonBitmap( )
		{
			return this.GetCachedBitmap( CachedBitmapIndex.DefaultButtonImage );
		}

		internal System.Drawing.Image GetDefaultPopupColorPickerBitmap( )
		{
			return this.GetCachedBitmap( CachedBitmapIndex.DefaultPopupColorPicker );
		}

		internal System.Drawing.Image GetDefaultVerticalTextboxToolBitmap( )
		{
			return this.GetCachedBitmap( CachedBitmapIndex.DefaultVerticalTextboxToolImage );
		}
		#endregion //CachedBitmapIndex

		#region Methods

		#region GetMouseButtonFromMouseMessage/GetMouseActionFromMouseMessage

		/// <summary>
		/// Client and non-client messages for the same button map to the same result, and both
		/// mouse-move messages map to None.
		/// </summary>
		internal System.Windows.Forms.MouseButtons GetMouseButtonFromMouseMessage( int messageID )
		{
			switch ( messageID )
			{
				case 0xA1:		// WM_NCLBUTTONDOWN
				case 0xA2:		// WM_NCLBUTTONUP
				case 0xA3:		// WM_NCLBUTTONDBLCLK
				case 0x201:		// WM_LBUTTONDOWN
				case 0x202:		// WM_LBUTTONUP
				case 0x203:		// WM_LBUTTONDBLCLK
					return System.Windows.Forms.MouseButtons.Left;
				case 0xA7:		// WM_NCMBUTTONDOWN
				case 0xA8:		// WM_NCMBUTTONUP
				case 0xA9:		// WM_NCMBUTTONDBLCLK
				case 0x207:		// WM_MBUTTONDOWN
				case 0x208:		// WM_MBUTTONUP
				case 0x209:		// WM_MBUTTONDBLCLK
					return System.Windows.Forms.MouseButtons.Middle;
				case 0xA4:		// WM_NCRBUTTONDOWN
				case 0xA5:		// WM_NCRBUTTONUP
				case 0xA6:		// WM_NCRBUTTONDBLCLK
				case 0x204:		// WM_RBUTTONDOWN
				case 0x205:		// WM_RBUTTONUP
				case 0x206:		// WM_RBUTTONDBLCLK
					return System.Windows.Forms.MouseButtons.Right;
				case 0xA0:		// WM_NCMOUSEMOVE
				case 0x200:		// WM_MOUSEMOVE
					return System.Windows.Forms.MouseButtons.None;
				// Any message id not listed is reported as the left button.
				default:
					return System.Windows.Forms.MouseButtons.Left;
			}
		}

		/// <summary>
		/// Down, up and move messages map directly, whether client or non-client.
		/// </summary>
		internal MouseAction GetMouseActionFromMouseMessage( MouseHookEventArgs e )
		{
			switch ( e.MessageId )
			{
				case 0xA1:		// WM_NCLBUTTONDOWN
				case 0xA4:		// WM_NCRBUTTONDOWN
				case 0xA7:		// WM_NCMBUTTONDOWN
				case 0x201:		// WM_LBUTTONDOWN
				case 0x204:		// WM_RBUTTONDOWN
				case 0x207:		// WM_MBUTTONDOWN
					return MouseAction.MouseDown;
				case 0xA2:		// WM_NCLBUTTONUP
				case 0xA5:		// WM_NCRBUTTONUP
				case 0xA8:		// WM_NCMBUTTONUP
				case 0x202:		// WM_LBUTTONUP
				case 0x205:		// WM_RBUTTONUP
				case 0x208:		// WM_MBUTTONUP
					return MouseAction.MouseUp;
				case 0xA0:		// WM_NCMOUSEMOVE
				case 0x200:		// WM_MOUSEMOVE
					return MouseAction.MouseMove;
				case 0xA3:		// WM_NCLBUTTONDBLCLK
				case 0xA6:		// WM_NCRBUTTONDBLCLK
				case 0xA9:		// WM_NCMBUTTONDBLCLK
				case 0x203:		// WM_LBUTTONDBLCLK
				case 0x206:		// WM_RBUTTONDBLCLK
				case 0x209:		// WM_MBUTTONDBLCLK
					// HC_ACTION
					if ( e.HookCode == 0 )
						return MouseAction.MouseDoubleClick;

					return MouseAction.MouseUp;
				default:
					// Any message id not listed is reported as a mouse down.
					return MouseAction.MouseDown;
			}
		}

		#endregion //GetMouseButtonFromMouseMessage/GetMouseActionFromMouseMessage

		/// <summary>
		/// Walks the toolbar collection from the toolbar next to startingToolbar, wrapping around
		/// at either end, and returns the first toolbar found, or the first visible one when
		/// visibleOnly is true. It tries at most Count - 1 toolbars, so the starting one is never
		/// returned from the loop. With no match, or with fewer than two toolbars, it returns
		/// startingToolbar itself.
		/// </summary>
		private UltraToolbar GetNextToolbar( UltraToolbar startingToolbar, bool forward, bool visibleOnly )
		{
			int toolbarCount	= this.Toolbars.Count;
			int currentIndex	= this.Toolbars.IndexOf( startingToolbar );
			int incrementVal	= forward ? 1 : -1;

			// add toolbarCount so we can subtact below
			currentIndex += incrementVal + toolbarCount;

			for ( int i = 0; i < toolbarCount - 1 ; i++, currentIndex += incrementVal )
			{
				UltraToolbar toolbar = this.Toolbars[currentIndex % toolbarCount];

				if ( visibleOnly == false ||
					 toolbar.Visible )

					 return toolbar;
			}

			return startingToolbar;
		}

		/// <summary>
		/// Climbs the ownership chain to the toolbar a tool ultimately belongs to. A tool on a menu
		/// recurses through that menu tool, and a tool on a torn-away popup toolbar recurses
		/// through the tool that owns the tearaway. A tool on a toolbar inside a task pane resolves
		/// to that task pane toolbar. Otherwise the tool's internal owning toolbar is used, and
		/// null means no owning toolbar was found.
		/// </summary>
		private UltraToolbar GetRootToolbar( ToolBase tool )
		{
			if ( tool == null )
				return null;

			if ( tool.OwnerIsMenu )
				return this.GetRootToolbar( tool.OwningMenu );

			if ( tool.OwnerIsToolbar &&
				tool.OwningToolbar.ToolbarType == ToolbarType.Popup &&
				tool.OwningToolbar.TearawayToolOwner != null )
				return this.GetRootToolbar( tool.OwningToolbar.TearawayToolOwner );

            if ( tool.OwnerIsToolbar && tool.OwningToolbar.OwningTaskPaneToolbar != null )
                return tool.OwningToolbar.OwningTaskPaneToolbar;

			if ( tool.OwnerIsToolbarInternal )
				return tool.OwningToolbarInternal;

			return null;
		}

		/// <summary>
		/// Collects every System.Windows.Forms.ToolBar at any depth into the caller's list, depth
		/// first in control order; a ToolBar's own children are searched too.
		/// </summary>
		private void GetToolbarControls( System.Collections.ArrayList toolbars, System.Windows.Forms.Control.ControlCollection controls )
		{
			foreach( System.Windows.Forms.Control control in controls ) 
			{
				if ( control is System.Windows.Forms.ToolBar )
					toolbars.Add( control );

				if ( control.Controls.Count > 0 )
					this.GetToolbarControls( toolbars, control.Controls );
			}
		}

		/// <summary>
		/// Reports whether keyboard focus is on something inside this manager; it is false whenever
		/// the manager's form is not active. It is true when the active tool's editor is in edit
		/// mode, or the toolbar list menu is open with an active item. It is also true when the
		/// current popup's menu agent has an active item, or when a toolbar holds capture and the
		/// active tool has focus. The checks run in that order and the first match wins.
		/// </summary>
		internal bool HasFocusedAccessibleObject()
		{
			if ( !this.IsFormActive )
				return false;

			ToolBase editTool = this.ActiveTool;
			if ( editTool != null &&
				editTool.Editor != null &&
				editTool.Editor.IsInEditMode )
				return true;

			if ( this.toolbarListMenuAgent != null &&
				this.toolbarListMenuAgent.IsOpen )
			{
				MenuItemBase activeMenuItem = this.ToolbarListMenuAgent.ActiveMenuItem;
				if ( activeMenuItem != null )
					return true;
			}

			if ( this.CurrentPopupControl != null )
			{
				MenuAgentBase menuAgent = this.CurrentPopupControl.MenuAgent;

				if ( menuAgent != null )
				{
					MenuItemBase activeMenuItem = menuAgent.ActiveMenuItem;
					if ( activeMenuItem != null )
						return true;
				}
			}

			// Without a toolbar holding capture, a focused active tool alone is not enough to
			// report focus.
			if ( this.ToolbarWithCapture == null )
				return false;

			ToolBase tool = this.ActiveTool;

			if ( tool != null && tool.HasFocus )
				return true;

			return false;
		}

		#region HookComponentChangeService

		/// <summary>
		/// Subscribes once to designer rename and removal notifications.
		/// </summary>
		private void HookComponentChangeService()
		{
			if ( this.hookedIntoComponentChangeService )
				return;

			// hook component chnage events so that we can fixup user control references
			//
			System.ComponentModel.Design.IComponentChangeService changeService = 
				(System.ComponentModel.Design.IComponentChangeService)this.GetService(typeof(System.ComponentModel.Design.IComponentChangeService));

			// at run time th e change srevice will be null
			//
			if ( null == changeService  )
				return;
		
			// The flag is set only after a service was found, so when there is no service every
			// call repeats the lookup. Once set, later calls return early and the handlers are not
			// added twice.
			this.hookedIntoComponentChangeService = true;

			// hook into the necessary change notiifcations from the IComponentChangeService
			changeService.ComponentRemoving			+= new System.ComponentModel.Design.ComponentEventHandler(this.OnComponentRemoving);
			changeService.ComponentRename			+= new System.ComponentModel.Design.ComponentRenameEventHandler(this.OnComponentRename);
		}
		#endregion //HookComponentChangeService

        // Rather than hooking editor keydown event and then subscribing to Infragistics Message Filter
        // Keydown event and all that added code and complexity, just do it in one place: here in this method.
        //
        internal void HookEditorEvents( EmbeddableEditorBase editor )
        {
            editor.AfterEnterEditMode += new EventHandler( this.OnEditor_AfterEnterEditMode );
            editor.AfterExitEditMode += new EventHandler( this.OnEditor_AfterExitEditMode );
            editor.BeforeEnterEditMode += new System.ComponentModel.CancelEventHandler( this.OnEditor_BeforeEnterEditMode );

            editor.KeyDown += new KeyEventHandler( this.OnEditor_KeyDown );
            editor.KeyPress += new KeyPressEventHandler( this.OnEditor_KeyPress );
            editor.KeyUp += new KeyEventHandler( this.OnEditor_KeyUp );

            editor.ValueChanged += new EventHandler( this.OnEditor_ValueChanged );
            editor.BeforeExitEditMode += new BeforeExitEditModeEventHandler( this.OnEditor_BeforeExitEditMode );

            // The drop-down and selection events are only subscribed for editors that report
            // drop-down support.
            if ( editor.SupportsDropDown )
            {
                editor.BeforeDropDown += new System.ComponentModel.CancelEventHandler( this.OnEditor_BeforeDropDown );
                editor.AfterDropDown += new EventHandler( this.OnEditor_AfterDropdown );
                editor.AfterCloseUp += new EventHandler( this.OnEditor_AfterCloseup );

                editor.SelectionChanged += new EventHandler( this.OnEditor_SelectionChanged );
            }
        }

		#region HookFormEvents/UnHookFormEvents
		/// <summary>
		/// Does nothing while the component is initializing. Otherwise it finds the container and
		/// stores it in hookedContainerControl even when that is null. It adds layout, move,
		/// resize, paint and parent-change handlers to any container, and the form-specific
		/// handlers only when the container is a Form.
		/// </summary>
		private void HookFormEvents()
		{
			if ( this.initializing )
				return;

			System.Windows.Forms.ContainerControl container = this.FindContainer();

			// The previous hooks are undone before hookedContainerControl is overwritten with the
			// new container.
			this.UnhookFormEvents();

			this.hookedContainerControl = container;

			if ( null != container )
			{
				container.Layout		+= new System.Windows.Forms.LayoutEventHandler(this.OnFormLayout);
				container.Move			+= new System.EventHandler(this.OnFormMove);
				container.Resize		+= new System.EventHandler(this.OnFormResize);
				container.Paint			+= new System.Windows.Forms.PaintEventHandler(this.OnFormPaint);
				container.ParentChanged += new System.EventHandler( this.OnFormParentChanged );

			}

			System.Windows.Forms.Form form = container as System.Windows.Forms.Form;
			if ( null != form )
			{
				form.Activated			+= new System.EventHandler(this.OnFormActivated);
				form.Closed				+= new System.EventHandler(this.OnFormClosed);
				form.Deactivate			+= new System.EventHandler(this.OnFormDeactivate);
				form.MdiChildActivate   += new System.EventHandler(this.OnFormMdiChildActivated);
				form.MenuStart			+= new System.EventHandler(this.OnFormMenuStart);

				// This will be used to determine if the form's window state has changed in wnd proc.
				//
				form.SizeChanged		+= new System.EventHandler( this.OnFormSizeChanged );

				form.LocationChanged	+= new System.EventHandler( this.OnFormLocationChanged );

				form.Disposed			+= new System.EventHandler(this.OnFormDisposed);

				form.Load				+= new EventHandler( this.OnModalFormLoad );

				// A form that is itself an MDI child also has its MDI parent hooked.
				if ( null != form.MdiParent )
					this.HookMdiParentEvents( form.MdiParent );

				// This will be used to determine if the form's window state has changed in wnd proc.
				//
				this.cachedFormWindowState = form.WindowState;
			}
		}
		
		/// <summary>
		/// Drops the hooks on the previously tracked MDI child first. hookedActiveMdiChild is only
		/// reassigned when the new child is not null.
		/// </summary>
		private void HookActiveMdiChildEvents( System.Windows.Forms.Form activeMdiChild )
		{
			this.UnhookActiveMdiChildEvents();

			if ( null != activeMdiChild )
			{
				activeMdiChild.Resize += new System.EventHandler(this.OnActiveMdiChildResize);
				activeMdiChild.Disposed += new System.EventHandler(this.OnActiveMdiChildDisposed);

				this.hookedActiveMdiChild = activeMdiChild;
			}
		}
		#endregion //HookFormEvents
		
		/// <summary>
		/// Stores the form even when it is null, so passing null only releases the previous form. A
		/// non-null form gets Load, MdiChildActivate and its MDI parent hooked.
		/// </summary>
		private void HookEndInitForm( System.Windows.Forms.Form form )
		{
			this.UnhookEndInitForm( );

			this.hookedEndInitForm = form;

			if ( null != form )
			{
				form.Load += new EventHandler( this.OnFormLoad );
				form.MdiChildActivate += new System.EventHandler(this.OnFormMdiChildActivated);
				// Passing a null MdiParent to HookMdiParentEvents only unhooks the previous
				// parent.
				this.HookMdiParentEvents( form.MdiParent );
			}
		}

		/// <summary>
		/// Follows the same pattern for a UserControl container, routing its Load to the same
		/// OnFormLoad handler the form uses.
		/// </summary>
		private void HookEndInitUserControl( System.Windows.Forms.UserControl userControl )
		{
			this.UnhookEndInitUserControl( );

			this.hookedUserControl = userControl;

			if ( null != userControl )
			{
				userControl.Load += new EventHandler( this.OnFormLoad );
			}
		}

		/// <summary>
		/// Activation of a child, and activation or deactivation of the parent itself, all route to
		/// one handler. The field is only set when a parent is given.
		/// </summary>
		private void HookMdiParentEvents( System.Windows.Forms.Form mdiParent )
		{
			this.UnhookMdiParentEvents( );

			if ( null != mdiParent )
			{
				this.hookedMdiParent = mdiParent;
				this.hookedMdiParent.MdiChildActivate += new EventHandler( this.OnMdiParentFormActivationChanged );
				this.hookedMdiParent.Activated += new EventHandler( this.OnMdiParentFormActivationChanged );
				this.hookedMdiParent.Deactivate += new EventHandler( this.OnMdiParentFormActivationChanged );
			}
		}

		/// <summary>
		/// While the manager's form is active, it tracks Form.ActiveForm when that is neither the
		/// already tracked owned form nor the manager's own form, moving its Deactivate handler to
		/// that form. The UI permission is asserted before reading Form.ActiveForm, and a
		/// SecurityException ends the attempt without changing the tracked form.
		/// </summary>
		private void HookOwnedFormDeactivateEvent( )
		{
			if ( this.IsFormActive )
			{
				try
				{
					UIPermission up = new UIPermission( UIPermissionWindow.SafeTopLevelWindows );
					up.Assert( );

					Form activeFormTmp = Form.ActiveForm;
					if ( null != activeFormTmp && activeFormTmp != this.activeOwnedForm &&
						activeFormTmp != this.FindForm( ) )
					{
						// The handler is taken off the old form before the switch, so only one
						// owned form is subscribed at a time.
						if ( null != this.activeOwnedForm )
							this.activeOwnedForm.Deactivate -= new System.EventHandler( this.OnOwnedFormDeactivate );

						this.activeOwnedForm = activeFormTmp;

						this.activeOwnedForm.Deactivate += new System.EventHandler( this.OnOwnedFormDeactivate );
					}
				}
				catch ( System.Security.SecurityException ) { }
			}
		}

		#region HookupDeserializedObjects
		/// <summary>
		/// Runs after all tools exist, so each popup menu tool can connect its shared properties
		/// and each tool is set as the root of its SharedProps. State button tools are registered
		/// with the option set named by their OptionSetKey, and every toolbar then connects its own
		/// tools.
		/// </summary>
		private void HookupAllSubObjects( )
		{
			// Go thru all the ultratools and initialize the 'OptionSetKey' property for
            // the radio buttons 
            //
            foreach ( ToolBase tool in this.Tools )
			{
				// Call HookupToolsSharedProps again just in case there was a new
				// popup tool created by the NewToolInstance delegate.
				//
				PopupMenuTool smt = tool as PopupMenuTool;
				if ( null != smt )
					smt.HookupToolsSharedProps( );

				// Instead of hooking events for shared property change notifications,
				// propagate into the shared props.
				//
				tool.SharedProps.InternalSetRootTool( tool );

				StateButtonTool stateButtonTool = tool as StateButtonTool;
				if ( null != stateButtonTool )
				{
					// IndexOf returns -1 for a key with no option set, which skips the tool. The
					// Exists check on the tool key keeps repeated runs from adding the same button
					// twice.
					int optionSetIndex = this.OptionSets.IndexOf( stateButtonTool.OptionSetKey );
					if ( optionSetIndex >= 0 && ! this.OptionSets[ optionSetIndex ].Tools.Exists( stateButtonTool.Key ) )
						this.OptionSets[ optionSetIndex ].Tools.Add( stateButtonTool );
				}
			}

			foreach ( UltraToolbar toolbar in this.Toolbars  )
				toolbar.HookupTools( );
		}


		/// <summary>
		/// Toolbars that were just created need to be inserted into the correct DockingAreaPane of the toolbars manager it was assigned to
		/// </summary>
		private void HookupDeserializedObjects( )
		{
			// Reconnects each deserialized appearance holder to the shared Appearances collection
			// and to the sub-object change handler; holders that were not deserialized stay null
			// and are skipped. The menu and toolbar settings are then given this manager.
			if ( null != this.appearanceHolder )
			{
				this.appearanceHolder.Collection = this.Appearances;
				this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}

			if ( null != this.dockAreaAppearanceHolder )
			{
				this.dockAreaAppearanceHolder.Collection = this.Appearances;
				this.dockAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}

            if (null != this.dockAreaVerticalAppearanceHolder)
            {
                this.dockAreaVerticalAppearanceHolder.Collection = this.Appearances;
                this.dockAreaVerticalAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
            }

            if ( null != this.horizontalToolbarGrabHandleAppearanceHolder )
			{
				this.horizontalToolbarGrabHandleAppearanceHolder.Collection = this.Appearances;
				this.horizontalToolbarGrabHandleAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}

			if ( null != this.verticalToolbarGrabHandleAppearanceHolder )
			{
				this.verticalToolbarGrabHandleAppearanceHolder.Collection = this.Appearances;
				this.verticalToolbarGrabHandleAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}

			if ( null != this.menuSettings )
				this.menuSettings.Initialize( this );

			if ( null != this.toolbarSettings )
				this.toolbarSettings.Initialize( this );

			// When we get serialized, we need to fix the mergedTools collection because we only
			// serialize the tool's key.
			//
            if ( null != this.mergedTools )
            {
				// Each merged tool gets the same shared-property setup that HookupAllSubObjects
				// gives the regular tools.
				foreach ( ToolBase tool in this.mergedTools )
				{
					// Call HookupToolsSharedProps again just in case there was a new
					// popup tool created by the NewToolInstance delegate.
					//
					PopupMenuTool smt = tool as PopupMenuTool;
					if ( null != smt )
						smt.HookupToolsSharedProps( );

					// Instead of hooking events for shared property change notifications,
					// propagate into the shared props.
					//
					tool.SharedProps.InternalSetRootTool( tool );
				}
            }
			
			// All four collections are initialized before HookupAllSubObjects walks Tools,
			// OptionSets and Toolbars. The active MDI child is merged before toolbars are placed,
			// and placing toolbars into dock areas is the last step.
			this.OptionSets.Initialize( this );
			this.Tools.Initialize( this );
			this.MergedTools.Initialize( this );
			this.Toolbars.Initialize( this );

			this.HookupAllSubObjects( );

			// fix up current MDI Child reference
			//
			if ( null != this.ActiveMdiChildManager && this.IsMdiMerged )
				this.MergeMdiChild( this.ActiveMdiChildManager );

			this.Toolbars.AddToolbarsToDockAreas();
		}
		#endregion //HookupDeserializedObjects
		

		#region Initialize
		/// <summary>
		/// Called when the component is created 
		/// </summary>			
		private void Initialize() 
		{	
			// Hook into system events to support repainting appearances if system colors change.
            try
            {
                // Any exception is swallowed, not only security ones, so creating the component
                // does not fail if the system-event hook cannot be set.
                UIPermission up = new System.Security.Permissions.UIPermission(UIPermissionWindow.AllWindows);
                up.Assert();

                this.InitUserPreferenceChanged();
            }
            catch {}
		}
		#endregion //Initialize

        #region InitializeDockWithinContainer

        /// <summary>
        /// Returns at once when the container is unchanged, so repeated calls with the same control
        /// do not register or hook again. A new container, even null, is stored and registered as a
        /// docking area parent, followed by the designer and form hooks and, in design mode, the
        /// designer state check.
        /// </summary>
        private void InitializeDockWithinContainer( System.Windows.Forms.Control newDockWithinContainer )
        {
			if ( this.dockWithinContainer == newDockWithinContainer )
				return;

            this.dockWithinContainer = newDockWithinContainer;

            DockingAreaManager.RegisterDockingAreaParent( this.dockWithinContainer );

            this.HookComponentChangeService();
            this.HookFormEvents();

            if ( this.IsDesignMode )
                this.VerifyDesignerDesignModeState();
        }

        #endregion // InitializeDockWithinContainer

		#region InitializeDockAreaToolbars
		/// <summary>
		/// Sets the flag before any toolbar is added, so it already reads true during the
		/// AddToolbarsToDockArea calls.
		/// </summary>
		private void InitializeDockAreaToolbars( )
		{
			this.dockAreaToolbarsInitialized = true;
			
			// The integers 0 through 4 are cast to DockedPosition, so five positions are filled in
			// that order.
			for ( int position = 0; position < 5; position++ )
				this.AddToolbarsToDockArea( (DockedPosition)position );

			// Floating windows that host a task pane toolbar additionally have the controls in
			// their dock area reparented.
			foreach ( FloatingToolbarWindowBase floatWin in this.FloatingWindows )
			{
				if ( floatWin.Toolbar is UltraTaskPaneToolbar )
					floatWin.DockArea.ReparentContainedControls( true );
			}
		}
		#endregion //InitializeDockAreaToolbars

		#endregion //Methods
	}
}
