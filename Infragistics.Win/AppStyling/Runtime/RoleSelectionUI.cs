/*
 * Shows a balloon tooltip that lists the styling roles under the mouse pointer, and lets the user
 * pick one of them with a key press. While Enabled is true, one application-wide message filter
 * watches keyboard and mouse messages. Mouse moves and wheel turns are debounced through a short
 * timer and then resolved to a component role plus the role-bearing UI elements under the pointer.
 * Building the tooltip text also fills a key table that maps C, F and digit keys to actions or
 * role names; a later key-down is looked up there and raises RoleSelected on the control's thread.
 * Handlers of the static QueryComponentRole and QueryDisplayRoleUI events supply roles and decide
 * whether the UI appears, and their answers are cached per control through weak references.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolTip;
using Infragistics.Win.FormattedLinkLabel;

namespace Infragistics.Win.AppStyling.Runtime
{
	/// <summary>
	/// RoleSelectionUI manages the display of a tooltip when the user is pointing at an element
	/// that implements <see cref="UIRole"/>.  This tooltip gives the user a visual cue and easy mechanism
	/// to use Component Role Filtering to define specialized Component Roles that can be styled by 
	/// <see cref="StyleSet"/>s.
	/// </summary>
	public class RoleSelectionUI
	{
		/// <summary>
		/// Singleton message filter that holds all runtime state for the role tooltip: the pending
		/// mouse message, the tooltip itself, the key table and the caches that skip rebuilding
		/// when nothing under the pointer has changed.
		/// </summary>
		private class RoleMessageFilter : IMessageFilter
		{
			#region Private members

			/// <summary>
			/// Standard Win32 message numbers (0x020A, 0x0104, 0x02A3) used by PreFilterMessage
			/// alongside the literal WM_KEYDOWN and WM_MOUSEMOVE values.
			/// </summary>
			private const int WM_MOUSEWHEEL = 522;
			private const int WM_SYSKEYDOWN = 260;
			private const int WM_MOUSELEAVE = 675;
			/// <summary>
			/// Debounce interval in milliseconds; a mouse message is handled only after no newer
			/// one has arrived for this long.
			/// </summary>
			private const int MouseMessageDelay = 50;
			private static RoleMessageFilter instance = null;

			private ToolTip tooltip;
			private bool enabled;
			/// <summary>
			/// Screen rectangle and element type of the last tooltip build; with lastElementList
			/// they let ProcessMouseOverElement return early while the pointer stays over the same
			/// elements.
			/// </summary>
			private Rectangle lastScreenRect = Rectangle.Empty;
			private Type lastElementType = null;
			/// <summary>
			/// Maps a Keys value either to a role name string (digit keys) or to a
			/// RoleSelectionAction (C and F); rebuilt each time the tooltip text is built and
			/// emptied by ClearRoleCache.
			/// </summary>
			private Hashtable roleKeyTable;
			private System.Text.StringBuilder toolTipBuilder;
			private string lastComponentRoleName;
			/// <summary>
			/// Two lists swapped after each build, so the previous hit list survives for comparison
			/// without allocating a new list per mouse move.
			/// </summary>
			private ArrayList lastElementList;
			private ArrayList tempElementList;
			/// <summary>
			/// Result of the last QueryDisplayRoleUI call, cached for the control and role held by
			/// lastSelectionControl and lastSelectionComponentRole.
			/// </summary>
			private ComponentRoleFilterState lastSelectionFilterState;
			private bool lastSelectionDisplayUI;
			private WeakReference lastSelectionControl;
			private WeakReference lastSelectionComponentRole;
			private WeakReference lastQueryComponentRole;
			private WeakReference lastComponentRoleControl;
			/// <summary>
			/// Set while the tooltip is being disposed or recreated during a build, so
			/// ClearRoleCache, called from DisposeToolTip, does not wipe the key table that was
			/// just filled.
			/// </summary>
			private bool preventRoleCacheClear;
			private FormattedLinkEditor linkEditor;
			/// <summary>
			/// Formatted text for the current tooltip; RoleSelectionEditorOwner.GetValue hands it
			/// to linkEditor for rendering.
			/// </summary>
			private string linkToolTipText;
			private RoleSelectionEditorOwner editorOwner;
			
			private static readonly Color ToolTipTextForeColor = Color.FromArgb( 51, 51, 51 ); // #333333
			private static readonly Color ToolTipTextForeColorFiltered = Color.FromArgb( 145, 145, 145 ); // #919191
			private static readonly Color ToolTipTitleForeColor = Color.FromArgb( 21, 28, 85 );

			private Timer timer;
			/// <summary>
			/// Last mouse message and its control, stored by DelayProcessMouseMessage and consumed
			/// by OnMouseMessageTick once the timer fires.
			/// </summary>
			private Message lastMouseMessage;
			private WeakReference lastMouseControlRef;

			/// <summary>
			/// Lets ProcessMouseMessage re-invoke itself through Control.Invoke on the control's
			/// own thread.
			/// </summary>
			private delegate bool MessageCallback( Control control, Message msg );

			private RoleMessageFilter()
			{
				this.roleKeyTable = new Hashtable();
				this.toolTipBuilder = new System.Text.StringBuilder();
				this.tempElementList = new ArrayList();
				this.lastElementList = new ArrayList();
			}

			internal static RoleMessageFilter Instance
			{
				// Lazily creates the single instance under a lock on the type, so concurrent first
				// calls share one filter.
				get
				{
					lock ( typeof( RoleMessageFilter ) )
					{
						if ( null == RoleMessageFilter.instance )
							RoleMessageFilter.instance = new RoleMessageFilter();

						return RoleMessageFilter.instance;
					}
				}
			}

			internal bool Enabled
			{
				get
				{
					return this.enabled;
				}
				set
				{
					// Work is done only on a real change, so enabling twice does not register the
					// filter twice or leak an editor.
					if ( this.Enabled != value )
					{
						this.enabled = value;

						if ( value )
						{
							//  create editor/ editor owner for tooltips
							this.linkEditor = new FormattedLinkEditor( );
							// The editor and owner are created before the filter is registered, so
							// the first message already finds them in place.
							this.linkEditor.TreatValueAs = TreatValueAs.FormattedText;
							this.editorOwner = new RoleSelectionEditorOwner( this );

							Utilities.AddPreFilterMessageFilter( this );
						}
						else
						{
							// Unregistering first stops new messages arriving while the timer,
							// tooltip and editor are torn down.
							Utilities.RemovePreFilterMessageFilter( this );

							//  cancel any pending delayed mouse processing
							this.StopMouseTimer( );
							this.lastMouseControlRef = null;

							//  dispose of tool tip
							this.DisposeToolTip( );

							if ( null != this.linkEditor )
							{
								this.linkEditor.Dispose();
								this.linkEditor = null;
							}

							//  release updater refs
							this.editorOwner = null;
						}
					}
				}
			}

		
			/// <summary>
			/// Sign-extends the low 16 bits of lParam into the x coordinate: shifting left 16 then
			/// arithmetically right 16 turns a low word of 0xFFFE into -2, which matters for screen
			/// points left of the primary monitor.
			/// </summary>
			private static int GET_X_LPARAM( int x ) { return ((int)x << 16) >> 16; }
			/// <summary>
			/// The arithmetic right shift gives the signed high word; for lParam 0x00C80064 this
			/// yields y = 200, and GET_X_LPARAM yields x = 100.
			/// </summary>
			private static int GET_Y_LPARAM( int y ) { return y >> 16; }

			/// <summary>
			/// Forgets the last hit rectangle, element type, key table and component name, so the
			/// next mouse message rebuilds the tooltip and any key pressed before then selects
			/// nothing.
			/// </summary>
			private void ClearRoleCache()
			{
				if ( this.preventRoleCacheClear )
					return;

				//  this method resets data in the cache.
				//
				this.lastScreenRect = Rectangle.Empty;
				this.lastElementType = null;

				this.roleKeyTable.Clear();
				this.lastComponentRoleName = null;
			}

			/// <summary>
			/// Drops the weak-reference caches, so the next query raises QueryComponentRole and
			/// QueryDisplayRoleUI again.
			/// </summary>
			private void ClearControlReferences()
			{
				this.lastSelectionControl = null;
				this.lastSelectionComponentRole = null;
				this.lastQueryComponentRole = null;
				this.lastComponentRoleControl = null;
			}

			/// <summary>
			/// Creates the balloon tooltip on owningControl and stores it in the tooltip field as
			/// well as returning it; AutoPopDelay 0 keeps it up until hidden, and the appearance
			/// callback supplies its colors and font.
			/// </summary>
			private ToolTip CreateToolTip( Control owningControl )
			{
				//  create and configure tooltip for information display 
				this.tooltip = new ToolTip( owningControl );
				this.tooltip.DisplayStyle = ToolTipDisplayStyle.BalloonTip;
				this.tooltip.AutoPopDelay = 0;	//  display until mouse leaves
				this.tooltip.BottomMargin = this.tooltip.TopMargin = this.tooltip.LeftMargin = this.tooltip.RightMargin = 6;
				this.tooltip.UseAppStyling = false;
				// One tab stop 25 units in lets the key column and the role name line up in each
				// row of the formatted text.
				this.tooltip.StringFormat.SetTabStops( 0, new float[] { 25 } );
				this.tooltip.AppearanceResolutionCallback = new ResolveToolTipAppearanceCallback( this.ResolveToolTipAppearance );

				// The tooltip is torn down when its owning control is disposed; DisposeToolTip
				// detaches this handler again.
				owningControl.Disposed += new EventHandler(this.OnToolTipControlDisposed);

				return this.tooltip;
			}

			/// <summary>
			/// Marshals to the tooltip control's thread when needed. It clears the field before
			/// disposing, so code reached during disposal sees no tooltip, and it also resets the
			/// role cache unless preventRoleCacheClear is set.
			/// </summary>
			private void DisposeToolTip()
			{
				if ( null != this.tooltip )
				{
					//  Jump to proper thread if required
					if ( null != this.tooltip.Control && this.tooltip.Control.InvokeRequired )
					{
						this.tooltip.Control.Invoke( new MethodInvoker( this.DisposeToolTip ) );
						return;
					}

					ToolTip tip = this.tooltip;
					this.tooltip = null;

					tip.OwningControl.Disposed -= new EventHandler(this.OnToolTipControlDisposed);

					this.ClearRoleCache();

					tip.Dispose();
				}
			}

			/// <summary>
			/// True only when both lists hold the very same element instances in the same order;
			/// equal-looking but different elements count as a change.
			/// </summary>
			private static bool HasSameElements( ArrayList list1, ArrayList list2 )
			{
				if ( list1.Count != list2.Count )
					return false;

				for ( int i = 0, count = list1.Count; i < count; i++ )
				{
					if ( !object.ReferenceEquals( list1[i], list2[i] ) )
						return false;
				}

				return true;
			}

			/// <summary>
			/// Hides the tooltip on its own thread, cancels any pending delayed mouse message and
			/// clears the role cache, so keys stop working once the tooltip is gone.
			/// </summary>
			private void HideToolTip()
			{
				if ( null != this.tooltip )
				{
					//  Jump to proper thread if required
					if ( null != this.tooltip.Control && this.tooltip.Control.InvokeRequired )
						this.tooltip.Control.Invoke( new MethodInvoker( this.HideToolTip ) );
					else
						this.tooltip.Hide();
				}

				// Runs even when there is no tooltip, so a queued mouse message cannot reopen it
				// after a hide.
				this.StopMouseTimer();

				//  clear refs
				this.lastMouseControlRef = null;
				this.ClearRoleCache();
			}

			/// <summary>
			/// Copies the static delegate to a local before the null check, so a handler removed on
			/// another thread between the check and the call does not cause a null call.
			/// </summary>
			private void OnRoleSelected( object sender, RoleSelectedEventArgs e )
			{
				RoleSelectedEventHandler handler = roleSelectedDelegate;
				if ( null != handler )
					handler( sender, e );
			}

			private void OnToolTipControlDisposed( object sender, System.EventArgs e )
			{
				//  release refs
				this.DisposeToolTip();
			}

			/// <summary>
			/// Looks up the key in the table built by ProcessMouseOverElement and returns true to
			/// swallow the key when it is present. A string entry means a digit key chosen for that
			/// role; any other entry is an action such as SelectComponentRole (C) or
			/// FilterByComponentRole (F).
			/// </summary>
			private bool ProcessKeyDown( IntPtr hwnd, Keys key )
			{
				//  see if this key has a tooltip assigned
				//
				if ( this.roleKeyTable.ContainsKey( key ) )
				{
					object o = this.roleKeyTable[key];
					string role;
					RoleSelectionAction action;
					if ( o is string )
					{
						role = (string)o;
						action = RoleSelectionAction.SelectRole;
					}
					else
					{
						action = (RoleSelectionAction)o;
						role = null;
					}

					//  fire event
					//
					string componentTypeName = this.lastComponentRoleName;
					// Reads the role from the QueryDisplayRoleUI cache, which
					// ProcessMouseOverElement filled for the role shown in the tooltip; it is null
					// if that role has been collected.
					ComponentRole componentRole = this.lastSelectionComponentRole != null && this.lastSelectionComponentRole.IsAlive == true ? this.lastSelectionComponentRole.Target as ComponentRole : null;
					RoleSelectedEventArgs args = new RoleSelectedEventArgs( role, componentTypeName, componentRole, action );
					
					// There are certain circumstances where the control is disposed between key down
					// and fireing the event. In these cases, we should just not fire the event.
					Control control = Control.FromHandle( hwnd );
					// The event is raised synchronously on the target control's thread with a null
					// sender. The key is still reported as handled when the control no longer
					// exists.
					if (null != control)
						control.Invoke( new RoleSelectedEventHandler( this.OnRoleSelected ), new object[] { null, args } );

					return true;
				}

				return false;
			}

			/// <summary>
			/// Re-enters itself on the UI thread when called from another thread, then decodes the
			/// point from lParam and hands it to ProcessMouseOverElement.
			/// </summary>
			private bool ProcessMouseMessage( Control ctrl, Message m )
			{
				if ( ctrl.InvokeRequired )
				{
					return (bool)ctrl.Invoke( new MessageCallback( ProcessMouseMessage ), new object [] { ctrl, m } );
				}
				else
				{
					// Mouse-move lParam is already in client coordinates; only the wheel message
					// needs the conversion below.
					Point pt = new Point( GET_X_LPARAM(m.LParam.ToInt32()), GET_Y_LPARAM( m.LParam.ToInt32() ) );
					//  wheel messages carry screen coordinates
					if ( m.Msg == RoleMessageFilter.WM_MOUSEWHEEL )
						pt = ctrl.PointToClient( pt );
					return this.ProcessMouseOverElement( pt, ctrl );
				}
			}

			/// <summary>
			/// Resolves the control's component role, asks whether selection UI may show, collects
			/// the role-bearing elements under the point and, unless the result matches the last
			/// build, rebuilds the text, the key table and the tooltip. Every path that finds
			/// nothing to show hides the tooltip. It always returns false.
			/// </summary>
			private bool ProcessMouseOverElement( Point clientPt, Control control )
			{
				//  get components we can support here and figure out effective role
				ControlUIElementBase topElement = control is IUltraControlElement ? ((IUltraControlElement)control).MainUIElement : null;

				//  if an embedded control, get main element from owning element, and
				//  adjust reference control accordingly
				//
				if ( control is IEmbeddedControl && ( (IEmbeddedControl)control ).OwningElement != null )
				{
					// An embedded control is treated as part of its host: the point goes to screen
					// coordinates and back into the host control's client coordinates.
					topElement = ( (IEmbeddedControl)control ).OwningElement.ControlElement;
					Point screen = control.PointToScreen( clientPt );
					control = topElement != null ? topElement.Control : null;
					if ( null == control )
					{
						this.HideToolTip();
						return false;
					}
					clientPt = control.PointToClient( screen );
				}

				//  get component role
				ComponentRole role = null;
				if ( topElement != null )
				{
					role = topElement.ComponentRole;
				}
				else if ( control is ISupportAppStyling )
				{
					role = ((ISupportAppStyling)control).ComponentRole;
				}

				//  ensure we found something
				if ( null == role )
				{
					role = this.QueryComponentRole( control );
					//  PropertyGrid and UpEdit scenarios
					// 
					// --------------------------------------------------------------------------------------------------
					if ( null == role )
					{
						// Fallback when no role is found: the point is re-expressed relative to a
						// PropertyGrid or UpDownBase container and that container is queried
						// instead.
						IContainerControl container = control.GetContainerControl();
						if ( container is PropertyGrid || container is UpDownBase )
						{									
							Point ptScreen = control.PointToScreen( clientPt );
							control = container as Control;
							clientPt = control.PointToClient( ptScreen );

							role = this.QueryComponentRole( control );
						}
					}
					// --------------------------------------------------------------------------------------------------

				}

				// A missing or disabled role hides the tooltip rather than leaving a stale one
				// visible.
				if ( null == role || false == role.Enabled )
				{
					this.HideToolTip();
					return false;
				}

				//  check component role still has selection opportunities
				bool displayRoleUI = this.GetRoleSelectionState( control, role );
				ComponentRoleFilterState filterCheckState = this.lastSelectionFilterState;

				if ( !displayRoleUI )
				{
					this.HideToolTip();
					return false;
				}

				//  get elements that intersect current point
				ArrayList list = this.tempElementList;
				list.Clear( );

				UIElement element = null;
				if ( null != topElement )
				{
					// Collects the elements in parent-before-child order; the last entry is the
					// deepest one hit and decides the rectangle and type that are compared below.
					RoleElementsFromPoint( topElement, clientPt, true, list );
					if ( 0 == list.Count )
					{
						this.HideToolTip();
						return false;
					}
					// Controls without a main UI element leave element null, and their whole
					// client rectangle is used instead.
					element = (UIElement)list[list.Count - 1];
				}

				//  dont process again if conditions haven't changed
				//
				// When 'element' is a U-control element, the ClientRect is 0,0,0,0 and the control
				// element's Rect is not reliable since owning controls can invoke SetBounds with 
				// the width and height that is smaller than the actual size of the rect. We should
				// use the ClipRect.
				// 
				Rectangle newScreenRect = null != element ?
					control.RectangleToScreen( element.ClipRect ) :
					control.RectangleToScreen( control.ClientRectangle );

				Type newElementType = null != element ? element.GetType() : control.GetType();
				// Skips rebuilding while the tooltip is visible over the same type, rectangle and
				// element sequence, so mouse jitter inside one element does not make it flicker.
				if ( null != this.tooltip && this.tooltip.IsVisible && newElementType == this.lastElementType && newScreenRect == this.lastScreenRect
					&& RoleSelectionUI.RoleMessageFilter.HasSameElements( list, this.lastElementList ) )
				{
					return false;
				}

				// switch last and current element lists to avoid allocation
				this.tempElementList = this.lastElementList;
				this.lastElementList = list;

				//  clear cached state
				this.ClearRoleCache();

				//  build tooltip text
				this.toolTipBuilder.Length = 0;

				// Remembered for ProcessKeyDown, which passes it as the component type name in
				// RoleSelectedEventArgs.
				this.lastComponentRoleName = role.Name;
                // The variable is true when the role is not affected by the current style set; the
                // Filtered header and template strings are chosen in that case.
                bool componentFilterEnabled = filterCheckState == ComponentRoleFilterState.NotAffectedByCurrentStyleSet;
				string componentName = role.Name;

				if ( !componentFilterEnabled )
					this.toolTipBuilder.Append( Infragistics.Shared.SR.GetString( "RoleToolTipHeader" ) );
				else
					this.toolTipBuilder.Append( Infragistics.Shared.SR.GetString( "RoleToolTipHeaderFiltered" ) );
								
				string template = !componentFilterEnabled
					? Infragistics.Shared.SR.GetString( "RoleToolTipTemplate" )
					: Infragistics.Shared.SR.GetString( "RoleToolTipTemplateFiltered" );
				// The first row always offers C for the component role itself; the table was just
				// cleared, so Add cannot meet a duplicate key here.
				this.toolTipBuilder.AppendFormat( template,
					Keys.C, componentName );
				this.roleKeyTable.Add( Keys.C, RoleSelectionAction.SelectComponentRole );

				//  list info on selectable roles
				int itemCount = 0;
				string lastName = null;
				// Walks from the deepest element outward and skips an element whose role name
				// equals the previous row's, so nested elements sharing a role appear once.
				for ( int i = list.Count - 1; i >= 0; i-- )
				{
					element = (UIElement)list[i];

					UIRole elementRole = element.UIRole;
					if ( null != elementRole && !StyleUtilities.AreEqual( lastName, elementRole.Name ) )
					{
						lastName = elementRole.Name;

						if ( 0 == itemCount )
							this.toolTipBuilder.Append( Infragistics.Shared.SR.GetString( "RoleToolTipPreItemSpacing" ) );
						else
							this.toolTipBuilder.Append( Infragistics.Shared.SR.GetString( "RoleToolTipInterItemSpacing" ) );

						itemCount++;
						string displayIndex;
						// Only the first nine rows get keys. For example, the third distinct role
						// shows "3" and maps both Keys.D3 and Keys.NumPad3 to its name, because
						// the digit and numpad key codes are contiguous runs starting at D0 and
						// NumPad0.
						if ( itemCount < 10 )
						{
							displayIndex = itemCount.ToString();
							Keys key = (Keys)( (byte)Keys.D0 + itemCount );
							this.roleKeyTable.Add( key, elementRole.Name );
							key = (Keys)( (byte)Keys.NumPad0 + itemCount );
							this.roleKeyTable.Add( key, elementRole.Name );
						}
						else
						{
							// From the tenth row on, the role is still listed with a blank index
							// and no key can select it.
							displayIndex = " ";
						}

						string elementName = elementRole.Name;
						this.toolTipBuilder.AppendFormat( template, displayIndex, elementName );
					}
				}

				// The F filter option is offered only when the role is affected by the current
				// style set.
				if ( filterCheckState != ComponentRoleFilterState.NotAffectedByCurrentStyleSet )
				{
					//  list filter option
					this.toolTipBuilder.Append( Infragistics.Shared.SR.GetString( "RoleToolTipComponentFilterHeader" ) );
					this.toolTipBuilder.AppendFormat( template,
						Keys.F, componentName );
					this.roleKeyTable.Add( Keys.F, RoleSelectionAction.FilterByComponentRole );
				}

				//  keep the cache built above while the tooltip is recreated
				bool oldPrevent = this.preventRoleCacheClear;

				try
				{
					//  prevent clearing of cached data
					this.preventRoleCacheClear = true;

					// A tooltip owned by a different control is replaced. The prevent flag set
					// above keeps the table just built from being erased by DisposeToolTip.
					if ( null != this.tooltip && this.tooltip.OwningControl != control )
						this.DisposeToolTip();

					//  create tooltip instance if required
					if ( null == this.tooltip )
						this.tooltip = this.CreateToolTip( control );

					//  hide existing tooltip
					this.tooltip.Hide();
				}
				finally
				{
					// The previous value is restored rather than false, so a nested caller that
					// had set the flag keeps it.
					this.preventRoleCacheClear = oldPrevent;
				}

				// Stored for the editor owner, which returns it as the value the link editor
				// renders.
				this.linkToolTipText = this.toolTipBuilder.ToString();

				this.lastElementType = newElementType;
				this.lastScreenRect = newScreenRect;

				// The balloon is anchored at the top-right corner of the hit rectangle, and that
				// rectangle is passed along as well.
				System.Drawing.Point ptTopRight = new Point( newScreenRect.Right, newScreenRect.Y );

				//  show the tooltip with the formatted link text
				this.tooltip.Show( new Rectangle( ptTopRight, Size.Empty ), true, true, true, newScreenRect, true, true, this.linkEditor, this.editorOwner, null );

				return false;
			}

			/// <summary>
			/// Returns the role cached for this same control while it is alive and not disposed;
			/// otherwise it raises QueryComponentRole with a null sender and caches the answer.
			/// </summary>
			internal ComponentRole QueryComponentRole( Control control )
			{
				//  use cached value (derived from new uimanager API if set)
				if ( null != this.lastComponentRoleControl &&
					 true == this.lastComponentRoleControl.IsAlive && this.lastComponentRoleControl.Target == control &&
					 null != this.lastQueryComponentRole && this.lastQueryComponentRole.IsAlive == true )
				{
					ComponentRole componentRole = this.lastQueryComponentRole.Target as ComponentRole;
					if ( componentRole != null && componentRole.Disposed == false )
						return componentRole;
				}

				QueryComponentRoleEventArgs args = new QueryComponentRoleEventArgs( control );

				//  fire the QueryComponentRole event
				QueryComponentRoleEventHandler queryComponentRole = RoleSelectionUI.queryComponentRoleDelegate;
				if ( null != queryComponentRole )
					queryComponentRole( null, args );

				//  store value in cache
				this.lastComponentRoleControl = new WeakReference( control );
				// A null answer is stored in a weak reference whose IsAlive is false, so the next
				// call for the same control raises the event again.
				this.lastQueryComponentRole = new WeakReference( args.ComponentRole );

				return args.ComponentRole;
			}

			/// <summary>
			/// Returns whether selection UI may be shown for this control and role. The cached
			/// answer is reused only when both the control and the role match the last query;
			/// otherwise QueryDisplayRoleUI is raised with a null sender.
			/// </summary>
			private bool GetRoleSelectionState( Control control, ComponentRole componentRole )
			{
				//  fire event to get cuirrent info
				//
				if ( null != this.lastSelectionControl &&
					 true == this.lastSelectionControl.IsAlive && this.lastSelectionControl.Target == control &&
					 null != this.lastSelectionComponentRole && true == this.lastSelectionComponentRole.IsAlive && this.lastSelectionComponentRole.Target == componentRole )
				{
					return this.lastSelectionDisplayUI;
				}

				QueryDisplayRoleUIEventArgs args = new QueryDisplayRoleUIEventArgs( control, componentRole );

				QueryDisplayRoleUIEventHandler queryDisplayRoleUI = RoleSelectionUI.queryDisplayRoleUIDelegate;
				if ( null != queryDisplayRoleUI )
					queryDisplayRoleUI( null, args );

				// All four fields are refreshed together, so the filter state read by the caller
				// always belongs to the cached answer.
				this.lastSelectionControl = new WeakReference( control );
				this.lastSelectionFilterState = args.FilterState;
				this.lastSelectionDisplayUI = args.CanDisplaySelectionUI;
				this.lastSelectionComponentRole = new WeakReference( componentRole );

				return this.lastSelectionDisplayUI;
			}

			/// <summary>
			/// Restarts the debounce timer on every move. A burst of moves ends in a single call,
			/// with the newest message, once the pointer rests for MouseMessageDelay.
			/// </summary>
			private void DelayProcessMouseMessage( Control control, Message msg )
			{
				this.StopMouseTimer();
				this.StartMouseTimer();

				this.lastMouseControlRef = new WeakReference( control );
				this.lastMouseMessage = msg;
			}

			/// <summary>
			/// Appearance callback for the tooltip. It picks one color set when the last filter
			/// state is anything other than NotAffectedByCurrentStyleSet and another set otherwise,
			/// and it fixes the font.
			/// </summary>
			private void ResolveToolTipAppearance( ref AppearanceData appearanceData, ref Infragistics.Win.AppearancePropFlags requestedProperties, Control control )
			{
				bool componentFilterEnabled = this.lastSelectionFilterState != ComponentRoleFilterState.NotAffectedByCurrentStyleSet;
				
				if ( ( AppearancePropFlags.BackColor & requestedProperties ) != 0 )
				{
					appearanceData.BackColor = componentFilterEnabled 
						? Color.FromArgb( 253, 253, 253 ) // #FDFDFD 
						: Color.FromArgb( 253, 251, 251 ); // #FDFBFB
					// The flag is known to be set, so the XOR clears it and tells the caller this
					// property has been resolved.
					requestedProperties ^= AppearancePropFlags.BackColor;
				}

				if ( 0 != ( requestedProperties & AppearancePropFlags.BackColor2 ) )
				{
					appearanceData.BackColor2 = componentFilterEnabled 
						? Color.FromArgb( 235, 235, 235 ) // #EBEBEB
						: Color.FromArgb( 212, 147, 147 ); // #D49393
					requestedProperties ^= AppearancePropFlags.BackColor2;
				}

				if ( 0 != ( requestedProperties & AppearancePropFlags.BackGradientStyle ) )
				{
					appearanceData.BackGradientStyle = GradientStyle.Vertical;
					requestedProperties ^= AppearancePropFlags.BackGradientStyle;
				}

				if (0 != (requestedProperties &	AppearancePropFlags.BorderColor))
				{
					appearanceData.BorderColor = componentFilterEnabled
						? Color.DarkGray
						: Color.FromArgb(153, 0, 0);
					requestedProperties ^= AppearancePropFlags.BorderColor;
				}

				if ( 0 != ( requestedProperties & AppearancePropFlags.FontName ) )
				{
					appearanceData.FontData.Name = "Trebuchet MS";
					requestedProperties ^= AppearancePropFlags.FontName;
				}

				if ( 0 != ( requestedProperties & AppearancePropFlags.FontSize ) )
				{
					appearanceData.FontData.SizeInPoints = (float)8.25;
					requestedProperties ^= AppearancePropFlags.FontSize;
				}
			}

			/// <summary>
			/// Depth-first walk that adds every element under the point that has a UIRole, parents
			/// before children. Only the root uses the ignoreClipping argument; children are always
			/// tested ignoring clipping.
			/// </summary>
			private static void RoleElementsFromPoint( UIElement element, Point pt, bool ignoreClipping, ArrayList list )
			{
				if ( null != element && element.PointInElement( pt, false, ignoreClipping ) )
				{
					if ( null != element.UIRole )
						list.Add( element );

					if ( element.HasChildElements )
					{
						// Children are visited even when their parent has no role, so roles deeper
						// in the tree are still found.
						for ( int i = 0, count = element.ChildElements.Count; i < count; i++ )
							RoleElementsFromPoint( element.ChildElements[i], pt, true, list );
					}
				}
			}

			/// <summary>
			/// Creates and starts the timer only if none exists. DelayProcessMouseMessage calls
			/// StopMouseTimer first, so in practice a fresh timer is created on each call.
			/// </summary>
			private void StartMouseTimer( )
			{
				//  first create or re-use new callback timer
				if ( null == this.timer )
				{
					this.timer = Utilities.CreateTimer( );
					this.timer.Tick += new EventHandler( this.OnMouseMessageTick );
					this.timer.Interval = RoleMessageFilter.MouseMessageDelay;
					this.timer.Enabled = true;
				}
			}

			/// <summary>
			/// Clears the field before unhooking and disposing, so a tick already queued from this
			/// timer is recognized as stale in OnMouseMessageTick.
			/// </summary>
			private void StopMouseTimer( )
			{
				if ( null != this.timer )
				{
					Timer temp = this.timer;
					this.timer = null;

					temp.Tick -= new EventHandler( this.OnMouseMessageTick );
					temp.Enabled = false;
					temp.Dispose( );
				}
			}

			private void OnMouseMessageTick( object sender, System.EventArgs e )
			{
				Timer timer = sender as Timer;
				// Only a tick from the current timer processes the message; a tick from a stopped
				// timer merely stops it.
				bool processCallbacks = object.ReferenceEquals( timer, this.timer );

				this.StopMouseTimer( );

				if ( processCallbacks )
				{
					Control control = ( null != this.lastMouseControlRef && this.lastMouseControlRef.IsAlive )
						? this.lastMouseControlRef.Target as Control
						: null;

					// The reference is consumed, so each stored message is processed at most once.
					this.lastMouseControlRef = null;

					//  if the control has been disposed, don't even try to process this event
					if ( null != control && false == control.Disposing && false == control.IsDisposed )
						this.ProcessMouseMessage( control, this.lastMouseMessage );
				}
			}
			#endregion //Private members

			#region IMessageFilter Members

			/// <summary>
			/// Returns true only for a key-down that matches the current key table, which swallows
			/// that key. Mouse messages are never consumed; they are queued for delayed processing.
			/// </summary>
			bool IMessageFilter.PreFilterMessage( ref Message m )
			{
				if ( this.enabled )
				{
					switch ( m.Msg )
					{
						case 0x0100:			//  WM_KEYDOWN
						case WM_SYSKEYDOWN:		//  0x0104
						{
							// WParam of a key message holds the virtual-key code, which lines up
							// with the Keys values used in roleKeyTable.
							Keys key = (Keys)m.WParam.ToInt32();
							return this.ProcessKeyDown( m.HWnd, key );
						}
						case 0x0200:			//  WM_MOUSEMOVE
						case RoleMessageFilter.WM_MOUSEWHEEL:	//  0x020a
						{
							// FromChildHandle also finds the owning control for a child window
							// that is not itself a Control.
							Control control = System.Windows.Forms.Control.FromChildHandle( m.HWnd );
							if ( null != control )
								this.DelayProcessMouseMessage( control, m );
							break;
						}
						case RoleMessageFilter.WM_MOUSELEAVE:	//  0x2A3
						{
							//  hide and release cached data
							//
							this.HideToolTip();
							// On leaving the control every cache is dropped, so re-entering it
							// queries roles and display state afresh.
							this.ClearControlReferences();
							this.lastElementList.Clear();
							this.tempElementList.Clear();
							break;
						}
					}
				}

				return false;
			}

			#endregion

			// ----------------------------------------------------------------------------------------------------
			#region RoleSelectionEditorOwner Class
			private class RoleSelectionEditorOwner : EmbeddableEditorOwnerBase
			{
				/// <summary>
				/// Embeddable-editor owner that feeds the link editor: the tooltip text as its
				/// value, the tooltip's control and fixed text appearance. It reads the filter's
				/// fields directly, so it reflects whatever the filter last built.
				/// </summary>
				private RoleMessageFilter roleMessageFilter = null;

				#region Constructor
				internal RoleSelectionEditorOwner( RoleMessageFilter roleMessageFilter )
				{
					this.roleMessageFilter = roleMessageFilter;
				}
				#endregion // Constructor

				#region EmbeddableEditorOwnerBase Overrides

				#region DesignMode
				public override bool DesignMode
				{
					get
					{
						return false;
					}
				}
				#endregion // DesignMode

				#region GetValue
				public override object GetValue( object ownerContext )
				{
					// Returns the text stored by the last tooltip build.
					return this.roleMessageFilter.linkToolTipText;
				}
				#endregion // GetValue

				#region ResolveAppearance
				/// <summary>
				/// Only the default and text areas get the Verdana font and form-aligned gradient;
				/// returning false for other areas leaves them to the usual resolution.
				/// </summary>
				public override bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, 
					ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea )
				{
					switch ( area )
					{
						case EmbeddableEditorArea.Default:
						case EmbeddableEditorArea.Text:

							if ( 0 != ( requestedProps & AppearancePropFlags.FontName ) )
							{
								appearance.FontData.Name = "Verdana";
								requestedProps ^= AppearancePropFlags.FontName;
							}

							if ( 0 != ( requestedProps & AppearancePropFlags.BackGradientAlignment ) )
							{
								appearance.BackGradientAlignment = GradientAlignment.Form;
								requestedProps ^= AppearancePropFlags.BackGradientAlignment;
							}

							return true;
					}

					return false;
				}
				#endregion // ResolveAppearance

				#region GetControl
				public override Control GetControl( object ownerContext )
				{
					// Expects the tooltip to exist, which holds while it is being shown.
					return this.roleMessageFilter.tooltip.Control;
				}
				#endregion // GetControl

				#region GetEditor
				public override EmbeddableEditorBase GetEditor( object ownerContext )
				{
					return this.roleMessageFilter.linkEditor;
				}
				#endregion // GetEditor

				#region GetEditorElement
				/// <summary>
				/// Null here because the text is drawn in the tooltip, not in a host element.
				/// </summary>
				public override EmbeddableUIElementBase GetEditorElement( object ownerContext )
				{
					// no editor element, since not displaying in-cell
					return null;
				}
				#endregion // GetEditorElement
				#endregion // EmbeddableEditorOwnerBase Overrides
			}
			#endregion // RoleSelectionEditorOwner Class
			// ----------------------------------------------------------------------------------------------------
		}

		/// <summary>
		/// Lock shared by Enabled and the three custom event accessors below.
		/// </summary>
		private static readonly object SyncObject = new object();
        /// <summary>
        /// Static handler lists read by the nested filter without a lock; they stay null until a
        /// handler is added.
        /// </summary>
        private static RoleSelectedEventHandler roleSelectedDelegate = null;
        private static QueryDisplayRoleUIEventHandler queryDisplayRoleUIDelegate = null;
		private static QueryComponentRoleEventHandler queryComponentRoleDelegate = null;

		/// <summary>
		/// Gets or sets a value that determines whether the <see cref="RoleSelectionUI"/> is active
		/// and able to respond to keyboard and mouse events.
		/// </summary>
		public static bool Enabled
		{
			get
			{
				// Reading the property creates the singleton filter if it does not exist yet.
				return RoleSelectionUI.RoleMessageFilter.Instance.Enabled;
			}
			set
			{
				// The lock serializes enabling and disabling, so two threads cannot both register
				// the filter or both dispose the editor.
				lock ( RoleSelectionUI.SyncObject )
				{
					RoleSelectionUI.RoleMessageFilter.Instance.Enabled = value;
				}

				// Call notify style info when the ui is turned on
				// (which will allocate the filter if it hasn't been allocated already )
				//
				if (value)
				{
					StyleManager.NotifyStyleInfoUsed();
				}
			}
		}

        /// <summary>
        /// The <see cref="RoleSelected"/> event occurs when a <see cref="UIRole"/> is selected using 
        /// the <see cref="RoleSelectionUI"/>
		/// </summary>
        public static event RoleSelectedEventHandler RoleSelected
		{
			// Adds under the shared lock, either by assigning the first handler or by combining it
			// with the existing ones.
			add
			{
				lock ( RoleSelectionUI.SyncObject )
				{
                    if ( RoleSelectionUI.roleSelectedDelegate == null )
                        RoleSelectionUI.roleSelectedDelegate = value;
					else
                        RoleSelectionUI.roleSelectedDelegate += value;
				}
			}
			// Removal is skipped when there are no handlers.
			remove
			{
				lock ( RoleSelectionUI.SyncObject )
				{
                    if ( RoleSelectionUI.roleSelectedDelegate != null )
                        RoleSelectionUI.roleSelectedDelegate -= value;
				}
			}
		}

        /// <summary>
        /// Raised with a null sender whenever a new control or role comes under the pointer;
        /// CanDisplaySelectionUI decides whether the tooltip appears and FilterState decides its
        /// wording, colors and whether the F option is offered.
        /// </summary>
        public static event QueryDisplayRoleUIEventHandler QueryDisplayRoleUI
		{
			add
			{
				lock ( RoleSelectionUI.SyncObject )
				{
                    if ( RoleSelectionUI.queryDisplayRoleUIDelegate == null )
                        RoleSelectionUI.queryDisplayRoleUIDelegate = value;
					else
                        RoleSelectionUI.queryDisplayRoleUIDelegate += value;
				}
			}
			remove
			{
				lock ( RoleSelectionUI.SyncObject )
				{
                    if ( RoleSelectionUI.queryDisplayRoleUIDelegate != null )
                        RoleSelectionUI.queryDisplayRoleUIDelegate -= value;
				}
			}
		}

		/// <summary>
		/// Raised with a null sender when neither the control's main element nor ISupportAppStyling
		/// yields a role; a handler sets ComponentRole on the args, and a non-null answer is cached
		/// per control.
		/// </summary>
		public static event QueryComponentRoleEventHandler QueryComponentRole
		{
			add
			{
				lock ( RoleSelectionUI.SyncObject )
				{
					if ( RoleSelectionUI.queryComponentRoleDelegate == null )
						RoleSelectionUI.queryComponentRoleDelegate = value;
					else
						RoleSelectionUI.queryComponentRoleDelegate += value;
				}
			}
			remove
			{
				lock ( RoleSelectionUI.SyncObject )
				{
					if ( RoleSelectionUI.queryComponentRoleDelegate != null )
						RoleSelectionUI.queryComponentRoleDelegate -= value;
				}
			}
		}
	}
}
