using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Infragistics.Win
{
	/// <summary>
	/// UIElement for displaying a header in an UltraGrid.
	/// </summary>
	public class HeaderUIElementBase : AdjustableUIElement
	{
		private bool mouseEnteredElem = false;

		/// <summary>
		/// Initializes a new <b>HeaderUIElement</b>.
		/// </summary>
		/// <param name="parent">Parent of the HeaderCaptionUIElement</param>
		/// <param name="supportsLeftRightAdjustments">Is resizing left and right supported</param>
		/// <param name="supportsUpDownAdjustments">Is resizing up and down supported</param>
		public HeaderUIElementBase(UIElement parent, bool supportsLeftRightAdjustments, bool supportsUpDownAdjustments) 
			: base(parent, supportsLeftRightAdjustments, supportsUpDownAdjustments)
		{			
		}

		/// <summary>
		/// Called when the mouse moves over the UIElement.
		/// </summary>
		protected internal override void OnMouseEnter()
		{
			this.mouseEnteredElem = true;

			if ( this.ActiveThemeMouseTracking && this.ControlElement.UltraControl.SupportThemes )
				this.Invalidate();
		}

		/// <summary>
		/// Called when the mouse leaves the UIElement.
		/// </summary>
		protected internal override void OnMouseLeave()
		{
			this.mouseEnteredElem = false;

			if ( this.ActiveThemeMouseTracking && this.ControlElement.UltraControl.SupportThemes )
				this.Invalidate();
		}

		/// <summary>
		/// Used for header elements to turn on themes support for mouse tracking.
		/// </summary>
		protected virtual bool ActiveThemeMouseTracking
		{
			get
			{
				// By default return false.
				// 
				return false;
			}
		}

		/// <summary>
		/// Returns header state for use with themes. This member is used by member functions
		/// who care about theme header states. Basically they don't have to worry about all the
		/// heuristics.
		/// </summary>
		protected virtual UIElementButtonState HeaderState 
		{
			get 
			{ 
				if ( !this.ActiveThemeMouseTracking )
					return UIElementButtonState.Normal; 
				
				UIElementButtonState state = !this.mouseEnteredElem ? UIElementButtonState.Normal : UIElementButtonState.MouseOverButton;
				
				ControlUIElementBase element = this.ControlElement;
				if ( null != element && ( this == element.ElementWithMouseCapture ) )
					state = UIElementButtonState.MouseDownAndOver;

				// If the control has mouse capture for another element then
				// just return normal.
				//
				if ( UIElementButtonState.Normal != state )
				{
					Control ctrl = null != element ? element.Control : null;

					if ( null != ctrl )
					{
						if ( ctrl.Capture && this != element.ElementWithMouseCapture )
							state = UIElementButtonState.Normal;
						
						if ( UIElementButtonState.Normal != state )
						{
							// Only do this at runtime.
							//
							ISite site = ctrl.Site;
							if ( null != site && site.DesignMode )
								state = UIElementButtonState.Normal;
						}
					}
				}

				return state;
			}	
		}


		/// <summary>
		/// Draws button using themes.
		/// </summary>
		/// <param name="drawParams">Draw parameters</param>
		/// <returns>True if drawing theme buttons is supported. False otherwise.</returns>
		protected override bool DrawTheme(ref UIElementDrawParams drawParams)
		{
			if ( HeaderStyle.Standard == this.HeaderStyle || HeaderStyle.WindowsXPCommand == this.HeaderStyle )
				return false;

			ThemedHeader.HeaderItemType itemType = this.RequiresSeparator ? ThemedHeader.HeaderItemType.Normal : ThemedHeader.HeaderItemType.NormalAlongDivider;
			return XPThemes.Header.DrawHeaderItem(itemType, ref drawParams, this.Rect, drawParams.InvalidRect, this.HeaderState);
		}

		/// <summary>
		/// Indicates whether the <em>separator</em> on the right side of the header should
		/// be drawn. True indicates that the <em>separator</em> should be drawn.
		/// </summary>
		protected virtual bool RequiresSeparator
		{
			get
			{
				return false;
			}
		}
		
		/// <summary>
		/// Returns false for supporting adjustment.
		/// </summary>
		public override bool Adjustable
		{
			get
			{
				return false;
			}
		}

        protected virtual HeaderStyle HeaderStyle
        {
            get
            {
                return Infragistics.Win.HeaderStyle.Default;
            }
        }

		/// <summary>
		/// Initializes the appearance used for this element.
		/// </summary>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if(this.HeaderStyle == Infragistics.Win.HeaderStyle.WindowsXPCommand)
			{
				ButtonUIElementBase.ResolveWindowsXPCommandButtonAppearance( ref appearance,
					ref requestedProps, this.HeaderState );
			}
		}

		/// <summary>
		/// Draws the elements borders.
		/// </summary>
		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
			HeaderStyle headerStyle = this.HeaderStyle;

			switch ( headerStyle )
			{
				case HeaderStyle.WindowsXPCommand:
					drawParams.DrawButtonBorders( UIElementButtonStyle.WindowsXPCommandButton, this.HeaderState );
					break;
				case HeaderStyle.Default:
				case HeaderStyle.Standard:
				case HeaderStyle.XPThemed:
					base.DrawBorders(ref drawParams);
					break;
			}
		}

		/// <summary>
		/// Returns the rectangle inside the borders.
		/// </summary>
		public override Rectangle RectInsideBorders
		{
			get 
			{ 
				if ( this.HeaderStyle == HeaderStyle.WindowsXPCommand )
				{
					UIElementBorderWidths borders = DrawUtility.CalculateButtonBorderWidths(
						UIElementButtonStyle.WindowsXPCommandButton,
						UIElementButtonState.Normal,
						Border3DSide.All,
						this,
						true );

					Rectangle rect = this.Rect;

					return new Rectangle(
						rect.Left + borders.Left,
						rect.Top + borders.Top,
						rect.Width - borders.Right - borders.Left,
						rect.Height - borders.Top - borders.Bottom );
				}

				return base.RectInsideBorders;			
			}
		}
	}
}
