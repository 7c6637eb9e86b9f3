/*
 * Adapts IUltraControl for a value list drop down so that it can borrow its owner's look. Mouse
 * enter and leave notifications go to both the drop down and the owner. Flat mode, theme support,
 * the draw, creation and cursor filters, and the component role all come from the owner. The
 * selection manager and default cursor come from the drop down.
 */
namespace Infragistics.Win
{
	internal class ValueListDropDownUltraControl : IUltraControl
	{
		ValueListDropDown dropDown;
		IUltraControl dropDownUltraControl;
		IUltraControl ownerUltraControl;

		/// <summary>
		/// A null ownerUltraControl falls back to the drop down, so every forwarding member can use
		/// the owner without a null check. In that case each mouse notification reaches the drop
		/// down twice.
		/// </summary>
		internal ValueListDropDownUltraControl( ValueListDropDown dropDown, IUltraControl ownerUltraControl )
		{
			this.dropDown = dropDown;
			this.dropDownUltraControl = dropDown;

			// We need to make sure that ownerUltraControl is non-null.
			this.ownerUltraControl = ownerUltraControl ?? dropDownUltraControl;

		}

		public void FireMouseEnterElement( UIElementEventArgs e )
		{
			// The drop down is notified before the owner.
			this.dropDownUltraControl.FireMouseEnterElement( e );
			this.ownerUltraControl.FireMouseEnterElement( e );
		}

		public void FireMouseLeaveElement( UIElementEventArgs e )
		{
			this.dropDownUltraControl.FireMouseLeaveElement( e );
			this.ownerUltraControl.FireMouseLeaveElement( e );
		}

		public bool IsFlatMode
		{
			get
			{
				return this.ownerUltraControl.IsFlatMode;
			}
		}

		public bool SupportThemes
		{
			get
			{
				return this.ownerUltraControl.SupportThemes;
			}
		}

		public IUIElementDrawFilter DrawFilter 
		{
			get
			{
				return this.ownerUltraControl.DrawFilter;
			}
		}

		public IUIElementCreationFilter CreationFilter 
		{
			get
			{
				return this.ownerUltraControl.CreationFilter;
			}
		}

        public IUIElementCursorFilter CursorFilter 
        {
            get
            {
                return this.ownerUltraControl.CursorFilter;
            }
        }
        
        public ISelectionManager SelectionManager
		{
			get
			{
				return this.dropDownUltraControl.SelectionManager;
			}
		}

		public System.Windows.Forms.Cursor DefaultCursor
		{
			get
			{
				return this.dropDownUltraControl.DefaultCursor;
			}
		}

		#region ComponentRole

		public Infragistics.Win.AppStyling.ComponentRole ComponentRole
		{
			get
			{
				return this.ownerUltraControl.ComponentRole;
			}
		}

		#endregion //ComponentRole

    }
}
