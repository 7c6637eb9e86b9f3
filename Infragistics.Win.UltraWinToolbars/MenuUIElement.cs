using System;
using System.Drawing;
using System.Drawing.Text;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;
using System.Drawing.Drawing2D;
using System.Security.Permissions;
using System.Windows.Forms.VisualStyles;

using Infragistics.Win.UltraWinToolbars;

namespace Infragistics.Win.UltraWinToolbars
{
	#region PopupMenuSpecialItemUIElement class

	/// <summary>
	/// Advanced UIElement class that provides the user interface for a menu item.
	/// </summary>
    public class PopupMenuSpecialItemUIElement : UIElement
    {
        #region Constructor
        /// <summary>
        /// Constructs an instance of a PopupMenuItemUIElement object
        /// </summary>
        /// <param name="parent">UIElement object to serve as the parent of this UIElement object</param>
        public PopupMenuSpecialItemUIElement(UIElement parent) : base(parent) { }
        #endregion // Constructor

        #region UIRole
        /// <summary>
        /// Overridden BorderStyle implementation for &lt;see cref="PopupMenuSpecialItemUIElement"/&gt;.
        /// </summary>
        /// <remarks>
        /// <para class="body">
        /// A <see cref="PopupMenuSpecialItemUIElement"/> can set the <see cref="UIElement.UIRole"/> property to
        /// provide a reference to a <see cref="Infragistics.Win.AppStyling.UIRole"/> object whose properties can
        /// be used to customize the appearance of the element. Use the <see cref="UIElement.UIRole"/> property 
        /// to set the border style of a &lt;see cref="PopupMenuSpecialItemUIElement"/&gt; and its descendant elements.
        /// See the &lt;see cref="UIElement.UIRole"/&gt; documentation for details.
        /// </para>
        /// </remarks>
        /// <seealso cref="UIElement.UIRole"/>
        /// <seealso cref="UIElement.BorderStyle"/>
        /// <seealso cref="UIElement.BorderStyleDefault"/>
        /// <seealso cref="BorderStyle"/>
        public override UIElementBorderStyle BorderStyle
        {
			get
			{
				// Inactive special items draw no border at all, whatever the style or role.
				if ( ! this.DrawAsActive )
					return UIElementBorderStyle.None;

				UltraToolbarsManager manager = this.ToolbarsManager;

				Infragistics.Win.AppStyling.UIRole uiRole = this.UIRole;

				UIElementBorderStyle baseBorderStyle;
				// Office2000 uses a raised border while the other styles use a solid one; this is
				// only the fallback when the role leaves the border style at Default.
				if ( this.ToolbarsManager.StyleResolved == ToolbarStyle.Office2000 )
					baseBorderStyle = UIElementBorderStyle.RaisedSoft;
				else
					baseBorderStyle = UIElementBorderStyle.Solid;


				if ( null != uiRole && null != manager )
				{
					UIElementBorderStyle uiRoleBorderStyle = uiRole.BorderStyle;
					UIElementBorderStyle borderStyle = (UIElementBorderStyle)StyleUtilities.CalculateResolvedValue(
						manager.ComponentRole.ResolutionOrder, uiRoleBorderStyle,
						UIElementBorderStyle.Default, UIElementBorderStyle.Default, baseBorderStyle );

					// The role value wins over the style fallback according to the component
					// role's resolution order.
					return DrawUtility.AdjustBorderStyle( borderStyle, this );
				}

				return DrawUtility.AdjustBorderStyle( baseBorderStyle, this );
			}
        }
        #endregion // UIRole

        #region DrawBackColor

		//  Added override for DrawBackColor to handle XPOr2003Style by rendering
		//  the image back color region under the gradient back color

		    
		/// <summary>
		/// Draws the background color for the area of the item within its borders
		/// </summary>
		/// <param name="drawParams">Parameters for drawing the element.</param>
		/// <remarks>
		/// <b>Note: </b> If you override this method, you should avoid drawing outside the collection of Rects that was passed by drawParams.
		/// </remarks>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			base.DrawBackColor( ref drawParams );

			// In XP, 2003 and VS2005 styles an inactive item repaints the image column over the
			// ordinary back colour, so the item lines up with the icon strip of normal menu items.
			if ( this.ToolbarsManager.IsXpOr2003OrVS2005Style && !this.DrawAsActive )
			{
                System.Drawing.Rectangle rect = this.GetImageAreaRectForOfficeXP();

                AppearanceData appData = new AppearanceData();
                // Every property flag is requested so the icon-area appearance resolves
                // completely.
                AppearancePropFlags flags = (AppearancePropFlags)0xFFFFFFFFFL;

                this.MenuAgent.ResolveIconAreaAppearance(ref appData, ref flags, false);

                Rectangle bgRect = this.Parent.RectInsideBorders;
                // The column is measured from the parent's inner rectangle and widened by the item
                // padding so it meets the adjacent items' icon strip without a gap.
                bgRect.Width = rect.Width + this.MenuAgent.Metrics.PaddingAroundMenuitem;

                // Use the check column gradient only if the check column and images are shown
                if (this.MenuAgent.ShowAddRemoveCheckColumn && this.MenuAgent.ShowImages)
                    drawParams.DrawBackColor(ref appData, bgRect, rect, true, this.ToolbarsManager.CheckColumnGradientBlend);
                else
                    drawParams.DrawBackColor(ref appData, bgRect, rect, true, this.ToolbarsManager.GradientBlend);
			}
		}


		#endregion // DrawBackColor

		#region DrawImageBackground

		    
		/// <summary>
		/// Draws the background image of the image area of the item.
		/// </summary>
		/// <param name="drawParams">Parameters for drawing the element.</param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
			base.DrawImageBackground( ref drawParams );

            if (this.ToolbarsManager.IsXpOr2003OrVS2005Style && !this.DrawAsActive)
			{
				AppearanceData appData = new AppearanceData();
                AppearancePropFlags flags = AppearancePropFlags.AllRenderingFlags | AppearancePropFlags.BorderColor;

                this.MenuAgent.ResolveIconAreaAppearance(ref appData, ref flags, false);

				if (appData.ImageBackground != null)
				{
                    System.Drawing.Rectangle rect = this.GetImageAreaRectForOfficeXP();

                    Rectangle bgRect = this.Parent.RectInsideBorders;
			        bgRect.Width = rect.Width + this.MenuAgent.Metrics.PaddingAroundMenuitem;

					DrawUtility.DrawImageBackground(
						drawParams.Graphics, ref appData, 
						this.ToolbarsManager.AlphaBlendMode,
						rect, 
                        this.PopupControl, bgRect, null, this.Enabled);
				}
		
			}
		}

		#endregion // DrawImageBackground

        #region InitAppearance

        /// <summary>
        /// Overrides the base class member to initialize the appearance object before sending it to the drawing methods for this UIElement. 
        /// </summary>
        /// <param name="appearance">Appearance object to be initialized.</param>
        /// <param name="requestedProps">Flags that specify the requested values for the appearance properties</param>
        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
            this.ToolbarsManager.ResolvePopupItemAppearance(this.PopupControl.MenuAgent.TearawayTool, this.UIRole, ref appearance, ref requestedProps, this.DrawAsActive);
		}

		#endregion // InitAppearance
        
		#region OnMouseEnter

		/// <summary>
		/// Called when the mouse enters this element's rectangle.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// Overrides base implementation.  When this method is called the element should set its MouseOverElement in it's 
		/// parent based on the mouse's position.
		/// </p>
		/// </remarks>
		protected override void OnMouseEnter()
		{
			base.OnMouseEnter();
			
			// Entering a special item closes any open submenu and cancels pending ones, since the
			// special item has no submenu of its own.
			MenuAgent.CloseOpenSubmenuTools( null, true );

			MenuAgent.CancelPendingSubmenuDropDowns( );
		}

		#endregion // OnMouseEnter

		#region DrawAsActive

		/// <summary>
		/// Gets the value indicating whether the element is drawn as active.
		/// </summary>
		protected internal virtual bool DrawAsActive
		{	
			
			get
			{
				return false;
			}
		}
		#endregion //DrawAsActive

		#region MenuAgent
		internal MenuAgentBase MenuAgent
		{
			get
			{
				return this.PopupControl.MenuAgent;
			}
		}
		#endregion //MenuAgent

		#region PopupControl
		internal PopupControlBase PopupControl
		{
			get
			{
                return (PopupControlBase)this.Control;
			}
		}
		#endregion //PopupControl

		#region ToolbarsManager
		internal UltraToolbarsManager ToolbarsManager
		{
			get
			{
				return this.PopupControl.ToolbarsManager;
			}
		}
		#endregion //ToolbarsManager

		#region GetImageElement - protected internal virtual ImageUIElement

        /// <summary>
		/// Gets the ImageUIElement that this element is responsible for displaying.  In MenuItemUIElement's
		/// case, this might be a create a new MenuImageUIElement.  In MenuItemScrollButtonUIElement, it 
		/// could return an UpScrollMenuImageUIElement.
        /// </summary>
        /// <returns>A reference to an ImageUIElement class.</returns>
		/// <param name="oldElements">The UIElements which were previously the child elements of this UIElements. We need to allow reuse their embeddable ui elements for efficiency reasons.</param>
        /// <param name="rectParent">The Rect of this UIElement</param>
        protected internal virtual ImageUIElementBase GetImageElement(UIElementsCollection oldElements, System.Drawing.Rectangle rectParent)
		{
			return null;
		}
		#endregion // GetImageElement

		#region GetImageAreaRectForOfficeXP
        private System.Drawing.Rectangle GetImageAreaRectForOfficeXP()
		{
			int nWidth = this.MenuAgent.ImageSize.Width;
            System.Drawing.Rectangle rect = this.RectInsideBorders;
			// Width is the image width plus padding on both sides plus the outer item padding; for
			// example, a 16 pixel image with 3 pixels of image padding and 2 of item padding gives
			// 16 + 6 + 2 = 24.
			rect.Width = nWidth + 2 * this.MenuAgent.Metrics.MenuitemImagePaddingLeftRight + this.MenuAgent.Metrics.PaddingAroundMenuitem;


			if ( this.MenuAgent.ShowAddRemoveCheckColumn ) 
			{
                System.Drawing.Size size = this.ToolbarsManager.CheckMarkElementSize;
                // The check-mark column adds its width plus one separating pixel, and one more
                // pixel in the XP, 2003 and VS2005 styles.
                rect.Width += size.Width + 1;
                if (this.ToolbarsManager.IsXpOr2003OrVS2005Style)
                    rect.Width += 1;
					
				// The height grows to fit the check mark but never shrinks below the item's own
				// height.
				rect.Height = Math.Max( rect.Height, size.Height );
			}

			return rect;
		}
		#endregion // GetImageAreaRectForOfficeXP

		#region PositionChildElements

		/// <summary>
		/// Used to arrange the child elements of this element
		/// </summary>
		protected override void PositionChildElements()
		{
			UIElementsCollection oldElements = this.ChildElements;

			// Dirty the child elements collection and release the old one
			// so that SetChildElementsCollection wont clear the descendants
			// collection 
			this.childElementsCollection = null;

			// GetImageElement returns null in this base class, so subclasses that keep that
			// default add a null child here.
			base.ChildElements.Add((UIElement)this.GetImageElement(oldElements, this.RectInsideBorders ) );
		}
		#endregion // PositionChildElements
	}
	#endregion // PopupMenuSpecialItemUIElement class

	#region PopupMenuChevronItemUIElement class

	/// <summary>
	/// Advanced UIElement class that provides the user interface for the chevron item that displays the full menu.
	/// </summary>
    public class PopupMenuChevronItemUIElement : PopupMenuSpecialItemUIElement
    {
        #region Fields

        private bool mouseInElement  = false;
		private bool leftButtonDown = false;

        #endregion // Fields

        #region Constructor
        
        internal PopupMenuChevronItemUIElement(UIElement parent) : base(parent) { }
        #endregion // Constructor

		#region UIRole

		/// <summary>
		/// Overrides &lt;see cref="UIElement.UIRole"/&gt;.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				UltraToolbarsManager tbManager = this.ToolbarsManager;
				if ( null != tbManager )
					return StyleUtils.GetRole( tbManager, StyleUtils.Role.MenuExpander );
				return null;
			}		
		}
		#endregion // UIRole

		#region InitAppearance



		/// <summary>
		/// Overrides the base class member to initialize the appearance object before sending it to the drawing methods for this UIElement. 
		/// </summary>
		/// <param name="appearance">Appearance object to be initialized.</param>
		/// <param name="requestedProps">Flags that specify the requested values for the appearance properties</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			base.InitAppearance( ref appearance, ref requestedProps );
		}
		#endregion // InitAppearance
		
		#region OnClick

		/// <summary>
		/// Called when the left mouse button is clicked.
		/// </summary>
		protected override void OnClick()
		{
			// MouseDown was being ignored. If we return false from OnMouseDown then it will
			// continue to handle events and provide us with a MouseUp. So we need to override
			// both - OnClick and OnMouseDown and only act on click if the left mouse button
			// was down.
			//
			if ( ! this.leftButtonDown )
				return;
			base.OnClick();

			// Minus one asks for the full menu with no hover delay, unlike the short delay used on
			// mouse enter.
			this.MenuAgent.ShowFullMenu( -1 );
		}

		#endregion // OnClick

		#region OnMouseDown

		/// <summary>
		/// Overridden. Intercepts the mouse down event.
		/// </summary>
		/// <param name="e">Mouse event args object.</param>
		/// <param name="adjustableArea">True if mouse down was inside the adjustable 
		/// area.</param>
		/// <param name="captureMouseForElement">Returns as a UIElement the element for which 
		/// to keep getting mouse messages.</param>
		protected override bool OnMouseDown( System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			// Only a left-button press arms the click; a right or middle press clears the flag, so
			// the click that follows does nothing.
			this.leftButtonDown = (0 != ( e.Button & MouseButtons.Left ));
			// Returning false keeps the mouse messages flowing so that the MouseUp, and with it
			// OnClick, still arrives.
			return false;
		}

		#endregion // OnMouseDown

		#region OnMouseEnter

		/// <summary>
		/// Called when the mouse enters this element's rectangle.
		/// </summary>
		protected override void OnMouseEnter()
		{	
			base.OnMouseEnter();
			this.mouseInElement = true;
			// The chevron image is rebuilt because its active look depends on whether the mouse is
			// inside.
			this.DirtyChildElements();
			this.MenuAgent.MenuItemsActivated = false;
            // Hovering starts the delayed full-menu display; leaving the element cancels it, so a
            // quick pass over the chevron does not expand the menu.
            this.MenuAgent.ShowFullMenu(this.MenuAgent.ShowFullMenuDelayShort);
		}
		#endregion // OnMouseEnter

		#region OnMouseLeave

		/// <summary>
		/// Called when the mouse leaves the element
		/// </summary>
		protected override void OnMouseLeave()
		{
			base.OnMouseLeave();
			this.mouseInElement = false;
			this.DirtyChildElements();
			this.MenuAgent.CancelPendingFullMenuDisplay();
		}
		#endregion // OnMouseLeave

		#region DrawAsActive

		/// <summary>
		/// Gets the value indicating whether the element is drawn as active.
		/// </summary>
		protected internal override bool DrawAsActive
		{	
			
			get
			{
				// Stays active after the mouse leaves once the full-menu timer has expired, so the
				// expander keeps its selected look while the full menu is shown.
				return this.mouseInElement ||
					// The chevron item is drawn as selected rather than as hot, so the
					// full menu timer of the menu agent is considered here.
					this.MenuAgent.IsShowFullMenuTimerExpired;
			}
		}
		#endregion //DrawAsActive

		#region GetImageElement - protected internal virtual ImageUIElement

        /// <summary>
        /// Gets a reference to the ImageUIElement of the element.
        /// </summary>
        /// <param name="oldElements">The UIElements which were previously the child elements of this UIElements. We need to allow reuse their embeddable ui elements for efficiency reasons.</param>
        /// <param name="rectParent">rect of the parent element</param>
        /// <returns>The chevron image element.</returns>
        protected internal override ImageUIElementBase GetImageElement(UIElementsCollection oldElements, System.Drawing.Rectangle rectParent)
		{
			// A chevron element left over from the previous layout is reused when present, and
			// only its image is replaced.
			ChevronUIElement chevronElem = (ChevronUIElement)UIElement.ExtractExistingElement((System.Collections.ArrayList)oldElements, typeof(ChevronUIElement), true);

			//We need to resolve images for the menu item chevron.
			//
			System.Drawing.Image chevronImg;
			// When MSColors is set, the fixed 2003-style expander image is used; otherwise the
			// chevron bitmap is chosen by the large-image setting of the popup tool, or of the
			// manager if there is no popup tool.
			if ( null != this.ToolbarsManager.MSColors )
			{
				if ( null == chevronElem )
				{
					chevronElem = new ChevronUIElement( this, this.ToolbarsManager.MenuExpandButton2003 );
				}
				else
				{
					chevronElem.Image = this.ToolbarsManager.MenuExpandButton2003;
				}
			}
			else
			{
                if (null != this.MenuAgent && null != this.MenuAgent.PopupTool)
                    chevronImg = this.ToolbarsManager.GetChevronBitmap(false, false, this.MenuAgent.PopupTool.UseLargeImagesOnMenuResolved);
				else
					chevronImg = this.ToolbarsManager.GetChevronBitmap( false, false, this.ToolbarsManager.UseLargeImagesOnMenuResolved );

				if ( null == chevronElem )
				{
					chevronElem = new ChevronUIElement( this, chevronImg );
				}
				else
				{
					chevronElem.Image = chevronImg;
				}
			}

			Rectangle chevronRect = rectParent;
			
			// Centres the image in the parent rectangle; for example, a 40 pixel wide area and a
			// 10 pixel image give an offset of 15. An image larger than the area gives a negative
			// offset and overflows on both sides evenly.
			chevronRect.X += ( chevronRect.Width - chevronElem.Image.Size.Width ) / 2;
			chevronRect.Width = chevronElem.Image.Size.Width;
			chevronRect.Y += ( chevronRect.Height - chevronElem.Image.Size.Height ) / 2;
			chevronRect.Height = chevronElem.Image.Size.Height;

			chevronElem.Rect = chevronRect;

			return chevronElem;
		}
		#endregion // GetImageElement

		#region PositionChildElements

		/// <summary>
		/// Used to arrange the child elements of this element
		/// </summary>
		protected override void PositionChildElements()
		{
			base.PositionChildElements();
		}
		#endregion // PositionChildElements
	}
	#endregion // PopupMenuChevronItemUIElement class

	#region PopupMenuControl class


	/// <summary>
	/// Internally used by the MenuAgent object to implement the popup menu.
	/// </summary>
	/// <remarks><p class="body">
	/// This class encapculates Windows.Control object and exposes it to the 
	/// MenuAgent class. Popups are created quite frequently by our agent object
	/// and therefore encapsulating the object will alow servicing a PopupMenuControl
	/// to a engine sooner (if not immidiately), specially when a quick action with
	/// animation is done (such as: tool bar item grabbing, or quick navigation using keyboard).
	/// </p></remarks>
	[System.ComponentModel.ToolboxItem(false)]
    public class PopupMenuControl : PopupControlBase
	{		
		#region Private members
		private PopupMenuControlUIElement	mainElement;

        // Set a reference to the dock area here to access UIElement and other members
        //
        private UltraToolbarsDockArea dockArea;
		#endregion	// Private members

        #region Constructor

		internal PopupMenuControl( MenuAgentBase menuAgent )
			: base( menuAgent )
		{ 
		}

		internal PopupMenuControl( MenuAgentBase menuAgent, UltraToolbarsDockArea dockArea )
			: this( menuAgent )
		{
			this.dockArea = dockArea;
		}
        #endregion // Constructor

        #region Create
        
        internal static PopupMenuControl Create( MenuAgentBase menuAgent )
        {
			// With no dock area the control is created the same way, with a null dock area.
			return PopupMenuControl.Create( menuAgent, null );
        }

        internal static PopupMenuControl Create( MenuAgentBase menuAgent, UltraToolbarsDockArea dockArea )
        {
			try
			{
				// Check if the necessary permissions are available before creating the trusted
				// popup menu control.
				//
				System.Security.Permissions.UIPermission perm = new UIPermission( UIPermissionWindow.AllWindows );					
				// The assert stops the stack walk here, so the following demand only succeeds when
				// this assembly itself holds the window permission; any failure lands in the catch
				// and yields the plain control without the trusted key handling.
				perm.Assert( );
				perm.Demand( );

				// Kept in a separate method so that loading the trusted type happens only after
				// the permission check passes; a failure while constructing it still falls back to
				// the plain control.
				return CreatePopupMenuControlFull( menuAgent, dockArea );
			}
			catch ( Exception  )
			{
				// This can happen if some part of full trust is absent and the assert
				// is granted.
				return new PopupMenuControl( menuAgent, dockArea );
			}
        }

		private static PopupMenuControl CreatePopupMenuControlFull( MenuAgentBase menuAgent, UltraToolbarsDockArea dockArea )
		{
			try
			{
				return new PopupMenuControlTrusted( menuAgent, dockArea );
			}
			catch ( Exception )
			{
				return new PopupMenuControl( menuAgent, dockArea );
			}
		}

        #endregion // Create

		#region ProcessMnemonic

		/// <summary>
		/// Processes a mnemonic character.
		/// </summary>
		/// <remarks>
		/// In a dialog box, this method is typically called to determine whether a particular control should process a mnemonic character. 
		/// The implementation of this method in the <b>Control</b> class determines whether the char argument represents a registered mnemonic of the control. 
		/// If this method returns true, the char argument represents a mnemonic of this control, and the control should process it accordingly.
		/// </remarks>
		/// <param name="charCode">The character that represents the mnemonic to process.</param>
		/// <returns>True if the mnemonic was processed successfully; otherwise, false.</returns>
		protected override bool ProcessMnemonic( char charCode )
		{
			// Don't allow processing of mnemonics when in customization mode.
			//
            if (this.ToolbarsManager != null && !this.ToolbarsManager.Customizing)
			{
                // Outside customization the manager handles the mnemonic, and its result is
                // returned even when the mnemonic is not consumed.
                return this.ToolbarsManager.ProcessMnemonic(charCode);
			}

			return base.ProcessMnemonic( charCode );
		}

		#endregion // ProcessMnemonic

		#region Overrides

		#region SupportsAnimation

		protected internal override bool SupportsAnimation
		{
			get
			{
				return true;
			}
		}

		#endregion // SupportsAnimation

		#region GetControlUIElement

		/// <summary>
		/// Overridden. Creates and returns the object to represent the UI of the control.
		/// </summary>
		/// <returns>A PopupMenuControlUIElement.</returns>
		protected internal override ControlUIElementBase GetControlUIElement()
		{
			// The main element is created once and the same instance is returned on every later
			// call.
			if ( null == this.mainElement )
				this.mainElement = new PopupMenuControlUIElement( this );
			return this.mainElement;
		}

		#endregion //GetControlUIElement	
    
		#endregion // Overrides
	}

	#endregion // PopupMenuControl class

	#region PopupMenuControlTrusted class

	public class PopupMenuControlTrusted : PopupMenuControl
	{
		#region Constructor

		internal PopupMenuControlTrusted( MenuAgentBase menuAgent, UltraToolbarsDockArea dockArea )
			: base( menuAgent, dockArea )
		{
		}
		#endregion // Constructor

		#region Overrides

		#region ProcessDialogKey

		/// <summary>
		/// Called to determine if a key is a special key that requires preprocessing.
		/// </summary>
		/// <param name="keyData">The key code.</param>
		/// <returns>True if the key should be preprocessed; otherwise false.</returns>
		protected override bool ProcessDialogKey( Keys keyData )
		{
			// Shift, Control and Alt are stripped so that, for example, Shift+Down is handled
			// exactly like Down; the stripped value is also what gets passed on for navigation.
			Keys noModifierKeyData = keyData & ~( Keys.Shift | Keys.Control | Keys.Alt );
            switch ( noModifierKeyData )
			{
				case Keys.Escape:
					// Escape is taken by the manager only while the menu is open; otherwise it
					// falls through to the base dialog-key processing.
					if( this.MenuAgent.IsOpen )
                        return this.MenuAgent.ToolbarsManager.ProcessEscapeKey( false );
                    else
						break;

				case Keys.Return:
				case Keys.Left: 
				case Keys.Up: 
				case Keys.Right:
				case Keys.Down:
					
					// Return and the four arrow keys are always claimed here, so the base class
					// never sees them while this control has focus, whatever the manager returns.
					return this.MenuAgent.ToolbarsManager.ProcessNavigationKey( noModifierKeyData, false );				
			}

			return base.ProcessDialogKey( keyData );
		}
		#endregion // ProcessDialogKey

		#endregion // Overrides
	}

	#endregion // PopupMenuControlTrusted class
}
