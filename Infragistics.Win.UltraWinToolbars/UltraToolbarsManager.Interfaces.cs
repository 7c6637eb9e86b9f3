/*
 * Implements the toolbars manager's side of several framework contracts: finishing deferred
 * initialization, supplying popup item keys, screening keyboard and mouse messages before they
 * reach controls, and loading or saving the layout through application settings. EndInit first
 * moves cached dock areas into their slots, then hooks designer or form events, then syncs visible
 * and enabled state. The message filter sends key-downs through shortcut lookup over the manager's
 * tools, merged tools and system menu. altKeyPending and contextMenuShiftF10KeyPending carry state
 * from a key-down to a later key-up or mouse press. A nested editor owner answers an embedded
 * editor's questions by reading the tool passed as owner context, deferring to its base class
 * otherwise.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel.Design;
using System.Configuration;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinMaskedEdit;

namespace Infragistics.Win.UltraWinToolbars
{
	#region UltraToolbarsManager class
	/// <summary>
	/// UltraToolbarsManager component.
	/// </summary>
	/// <remarks>
	/// <p class="body">The UltraToolbarsManager component manages dockable toolbar and menu objects.</p>
	/// </remarks>
	public partial class UltraToolbarsManager : UltraComponentControlManagerBase, IUltraLicensedComponent, ISupportInitialize, IToolsCollectionOwner, IExtenderProvider, IImageListProvider, IPopupItemProvider, IMessageFilter, IPersistComponentSettings
	{
		#region AddRemoveButtonsLiteral

		/// <summary>
		/// Each of these literal properties looks its text up by resource name on every access;
		/// nothing is cached in a field.
		/// </summary>
		internal string AddRemoveButtonsLiteral
		{
			get
			{
				return SR.GetString( "AddRemoveButtons" );
			}
		}

		#endregion AddRemoveButtonsLiteral

		#region ResetToolbarLiteral

		internal string ResetToolbarLiteral
		{
			get
			{
				return SR.GetString( "ResetToolbar" );
			}
		}

		#endregion ResetToolbarLiteral

		#region CustomizeLiteral

		internal string CustomizeLiteral
		{
			get
			{
				return SR.GetString( "Customize" );
			}
		}

		#endregion CustomizeLiteral

		#region LockToolbarsLiteral

		internal string LockToolbarsLiteral
		{
			get
			{
				return SR.GetString("LockToolbars");
			}
		}

		#endregion LockToolbarsLiteral

		#region ISupportInitialize Members

		/// <summary>
		/// Dock areas are put into their slots before anything else, so the later sub-object hookup
		/// and toolbar initialization see them in place.
		/// </summary>
		void System.ComponentModel.ISupportInitialize.EndInit()
		{
			// Honor the docked positions of the cached dock areas.
			//
			if (this.cachedDockAreas != null)
			{
				// Cached areas go into the dockAreas array at the index of their DockedPosition
				// value; null entries and floating areas get no slot. If two cached areas share a
				// position, the later one wins.
				foreach ( UltraToolbarsDockArea area in this.cachedDockAreas )
				{
					if ( area != null && area.DockedPosition != DockedPosition.Floating)
						this.dockAreas[(int)area.DockedPosition] = area;
				}
				// Clearing the cache keeps a later EndInit from reapplying the same areas.
				this.cachedDockAreas = null;
			}

			// If in design mode, register the dock within container.
			// Need to do this before setting initializing to false because
			// setting initializing will re-register the control.
			//
			if ( this.DesignMode && this.dockWithinContainer != null )
			{
				this.HookComponentChangeService( );
				this.RegisterDockWithinContainer( );
			}

			this.initializing = false;

			this.HookupAllSubObjects();

			if (this.DesignMode)
			{
				// At design time toolbars are placed into dock areas at once; at run time this
				// waits for the hosting form or user control hooked below, unless neither can be
				// found.
				this.InitializeDockAreaToolbars();

				if ( null != this.DesignerHost )
				{
					this.DesignerHost.Activated += new EventHandler( this.OnDesignerHost_Activated );
					this.DesignerHost.Deactivated += new EventHandler( this.OnDesignerHost_Deactivated );
				}
			}
			else
			{
				// If in runtime, find our parent form or container and subscribe
				// to its events.
				//
				if (formEventsAlreadyHooked == false)
				{
					// The flag checked above keeps repeated EndInit calls from subscribing twice.
					// When the dock-within container is itself a form, its ParentChanged is
					// watched and the form is kept in onParentChangedForm.
					if (this.dockWithinContainer is Form)
					{
						this.formEventsAlreadyHooked = true;
						this.onParentChangedForm = this.dockWithinContainer as Form;
						this.dockWithinContainer.ParentChanged += new EventHandler(this.OnFormParentChanged);
					}

					// The containing form is tried first, then a user control from FindContainer.
					// When neither exists the flag stays false and toolbars are initialized
					// immediately, so a later EndInit can still try hooking.
					Form theForm = this.FindForm();

					if (theForm != null)
					{
						this.formEventsAlreadyHooked = true;
						this.HookEndInitForm(theForm);
					}
					else
					{
						// Call FindContainer in case the form could not be found.
						//
						UserControl theControl = this.FindContainer() as UserControl;

						if (theControl != null)
						{
							this.formEventsAlreadyHooked = true;
							this.HookEndInitUserControl(theControl);
						}
						else
						{
							this.InitializeDockAreaToolbars();
						}
					}
				}
			}

			// Subscribe only if we haven't already.
			//
			if ( ! this.designerHostTransactionCloseHooked )
			{
				// With no designer host the flag stays false and the check simply repeats on the
				// next EndInit; with one, the handler is added once.
				IDesignerHost host = this.DesignerHost;
				if ( null != host )
				{
					host.TransactionClosed += new DesignerTransactionCloseEventHandler( this.OnDesignerHostTransactionClose );
					this.designerHostTransactionCloseHooked = true;
				}
			}

			// Synchronize the visible state.
			//
			this.SyncAssociatedObjectsVisibleState( );

			// Synchronize the enable state.
			//
			this.SyncAssociatedObjectsEnabledState( );

			// OnEndInit runs last, after visible and enabled state have been synchronized.
			this.OnEndInit();
		}

		#endregion

		#region IPopupItemProvider Members

		/// <summary>
		/// Returns null rather than an empty array both when there are no tools and when none
		/// implements IPopupItem. For example, tools keyed A and B where only A implements
		/// IPopupItem yield an array holding just A.
		/// </summary>
		string[] IPopupItemProvider.GetPopupList()
		{
			if ( this.Tools.Count == 0 )
				return null;

			ArrayList keys = new ArrayList( this.tools.Count );

			foreach ( ToolBase tool in this.Tools )
			{
				if ( tool is IPopupItem )
					keys.Add( tool.Key );
			}

			if ( keys.Count == 0 )
				return null;

			return (string[])keys.ToArray( typeof( string ) );
		}

		/// <summary>
		/// Null when no tool has the key, and also when the tool with that key does not implement
		/// IPopupItem.
		/// </summary>
		IPopupItem IPopupItemProvider.GetPopupItem( string key )
		{
			if ( ! this.Tools.Exists( key ) )
				return null;

			return this.Tools[ key ] as IPopupItem;
		}

		/// <summary>
		/// The key comes back unchanged when a tool has it and null otherwise; no popup check is
		/// made here.
		/// </summary>
		string IPopupItemProvider.VerifyPopupItemKey( string key )
		{
			if ( ! this.Tools.Exists( key ) )
				return null;

			return key;
		}

		#endregion IPopupItemProvider Members

		#region IMessageFilter Members

		/// <summary>
		/// Returning true eats the message so it never reaches its target control; returning false
		/// lets normal dispatch go on. During customization every message passes through untouched.
		/// </summary>
		bool System.Windows.Forms.IMessageFilter.PreFilterMessage( ref Message msg )
		{
			if ( this.Customizing )
				return false;

			switch ( msg.Msg )
			{
				// WM_LBUTTONDOWN, WM_RBUTTONDOWN, WM_MBUTTONDOWN
				case 0x201:
				case 0x204:
				case 0x207:
				{
					// Any button press disarms the Shift+F10 flag, so the next F10 key-up is no
					// longer eaten.
					this.contextMenuShiftF10KeyPending = false;

					// Alt + left click on a tool starts the quick customization.
					//
					if ( msg.Msg == 0x201 && 
						! this.IsDesignMode && 
						( Control.ModifierKeys & Keys.Alt ) == Keys.Alt && 
						this.IsCustomizeOptionEnabled( RuntimeCustomizationOptions.AllowAltClickToolDragging ) )
					{
						// Quick customization starts only when the press lands inside a dock area
						// and a tool lies under the cursor; if EnterQuickCustomizeMode declines,
						// the press falls through to normal pre-mouse-down processing.
						Point mousePosition = Control.MousePosition;

						if ( this.DockAreaElementFromScreenPoint( mousePosition ) != null )
						{
							ToolBase tool = this.ToolFromPoint( Control.MousePosition );

							if ( tool != null && this.QuickToolCustomizer.EnterQuickCustomizeMode( tool ) )
								return true;
						}
					}

					this.ProcessPreMouseDown( ref msg );
					break;
				}

				// WM_KEYDOWN, WM_SYSKEYDOWN
				case 0x100:
				case 0x104:
				{
					// altKeyPending is cleared on every key-down, so Alt followed by any other key
					// never toggles menu focus on Alt's key-up; the earlier value is passed on as
					// altWasPending to the shortcut handlers.
					bool altWasPending = this.altKeyPending;
					this.altKeyPending = false;

					// For key messages WParam holds the virtual-key code, which maps directly onto
					// Keys values.
					Keys keyCode = (Keys)(int)msg.WParam;

					switch ( keyCode )
					{
						// A bare Shift press is let through untouched, though it has already
						// cleared altKeyPending above.
						case Keys.ShiftKey:
							return false;

						case Keys.ControlKey:
							// Pressing Ctrl while dragging a docked toolbar re-runs the drag move
							// at once; for a floating toolbar this happens on Ctrl key-up instead.
							if ( this.toolbarBeingDragged != null && this.toolbarBeingDragged.DockedPosition != DockedPosition.Floating )
								this.OnDragToolbarMove( );
							break;

						case Keys.Menu:
							// Keys.Menu is the Alt key. With no Shift or Ctrl held and no popup
							// open, Alt only marks itself pending, and the matching key-up toggles
							// focus to the first menu item. With a popup open, Alt closes all
							// popups and clears the active tool and toolbar capture.
							if ( this.IsFormActive && ( Control.ModifierKeys & ( Keys.Shift | Keys.Control ) ) == 0 )
							{
								if ( this.CurrentPopupControl != null )
								{
									this.PopupManager.CloseAllPopups( );
									this.ActiveTool = null;
									this.ToolbarWithCapture = null;
								}
								else
								{
									this.altKeyPending = true;
								}
							}
							break;

						case Keys.Escape:
							// Escape, navigation keys and function keys return their handler's
							// decision on eating the message instead of reaching the break.
							return this.ProcessEscapeKey( true );

						case Keys.Tab:
						case Keys.Return:
						case Keys.Left:
						case Keys.Up:
						case Keys.Right:
						case Keys.Down:
							return this.ProcessNavigationKey( keyCode, true );

						case Keys.Back:
						case Keys.F1:
						case Keys.F2:
						case Keys.F3:
						case Keys.F4:
						case Keys.F5:
						case Keys.F6:
						case Keys.F7:
						case Keys.F8:
						case Keys.F9:
						case Keys.F10:
						case Keys.F11:
						case Keys.F12:
							return this.ProcessFunctionKeyDown( msg.WParam, altWasPending );

						default:
							// Every other key, including letters that may be mnemonics, goes
							// through character processing.
							return this.ProcessCharacterKeyDown( msg.WParam, altWasPending );
					}

					// Reached only by Ctrl and Alt key-downs, which are never eaten.
					break;
				}

				// WM_KEYUP, WM_SYSKEYUP
				case 0x101:
				case 0x105:
				{
					// While the flag is set, the next F10 key-up is eaten once and the flag
					// cleared. The flag is set by a Shift+F10 or unmodified Apps key-down and
					// cleared by any mouse press.
					if ( this.contextMenuShiftF10KeyPending && (int)msg.WParam == (int)Keys.F10 )
					{
						this.contextMenuShiftF10KeyPending = false;
						return true;
					}

					// An Alt key-up with no other key-down since Alt's own key-down toggles
					// first-menu focus; any other key-up still clears the pending state.
					if ( this.altKeyPending )
					{
						this.altKeyPending = false;

						if ( (int)msg.WParam == (int)Keys.Menu )
							return this.ToggleFirstMenuItemFocus( );
					}

					if ( (int)msg.WParam == (int)Keys.ControlKey && 
						this.toolbarBeingDragged != null && 
						this.toolbarBeingDragged.DockedPosition == DockedPosition.Floating )
						this.OnDragToolbarMove( );

					break;
				}
			}

			return false;
		}

		/// <summary>
		/// Processes the key down of the backspace and function keys. Returns true if the message should be eaten.
		/// </summary>
		private bool ProcessFunctionKeyDown( IntPtr wParam, bool altWasPending )
		{
			// Nothing is handled while the owning form is inactive. Lookup order is the manager's
			// tools, then merged tools, then system menu tools; the first match wins.
			if ( ! this.IsFormActive )
				return false;

			int keyCode = (int)wParam;
			Keys modifierKeys = Control.ModifierKeys;

			ToolBase tool = this.Tools.GetToolWithShortcut( keyCode, modifierKeys );

			if ( tool == null && this.mergedTools != null )
				tool = this.mergedTools.GetToolWithShortcut( keyCode, modifierKeys );

			if ( tool == null )
			{
				SystemMenuTool systemMenu = this.SystemMenu;

				if ( systemMenu != null )
					tool = systemMenu.Tools.GetToolWithShortcut( keyCode, modifierKeys );
			}

			if ( this.PerformToolShortcut( tool ) )
				return true;

			// Plain F10 toggles first-menu focus like a lone Alt, but not right after a pending
			// Alt.
			if ( ! altWasPending && modifierKeys == Keys.None && keyCode == (int)Keys.F10 )
				return this.ToggleFirstMenuItemFocus( );

			// Shift+F10 arms the flag so the following F10 key-up is eaten, then falls through to
			// the general eat decision.
			if ( ! altWasPending && modifierKeys == Keys.Shift && keyCode == (int)Keys.F10 )
				this.contextMenuShiftF10KeyPending = true;

			return this.ShouldKeyMessageBeEaten( );
		}

		/// <summary>
		/// Processes the key down of all other keys, including mnemonics. Returns true if the message should be eaten.
		/// </summary>
		private bool ProcessCharacterKeyDown( IntPtr wParam, bool altWasPending )
		{
			if ( ! this.IsFormActive )
				return false;

			// Mnemonics are tried first, only while a toolbar has capture or a popup is open and
			// no tool is being edited, so typing in an editing tool does not fire mnemonics. A key
			// with no ASCII equivalent gives '\0' and is skipped.
			if ( ( this.ToolbarWithCapture != null || this.CurrentPopupControl != null ) && this.ToolBeingEdited == null )
			{
				char mnemonic = NativeWindowMethods.VKeyToAscii( wParam );

				if ( mnemonic != '\0' && this.ProcessMnemonic( mnemonic ) )
					return true;
			}

			int keyCode = (int)wParam;
			Keys modifierKeys = Control.ModifierKeys;

			ToolBase tool = null;
			SystemMenuTool systemMenu = this.SystemMenu;

			// Here the system menu is searched before the manager's own and merged tools, the
			// reverse of the function-key order, so a system menu shortcut takes priority for
			// these keys.
			if ( systemMenu != null )
				tool = systemMenu.Tools.GetToolWithShortcut( keyCode, modifierKeys );

			if ( tool == null )
				tool = this.Tools.GetToolWithShortcut( keyCode, modifierKeys );

			if ( tool == null && this.mergedTools != null )
				tool = this.mergedTools.GetToolWithShortcut( keyCode, modifierKeys );

			if ( this.PerformToolShortcut( tool ) )
				return true;

			// After a pending Alt, a key that matched no shortcut is never eaten here.
			if ( altWasPending )
				return false;

			if ( modifierKeys == Keys.Shift && keyCode == (int)Keys.F10 )
			{
				this.contextMenuShiftF10KeyPending = true;
				return false;
			}

			// The unmodified Apps key arms the same flag as Shift+F10 and is passed through.
			if ( modifierKeys == Keys.None && keyCode == (int)Keys.Apps )
			{
				this.contextMenuShiftF10KeyPending = true;
				return false;
			}

			return this.ShouldKeyMessageBeEaten( );
		}

		/// <summary>
		/// Invokes the shortcut of the specified tool unless the event is cancelled. Returns true if the shortcut was processed.
		/// </summary>
		private bool PerformToolShortcut( ToolBase tool )
		{
			// No shortcut fires while any popup is open. Handlers of BeforeShortcutKeyProcessed
			// can cancel, in which case false is returned and the caller goes on with its own
			// checks.
			if ( tool == null || this.PopupControls.Count != 0 )
				return false;

			BeforeShortcutKeyProcessedEventArgs e = new BeforeShortcutKeyProcessedEventArgs( tool );
			this.FireEvent( ToolbarEventIds.BeforeShortcutKeyProcessed, e );

			if ( e.Cancel )
				return false;

			tool.OnShortcutKeyPressed( );
			return true;
		}

		#endregion IMessageFilter Members

		#region IPersistComponentSettings Members

		/// <summary>
		/// Loads the settings from the application settings.
		/// </summary>
		public void LoadComponentSettings()
		{
			// Each format tries its own stored data first and falls back to the other; any other
			// saveSettingsFormat value loads nothing.
			switch ( this.saveSettingsFormat )
			{
				case SaveSettingsFormat.BinaryFile:
					// fall back to the xml format if the binary data could not be loaded
					if ( ! this.LoadSettingsFromBinaryData( ) )
						this.LoadSettingsFromXmlData( );
					break;
				case SaveSettingsFormat.XmlFile:
					// fall back to the binary format if the xml data could not be loaded
					if ( ! this.LoadSettingsFromXmlData( ) )
						this.LoadSettingsFromBinaryData( );
					break;
			}
		}

		private bool LoadSettingsFromBinaryData( )
		{
			byte[] buffer = this.Settings.BinaryData;

			// Null or empty stored data returns false without touching the layout, which lets the
			// caller try the other format.
			if ( buffer != null && buffer.Length != 0 )
			{
				using ( MemoryStream ms = new MemoryStream( ) )
				{
					// The bytes are copied into a stream and rewound so LoadFromBinary reads from
					// the start.
					ms.Write( buffer, 0, buffer.Length );
					ms.Position = 0;

					try
					{
						// True is returned only when the load completes without throwing.
						this.LoadFromBinary( ms );
						return true;
					}
					catch
					{
						// ignore exceptions so that the other format can be attempted
					}
				}
			}

			return false;
		}

		private bool LoadSettingsFromXmlData( )
		{
			string xmlString = this.Settings.XmlData;

			if ( xmlString != null && xmlString.Length != 0 )
			{
				using ( MemoryStream stm = new MemoryStream( ) )
				{
					// The writer is not disposed, since disposing a StreamWriter closes the
					// underlying stream before it can be read; Flush pushes the text into the
					// stream before it is rewound.
					StreamWriter writer = new StreamWriter( stm );
					writer.Write( xmlString );
					writer.Flush( );

					stm.Position = 0;

					try
					{
						this.LoadFromXml( stm );
						return true;
					}
					catch
					{
						// ignore exceptions so that the other format can be attempted
					}
				}
			}

			return false;
		}

		/// <summary>
		/// Resets the application settings.
		/// </summary>
		public void ResetComponentSettings()
		{
			// Only the stored settings are reset; this method does not reload the toolbar layout.
			this.Settings.Reset();
		}

		/// <summary>
		/// Saves the settings into the application settings.
		/// </summary>
		public void SaveComponentSettings()
		{
			// The layout is serialized into memory, rewound, and stored in the Settings property
			// matching the format before Settings.Save persists it; a format other than binary or
			// XML saves nothing.
			using ( MemoryStream ms = new MemoryStream( ) )
			{
				switch ( this.saveSettingsFormat )
				{
					case SaveSettingsFormat.BinaryFile:
					{
						this.SaveAsBinary( ms, true );
						ms.Position = 0;
						byte[] buffer = new byte[ ms.Length ];
						// One Read fills the whole buffer, because a MemoryStream returns every
						// requested byte that lies before its end.
						ms.Read( buffer, 0, (int)ms.Length );

						this.Settings.BinaryData = buffer;
						this.Settings.Save( );
						break;
					}
					case SaveSettingsFormat.XmlFile:
					{
						this.SaveAsXml( ms, true );
						ms.Position = 0;
						// ReadToEnd turns the rewound XML bytes back into the string stored in
						// XmlData.
						StreamReader reader = new StreamReader( ms );

						this.Settings.XmlData = reader.ReadToEnd( );
						this.Settings.Save( );
						break;
					}
				}
			}
		}

		#endregion IPersistComponentSettings Members

		#region SaveSettings

		/// <summary>
		/// Returns or sets a value indicating whether the toolbar commands should be saved within the application user settings file when the form closes.
		/// </summary>
		[DefaultValue( false )]
		[LocalizedCategory( "LC_Serialization" )]
		[LocalizedDescription( "LD_UltraToolbarsManager_P_SaveSettings" )]
		public bool SaveSettings
		{
			get { return this.saveSettings; }
			set { this.saveSettings = value; }
		}

		#endregion //SaveSettings

		#region SettingsKey

		/// <summary>
		/// Returns or sets the settings key name.
		/// </summary>
		[LocalizedCategory( "LC_Serialization" )]
		[LocalizedDescription( "LD_UltraToolbarsManager_P_SettingsKey" )]
		public string SettingsKey
		{
			get { return this.settingsKey; }
			set { this.settingsKey = value; }
		}
		#endregion //SettingsKey

		#region MouseHookEventArgs

		/// <summary>
		/// Holds information about a mouse hook event.
		/// </summary>
		internal sealed class MouseHookEventArgs : EventArgs
		{
			private int hookCode;
			private int messageId;
			private Point point;
			private IntPtr hwnd;
			private int hitTestCode;
			/// <summary>
			/// The only mutable field, changed by handlers through EatMessage; every other value is
			/// fixed by the constructor.
			/// </summary>
			private bool eatMessage;

			public MouseHookEventArgs(int hookCode, int messageId, Point point, IntPtr hwnd, int hitTestCode)
			{
				this.hookCode = hookCode;
				this.messageId = messageId;
				this.point = point;
				this.hwnd = hwnd;
				this.hitTestCode = hitTestCode;
			}

			/// <summary>
			/// Returns the hook code.
			/// </summary>
			public int HookCode
			{
				get { return this.hookCode; }
			}

			/// <summary>
			/// Returns the message id.
			/// </summary>
			public int MessageId
			{
				get { return this.messageId; }
			}

			/// <summary>
			/// Handle of the window
			/// </summary>
			public IntPtr Hwnd
			{
				get { return this.hwnd; }
			}

			/// <summary>
			/// Returns the screen point.
			/// </summary>
			public Point Point
			{
				get { return this.point; }
			}

			/// <summary>
			/// Returns the hit test result.
			/// </summary>
			public int HitTestCode
			{
				get { return this.hitTestCode; }
			}

			/// <summary>
			/// Determines whether the message will be eaten. The default is false.
			/// </summary>
			public bool EatMessage
			{
				get { return this.eatMessage; }
				set { this.eatMessage = value; }
			}
		}

		#endregion MouseHookEventArgs

		#region EditorOwner

		/// <summary>
		/// Embeddable editor owner for the tools of the toolbars manager.
		/// </summary>
		private class EditorOwner : EmbeddableEditorOwnerBase
		{
			/// <summary>
			/// Back-reference for manager-wide state such as Customizing, ActiveTool and the dock
			/// areas. Each override casts ownerContext to ToolBase and, for settings of one tool
			/// type, inspects UnderlyingTool; when the context is not a tool or the type does not
			/// match, it mostly defers to the base owner.
			/// </summary>
			private UltraToolbarsManager toolbarsManager;

			internal EditorOwner( UltraToolbarsManager toolbarsManager )
			{
				this.toolbarsManager = toolbarsManager;
			}

			public override void AccessibilityNotifyClients( object ownerContext, AccessibleEvents eventId )
			{
				this.toolbarsManager.NotifyAccessibilityClients( eventId );
			}

			public override bool DesignMode
			{
				get { return this.toolbarsManager.DesignMode; }
			}

			public override DefaultableBoolean DrawAsActive( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
				{
					// Only the manager's ActiveTool draws as active; every other tool gets an
					// explicit False rather than a default.
					if ( tool == this.toolbarsManager.ActiveTool )
						return DefaultableBoolean.True;

					return DefaultableBoolean.False;
				}

				return base.DrawAsActive( ownerContext );
			}

			public override bool EnterEditModeOnClick( object ownerContext )
			{
				// Clicks never enter edit mode through the editor itself; OnEditorMouseDown below
				// enters edit mode explicitly.
				return false;
			}

			public override bool GetAutoEdit( object ownerContext )
			{
				// Auto-edit is off during customization; otherwise a combo box tool's AutoComplete
				// decides.
				if ( this.toolbarsManager.Customizing )
					return false;

				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
				{
					ComboBoxTool comboBoxTool = tool.UnderlyingTool as ComboBoxTool;

					if ( comboBoxTool != null )
						return comboBoxTool.AutoComplete;
				}

				return base.GetAutoEdit( ownerContext );
			}

			public override CharacterCasing GetCharacterCasing( object ownerContext )
			{
				TextBoxTool textBoxTool = null;

				if ( ownerContext is ToolBase )
					textBoxTool = ( (ToolBase)ownerContext ).UnderlyingTool as TextBoxTool;

				if ( textBoxTool != null )
					return textBoxTool.CharacterCasing;

				return base.GetCharacterCasing( ownerContext );
			}

			public override ComponentRole GetComponentRole( object ownerContext )
			{
				return this.toolbarsManager.ComponentRole;
			}

			public override Control GetControl( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
				{
					UIElement element = null;

					// The hosting control depends on the owner: the toolbar element for toolbar
					// tools, the popup menu item element for menu tools, or the first dock area's
					// control element for tools owned directly by the manager. When no element is
					// found the code falls through to dockAreas[0], which may itself be null; a
					// tool matching no owner case gets null.
					if ( tool.OwnerIsToolbarInternal )
						element = this.toolbarsManager.GetUIElement( typeof( ToolbarUIElement ), tool.OwningToolbarInternal );
					else if ( tool.OwnerIsMenuInternal )
						element = this.toolbarsManager.GetUIElement( typeof( PopupMenuItemUIElement ), tool );
					else if ( tool.OwnerIsToolbarsManager && this.toolbarsManager.dockAreas[ 0 ] != null )
						element = this.toolbarsManager.dockAreas[ 0 ].ControlElement;
					else
						return null;

					if ( element != null )
						return element.Control;
				}

				return this.toolbarsManager.dockAreas[ 0 ];
			}

			public override Type GetDataType( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
					return tool.EditType;

				return base.GetDataType( ownerContext );
			}

			public override EmbeddableElementDisplayStyle GetDisplayStyle( object ownerContext )
			{
				// Styles with no matching editor display style fall back to Standard.
				ToolbarStyle style = this.toolbarsManager.StyleResolved;

				if ( style == ToolbarStyle.OfficeXP )
					return EmbeddableElementDisplayStyle.OfficeXP;

				if ( style == ToolbarStyle.Office2003 )
					return EmbeddableElementDisplayStyle.Office2003;

				if ( style == ToolbarStyle.VisualStudio2005 )
					return EmbeddableElementDisplayStyle.VisualStudio2005;

				return EmbeddableElementDisplayStyle.Standard;
			}

			public override EmbeddableEditorBase GetEditor( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
					return tool.Editor;

				return null;
			}

			public override object GetEditorContext( object ownerContext )
			{
				EditorToolBase editorTool = null;

				if ( ownerContext is ToolBase )
					editorTool = ( (ToolBase)ownerContext ).UnderlyingTool as EditorToolBase;

				if ( editorTool != null )
					return editorTool.EditorContext;

				return null;
			}

			public override EmbeddableUIElementBase GetEditorElement( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
				{
					UIElement element = tool.UIElement;

					if ( element != null )
						return element.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
				}

				return null;
			}

			public override void GetFormatInfo( object ownerContext, out string format, out IFormatProvider provider )
			{
				// Tools supply no format of their own, so the base owner's answer is what is
				// returned.
				format = string.Empty;
				provider = null;

				base.GetFormatInfo( ownerContext, out format, out provider );
			}

			public override ImageList GetImageList( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				// A non-tool context, or a tool with no UnderlyingTool, uses the manager's
				// resolved toolbar image list.
				if ( tool == null || tool.UnderlyingTool == null )
					return this.toolbarsManager.ImageListToolbarResolved;

				return tool.UnderlyingTool.ImageList;
			}

			public override Color GetImageTransparentColor( object ownerContext )
			{
				if ( this.toolbarsManager != null )
					return this.toolbarsManager.ImageTransparentColorResolved;

				return base.GetImageTransparentColor( ownerContext );
			}

			public override bool GetMaskInfo( object ownerContext, out string mask, out MaskMode dataMode, out MaskMode displayMode, out MaskMode clipMode )
			{
				ToolBase tool = ownerContext as ToolBase;
				MaskedEditToolBase maskedEditTool = tool == null ? null : tool.UnderlyingTool as MaskedEditToolBase;

				if ( maskedEditTool != null )
				{
					mask = maskedEditTool.MaskInputResolved;
					// Data always goes to the editor in raw mode, while display and clip modes
					// come from the tool.
					dataMode = MaskMode.Raw;
					displayMode = maskedEditTool.MaskDisplayMode;
					clipMode = maskedEditTool.MaskClipMode;
					return true;
				}

				return base.GetMaskInfo( ownerContext, out mask, out dataMode, out displayMode, out clipMode );
			}

			public override bool GetMaxLength( object ownerContext, out int maxLength )
			{
				TextBoxTool textBoxTool = null;

				if ( ownerContext is ToolBase )
					textBoxTool = ( (ToolBase)ownerContext ).UnderlyingTool as TextBoxTool;

				if ( textBoxTool != null )
				{
					maxLength = textBoxTool.MaxLength;
					// The length is always written out, but true is returned only when it is
					// positive; a MaxLength of 0 yields false.
					return maxLength > 0;
				}

				return base.GetMaxLength( ownerContext, out maxLength );
			}

			public override bool GetPasswordChar( object ownerContext, out char passwordChar )
			{
				TextBoxTool textBoxTool = null;

				if ( ownerContext is ToolBase )
					textBoxTool = ( (ToolBase)ownerContext ).UnderlyingTool as TextBoxTool;

				if ( textBoxTool != null )
				{
					string password = textBoxTool.PasswordChar;

					// Only the first character of the PasswordChar string is used, so "**" gives
					// '*'; a null or empty string defers to the base owner.
					if ( password != null && password.Length > 0 )
					{
						passwordChar = password[ 0 ];
						return true;
					}
				}

				return base.GetPasswordChar( ownerContext, out passwordChar );
			}

			public override bool GetPromptChar( object ownerContext, out char promptChar )
			{
				ToolBase tool = ownerContext as ToolBase;
				MaskedEditToolBase maskedEditTool = tool == null ? null : tool.UnderlyingTool as MaskedEditToolBase;

				if ( maskedEditTool != null )
				{
					promptChar = maskedEditTool.PromptChar;
					return true;
				}

				return base.GetPromptChar( ownerContext, out promptChar );
			}

			public override bool GetSizeOfImages( object ownerContext, out Size sizeOfImages )
			{
				ToolBase tool = ownerContext as ToolBase;

				// Tools owned by a toolbar use the toolbar image size and all others the menu
				// size; a non-tool context gets Size.Empty yet still returns true.
				if ( tool != null )
					sizeOfImages = tool.OwnerIsToolbarInternal ? tool.ImageSizeToolbarResolved : tool.ImageSizeMenuResolved;
				else
					sizeOfImages = Size.Empty;

				return true;
			}

			public override TextRenderingMode GetTextRenderingMode( object ownerContext )
			{
				return this.toolbarsManager.TextRenderingMode;
			}

			public override object GetValue( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool == null )
					return null;

				object value = tool.EditValue;

				// With no edit value, a combo box falls back to its Text and a tool whose exact
				// type is TextBoxTool (not a subclass) to an empty string; other tools keep null.
				if ( value == null && tool.UnderlyingTool != null )
				{
					if ( tool.UnderlyingTool is ComboBoxTool )
					{
						ComboBoxTool comboBoxTool = tool.UnderlyingTool as ComboBoxTool;
						value = comboBoxTool.Text;
					}
					else if ( tool.UnderlyingTool.GetType( ) == typeof( TextBoxTool ) )
					{
						value = string.Empty;
					}
				}

				return value;
			}

			public override IValueList GetValueList( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null && tool.UnderlyingTool is ComboBoxTool )
					return ( (ComboBoxTool)tool.UnderlyingTool ).ValueList;

				return base.GetValueList( ownerContext );
			}

			public override bool IsEnabled( object ownerContext )
			{
				if ( this.toolbarsManager.Customizing )
					return false;

				ToolBase tool = ownerContext as ToolBase;

				// Everything is disabled during customization; a tool is enabled only when both
				// the manager and the tool resolve as enabled.
				if ( tool != null )
					return this.toolbarsManager.Enabled && tool.EnabledResolved;

				return this.toolbarsManager.Enabled;
			}

			public override bool IsHotTrackingEnabled( object ownerContext )
			{
				if ( this.toolbarsManager.Customizing )
					return false;

				ToolBase tool = ownerContext as ToolBase;

				// While a toolbar has capture, only tools on that toolbar hot-track; while a tool
				// is being edited, only that tool does.
				if ( this.toolbarsManager.ToolbarWithCapture != null )
				{
					if ( tool == null || 
						! tool.OwnerIsToolbarInternal || 
						tool.OwningToolbarInternal != this.toolbarsManager.ToolbarWithCapture )
						return false;
				}

				if ( this.toolbarsManager.ToolBeingEdited != null && this.toolbarsManager.ToolBeingEdited != tool )
					return false;

				return true;
			}

			public override bool IsKeyMapped( Keys keyData, EmbeddableUIElementBase element )
			{
				// Escape is reported as mapped whatever the element; other keys go to the base
				// owner.
				if ( keyData == Keys.Escape )
					return true;

				return base.IsKeyMapped( keyData, element );
			}

			public override bool IsNullable( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
					return tool.IsEditValueNullable;

				return base.IsNullable( ownerContext );
			}

			public override bool IsReadOnly( object ownerContext )
			{
				TextEditorToolBase textEditorTool = null;

				if ( ownerContext is ToolBase )
					textEditorTool = ( (ToolBase)ownerContext ).UnderlyingTool as TextEditorToolBase;

				if ( textEditorTool != null )
					return textEditorTool.Locked;

				return base.IsReadOnly( ownerContext );
			}

			public override bool IsVertical( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
					return tool.IsVertical;

				return base.IsVertical( ownerContext );
			}

			public override bool MustSelectFromList( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null && tool.UnderlyingTool is ComboBoxTool )
				{
					ComboBoxTool comboBoxTool = tool.UnderlyingTool as ComboBoxTool;

					// DropDownList style forces selection from the list; other styles defer to the
					// base owner rather than returning false.
					if ( comboBoxTool != null && comboBoxTool.DropDownStyle == DropDownStyle.DropDownList )
						return true;
				}

				return base.MustSelectFromList( ownerContext );
			}

			public override void OnEditorDoubleClick( EmbeddableUIElementBase embeddableElem, EmbeddableClickEventArgs e )
			{
				// Here the context itself, not its UnderlyingTool, must be an editor tool;
				// ToolDoubleClick fires only when it allows that and never while customizing.
				ToolBase tool = embeddableElem.OwnerContext as ToolBase;
				EditorToolBase editorTool = tool as EditorToolBase;

				if ( editorTool != null && editorTool.CanRaiseToolDoubleClick && ! this.toolbarsManager.Customizing )
					this.toolbarsManager.FireEvent( ToolbarEventIds.ToolDoubleClick, new ToolEventArgs( tool ) );
			}

			public override void OnEditorMouseDown( EmbeddableUIElementBase embeddableElem, EmbeddableMouseDownEventArgs e )
			{
				object ownerContext = embeddableElem.OwnerContext;

				// Let the parent embeddable element process the mouse down when this
				// element is nested within another embeddable element.
				//
				if ( e.ElementType == EmbeddableClickEventArgs.EmbeddableElementType.Text && 
					embeddableElem.Parent != null && 
					embeddableElem.Parent.GetAncestor( typeof( EmbeddableUIElementBase ) ) != null )
				{
					e.NotifyParentElement = true;
					e.EatMessage = false;
					return;
				}

				// Drop-down button presses are always eaten and never enter edit mode here.
				if ( e.ElementType == EmbeddableClickEventArgs.EmbeddableElementType.DropDownButton )
				{
					e.EatMessage = true;
					return;
				}

				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
				{
					// A left click enters edit mode when the tool allows it; once in edit mode the
					// click is eaten and kept from the parent. Otherwise it passes on to the
					// parent element. A context that is not a tool leaves e unchanged.
					if ( e.MouseArgs.Button == MouseButtons.Left && tool.CanEnterEditMode && ! tool.IsToolInEditMode )
						tool.EnterEditMode( EnterEditModeSource.ClickOnEditor, false, true );

					if ( tool.IsToolInEditMode )
					{
						e.EatMessage = true;
						e.NotifyParentElement = false;
						return;
					}

					e.EatMessage = false;
					e.NotifyParentElement = true;
				}
			}

			public override bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea )
			{
				ToolBase tool = ownerContext as ToolBase;

				// Tool-specific appearance is tried first; the base owner resolves only when the
				// tool reports it did not handle the request.
				if ( tool != null && tool.ResolveEditorAppearance( ref appearance, ref requestedProps, area, hotTracking, customArea ) )
					return true;

				return base.ResolveAppearance( ownerContext, ref appearance, ref requestedProps, area, hotTracking, customArea );
			}

			public override void SetEditorContext( object ownerContext, object editorContext )
			{
				EditorToolBase editorTool = null;

				if ( ownerContext is ToolBase )
					editorTool = ( (ToolBase)ownerContext ).UnderlyingTool as EditorToolBase;

				if ( editorTool != null )
					editorTool.EditorContext = editorContext;
			}

			public override bool ShouldDrawFocus( object ownerContext )
			{
				// Focus rectangles are never drawn for tool editors.
				return false;
			}

			public override bool ShowHotkeyPrefix( object ownerContext )
			{
				ToolBase tool = ownerContext as ToolBase;

				if ( tool != null )
					return tool.HotkeyPrefix == System.Drawing.Text.HotkeyPrefix.Show;

				return base.ShowHotkeyPrefix( ownerContext );
			}

			public override void OnLeaveEditor( EmbeddableEditorBase editor )
			{
				// Leaving any editor forces the manager out of edit mode, whichever tool was being
				// edited.
				this.toolbarsManager.ForceExitEditMode( );
			}
		}

		#endregion EditorOwner
	}
	#endregion //UltraToolbarsManager class
}
