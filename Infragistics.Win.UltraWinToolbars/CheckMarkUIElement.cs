namespace Infragistics.Win.UltraWinToolbars
{
	using System;
	using Infragistics.Win;
	using Infragistics.Win.Design;
	using Infragistics.Shared;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// UIElement representing a check mark on a menu or button context menu tool.
	/// </summary>
	public class CheckMarkUIElement : UIElement
	{
		private bool isActive;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
		private CheckMarkImageUIElement imageElement;

		internal CheckMarkUIElement( UIElement parentElement, UltraToolbarsManager toolbarsManager ) : base( parentElement )
		{	
			this.toolbarsManager = toolbarsManager;
		}

		/// <summary>
		/// Specifies which borders of the element are visible. Only valid for styled UIElements.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{	
				return Border3DSide.All;
			}
		}

		/// <summary>
		/// Specifies what kind of border the element has, if any. Only valid for styled UIElements.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get 
			{
				// The XP, 2003 and VS2005 styles draw a solid frame; the other styles use a soft
				// inset border.
				if ( this.toolbarsManager.IsXpOr2003OrVS2005Style )
					return UIElementBorderStyle.Solid;
				else
					return UIElementBorderStyle.InsetSoft;
			}
		}

		/// <summary>
		/// Invoked to initialize an appearance structure with the resolved values for the element.
		/// </summary>
		/// <param name="appearance">Uninitialized <see cref="AppearanceData"/> structure</param>
		/// <param name="requestedProps">Flags specifying which properties should be retrieved</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{			
			// Get this checkmark tool's menu.
			PopupMenuTool tool = null;

			// The tool is found through the parent's context; when no tool is found or it is not
			// on a menu, a null menu is passed on for resolution.
			ToolBase menuContext = this.Parent.GetContext( typeof( ToolBase ) ) as ToolBase;
			if (menuContext != null && menuContext.OwnerIsMenuInternal)
				tool = menuContext.OwningMenuInternal;

			// Get the resolved checkmark appearance.
			this.toolbarsManager.ResolveMenuItemCheckMarkAppearance( tool, ref appearance, ref requestedProps, this.isActive );
		}
		
		/// <summary>
		/// Indicates the logical role the element plays in the user interface.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				return StyleUtils.GetRole( this.toolbarsManager, StyleUtils.Role.MenuCheckMark );
			}
		}
		
		/// <summary>
		/// Invoked after the element's rect has been established or changed, giving the element an opportunity to set the positions of its child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			System.Drawing.Rectangle rect = this.Rect;
			System.Drawing.Rectangle bounds = rect;
			// The image is sized to the check mark bitmap rather than stretched to this element,
			// so a cell larger than the bitmap leaves a border around it.
			bounds.Size = this.toolbarsManager.CheckMarkBitmap.Size;
			// Children are cleared first so that repeated layout passes never add the same image
			// element twice.
			this.ChildElements.Clear();

			// Integer halving centres the image; an odd spare pixel goes to the right or bottom,
			// and a cell smaller than the bitmap gives a negative offset.
			bounds.Offset( ( rect.Width - bounds.Width ) / 2, ( rect.Height - bounds.Height ) / 2 );
			
			this.ImageElement.Rect = bounds;
			this.ChildElements.Add( this.ImageElement );
		}

		#region ImageElement

		internal CheckMarkImageUIElement ImageElement
		{
			get
			{
				// The image element is created once and reused on every layout, so it keeps the
				// bitmap held by the manager when first asked.
				if ( this.imageElement == null )
					this.imageElement = new CheckMarkImageUIElement( this, this.toolbarsManager.CheckMarkBitmap );
				return this.imageElement;
			}
		}

		#endregion

		#region Initialize

		/// <summary>
		/// Only the active flag is kept here; it is read when the check mark appearance is
		/// resolved.
		/// </summary>
		internal void Initialize( bool isActive )
		{
			this.isActive = isActive;
		}

		#endregion
	}
}
