namespace Infragistics.Win.UltraWinSchedule.MonthViewMulti
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	
	#region MonthScrollButtonUIElement Class

	/// <summary>
	/// MonthScrollButtonUIElement is a button ui element for the Month Scroll Buttons.
	/// </summary>
	public class MonthScrollButtonUIElement : ScrollButtonUIElement
	{
		#region Private Variables

		private	UltraMonthViewMultiBase monthViewMulti;
		private System.Windows.Forms.AccessibleObject  accessibleObject;
		private System.Windows.Forms.ScrollButton scrollType = System.Windows.Forms.ScrollButton.Left;

		/// <summary>
		/// Shared default appearance for all month scroll buttons: transparent back colour with
		/// control-text arrow and border colours.
		/// </summary>
		internal static AppearanceData defaultAppData;
		static MonthScrollButtonUIElement()
		{
			MonthScrollButtonUIElement.defaultAppData = new AppearanceData();
			MonthScrollButtonUIElement.defaultAppData.BackColor = System.Drawing.Color.Transparent;
			MonthScrollButtonUIElement.defaultAppData.ForeColor = System.Drawing.SystemColors.ControlText;
			MonthScrollButtonUIElement.defaultAppData.BorderColor = System.Drawing.SystemColors.ControlText;
		}
		#endregion // Private Variables
	
		#region Constructor
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">Parent of this element</param>
		/// <param name="scrollButtonType">previous or next</param>
		public MonthScrollButtonUIElement(UIElement parent, ScrollButton scrollButtonType) 
			: base(parent, scrollButtonType, 200, 500)
		{
			this.scrollType = scrollButtonType;

			// get the control which displays this element

			this.monthViewMulti = (UltraMonthViewMultiBase)this.ControlElement.UltraControl;

			this.PrimaryContext = scrollButtonType;		
        }

		#endregion // Constructor

		#region Overridden - ButtonStyle

		/// <summary>
		/// Returns the display style to use for layering buttons.
		/// </summary>
		public override UIElementButtonStyle ButtonStyle
		{
			get 
			{
				// The control's Default style is mapped to PopupSoftBorderless instead of being
				// passed through.
				UIElementButtonStyle buttonStyle = this.monthViewMulti.ButtonStyle;

				if (buttonStyle == UIElementButtonStyle.Default)
					return UIElementButtonStyle.PopupSoftBorderless;

				return buttonStyle;
			}
		}

		#endregion // Overridden - ButtonStyle

		#region Overridden - InitAppearance

		/// <summary>
		/// Called so the element can set properties in the appearance object and indicate which properties it is providing.
		/// The propFlags parameter must be set if any properties are set.
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedPropFlags"></param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedPropFlags)
		{
			// The control resolves its scroll button appearance first, so the base call below
			// fills only properties still unset.
			this.monthViewMulti.ResolveScrollButtonAppearance(ref appearance, ref requestedPropFlags);
			base.InitAppearance(ref appearance, ref requestedPropFlags);
		}
        #endregion // Overridden - InitAppearance

		#region Overridden - OnClick

		/// <summary>
		/// Invoked when the element is clicked
		/// </summary>
		protected override void OnClick()
		{
			base.OnClick();
			// check the state of the button to make sure it is pushed.
			// this will give a bit more flexibility to anyone who 
			// derives from the scroll button element and overrides it; 
			// so the pushed state won't always guarentee that the navigation 
			// will occur

			if( this.ButtonState == UIElementButtonState.MouseDownAndOver )
			{
				//tell the control to scroll its months in the direction of the scrollbutton
				this.monthViewMulti.ScrollMonths(this.scrollType);
				// if we can no longer scroll in this direction, disable the button
				//
				if (!this.monthViewMulti.CanScroll ( this.scrollType ) ) 
				{
					// Once the months can no longer scroll this way the button is disabled and
					// mouse capture released, so no further repeated clicks reach it.
					this.Enabled = false;
					this.ResetCaptureFlags();	
				}				
			}		
		}

		#endregion // Overridden - OnClick

		#region DrawTheme
		/// <summary>
		/// Handles drawing of the themed scroll button background.
		/// </summary>
		/// <param name="drawParams">Structure containing both the graphics and information used to draw.</param>
		/// <returns>True if the themed background has been drawn.</returns>
		protected override bool DrawTheme(ref UIElementDrawParams drawParams)
		{
			Infragistics.Win.UltraWinSchedule.ViewStyle currentViewStyle
				= this.monthViewMulti.ViewStyleResolved;

			// Returning false under these view styles skips the themed background and leaves the
			// non-themed drawing.
			if( currentViewStyle == Infragistics.Win.UltraWinSchedule.ViewStyle.Office2003 ||
				currentViewStyle == Infragistics.Win.UltraWinSchedule.ViewStyle.VisualStudio2005 )
				return false;
			return base.DrawTheme( ref drawParams );
		}

		#endregion // DrawTheme

		#region Overridden properties

		#region BaseArrowSizeOnSystemSize
		/// <summary>
		/// Indicates whether the arrow size should be sized off of the system sizes.
		/// Returning false will result in the ArrowBaseSize.ArrowHeight property of
		/// of the monthViewMulti property of the ControlElement property of this element
		/// being used to obtain the height.
		/// </summary>
		protected override bool BaseArrowSizeOnSystemSize
		{
			get
			{
				return false;
			}
		}

		#endregion BaseArrowSizeOnSystemSize

		#endregion // Overridden properties


		#region Accessibility

		/// <summary>
		/// Gets a value indicating whether the element is exposed in automation client accessibility support.
		/// </summary>
		/// <returns>
		/// True if the element is exposed as an accessible object, otherwise false. Default is false.
		/// </returns>
		public override bool IsAccessibleElement
		{ 
			get { return true; }
		}

		/// <summary>
		/// Gets AccessibleObject
		/// </summary>
		public override System.Windows.Forms.AccessibleObject AccessibilityInstance
		{
			get
			{
				if (accessibleObject == null)
				{
                    if (null != this.monthViewMulti)
					    accessibleObject = this.monthViewMulti.CreateAccessibilityInstance(this);
                    else
						accessibleObject = new MonthScrollButtonAccessibleObject(this).AccessibleObject;
				}

				return accessibleObject;
			}
		}

		#region UIRole
		/// <summary>
		/// Returns the UIRole that is associated with this UIElement instance.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				// get the control that displays this element
				UltraMonthViewMultiBase ultraMonthViewMulti = UltraMonthViewMultiBase.GetMonthViewMultiBase(this.Control);

				// get the control role
				UltraMonthViewMultiBaseRole containingControlRole = ultraMonthViewMulti != null ? ultraMonthViewMulti.ComponentRole as UltraMonthViewMultiBaseRole : null;

				// get the UIRole instance for this UIElement instance from the control role.
				return containingControlRole != null ? containingControlRole.GetRole(MonthViewMultiBaseApplicationStylingRole.MonthViewMultiScrollButton) : null;
			}
		}
		#endregion // UIRole

		/// <summary>
		/// Encapsulates a MonthScrollButtonUIElement to be used in Accessibility
		/// </summary>
		public class MonthScrollButtonAccessibleObject : AccessibleObjectWrapper
		{
			#region Private Members

			private MonthScrollButtonUIElement monthScrollButtonUIElement;
			// Cache the value since it will not change for the life of the element
			private ScrollButton scrollButtonType;

			#endregion // Private Members

			#region Constructor
			/// <summary>
			/// Initializes a new instance of the MonthScrollButtonAccessibleObject class.
			/// </summary>
			public MonthScrollButtonAccessibleObject(MonthScrollButtonUIElement monthScrollButtonUIElement)
			{
				if (monthScrollButtonUIElement == null)
					throw new ArgumentNullException("scrollButton");
				
				this.monthScrollButtonUIElement = monthScrollButtonUIElement;

				// Cache the value since it will not change for the life of the element
				this.scrollButtonType = monthScrollButtonUIElement.ScrollButtonType;
			}
 
			#endregion // Constructor

			#region AccessibleObject Overrides

			#region Bounds

			/// <summary>
			/// Gets the location of the accessible object.
			/// </summary>
			public override Rectangle Bounds
			{
				get 
				{ 
					UIElement element = this.MonthScrollButtonUIElement;
					if (element == null)
						return Rectangle.Empty;

					Control control = element.Control;
					if (control == null || !control.IsHandleCreated)
						return Rectangle.Empty;

					Rectangle boundsRect = element.ClipRect;
					return control.RectangleToScreen(boundsRect);
				}
			}

			#endregion // Bounds

			#region DefaultAction

			/// <summary>
			/// Gets the string describing the default action of the object. Not all objects have a default action.
			/// </summary>
			public override string DefaultAction
			{
				get 
				{
					switch (this.ScrollButtonType)
					{
						case ScrollButton.Left:
							// displayer - Clicks the MonthScrollButton to display the previous month.
							return Shared.SR.GetString("Accessible_DefaultAction_ScrollPrevious");

						case ScrollButton.Right:
							// displayer - Clicks the MonthScrollButton to display the next calendar month.
							return Shared.SR.GetString("Accessible_DefaultAction_ScrollNext");
						default:
							return string.Empty;
					}
				}
			}
			#endregion // DefaultAction

			#region Description

			/// <summary>
			/// Gets the description of the AccessibleObject.
			/// </summary>
			public override string Description
			{
				get
				{
					return null;
				}
			}

			#endregion // Description

			#region DoDefaultAction

			/// <summary>
			/// Performs the default action associated with the accessible object.
			/// </summary>
			public override void DoDefaultAction()
			{
				UltraMonthViewMultiBase monthViewMulti = this.MonthScrollButtonUIElement.monthViewMulti;

				if ( null == monthViewMulti )
					return;

				// If the element is disabled, ignore
				if (!this.MonthScrollButtonUIElement.Enabled)
					return;

				// If we are not supposed to execute the click yet, ignore
				if (!this.MonthScrollButtonUIElement.CanClickButton)
					return;

				monthViewMulti.ScrollMonths(this.ScrollButtonType);
			}

			#endregion // DoDefaultAction

			#region GetChild

			/// <summary>
			/// Returns an AccessibleObject that represents the accessible child corresponding to the specified index.
			/// </summary>
			/// <param name="index"></param>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject GetChild(int index)
			{
				return null;
			}

			#endregion // GetChild

			#region GetChildCount

			/// <summary>
			/// Returns the number of children belonging to an accessible object.
			/// </summary>
			/// <returns></returns>
			public override int GetChildCount()
			{
				return 0;
			}

			#endregion // GetChildCount

			#region GetFocused

			/// <summary>
			/// Returns the currently focused child, if any.
			/// </summary>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject GetFocused()
			{
				return null;
			}

			#endregion // GetFocused

			#region GetMarshallingControl
			/// <summary>
			/// Returns the control to use to marshal on when executing on some non-UI thread
			/// </summary>
			/// <returns></returns>
			protected override Control GetMarshallingControl()
			{
				return this.MonthScrollButtonUIElement.Control;
			}
			#endregion // GetMarshallingControl
			
			#region GetSelected

			/// <summary>
			/// Returns the selected item.
			/// </summary>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject GetSelected()
			{
				return null;
			}

			#endregion // GetSelected

			#region Help

			/// <summary>
			/// Gets a description of what the object does or how the object is used.
			/// </summary>
			public override string Help
			{
				get
				{
					return null;
				}
			}

			#endregion // Help

			#region HitTest

			/// <summary>
			/// Returns the child object at the specified screen coordinates.
			/// </summary>
			/// <param name="x"></param>
			/// <param name="y"></param>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject HitTest(int x, int y)
			{
				return base.HitTest (x, y);
			}

			#endregion // HitTest

			#region Name
			/// <summary>
			/// Gets or sets the name of the accessible object.
			/// </summary>
			public override string Name
			{
				get
				{
					string result = base.Name;

					if (result == null)
					{
						// Anything but Left is named as the next button.
						if (this.MonthScrollButtonUIElement.ScrollButtonType != ScrollButton.Left)            
						{
							// displayer - Next
							return Shared.SR.GetString("Accessible_Name_ScrollNext");
						}
						else
						{
							// displayer - Previous
							return Shared.SR.GetString("Accessible_Name_ScrollPrevious");						
						}
					}
					return result;
				}
				set
				{
					base.Name = value;
				}
			}
			#endregion // Name

			#region Navigate

			/// <summary>
			/// Navigates to another accessible object.
			/// </summary>
			/// <param name="navdir"></param>
			/// <returns></returns>
			public override System.Windows.Forms.AccessibleObject Navigate(AccessibleNavigation navdir)
			{
				AccessibleObject result = null;

				UltraMonthViewMultiBase monthViewMulti = this.MonthScrollButtonUIElement.monthViewMulti;

				if ( null == monthViewMulti )
					return null;

				// Determine whether this is the previous or the next scroll button
				bool isScrollTypePrevious = ( this.ScrollButtonType == ScrollButton.Left );
				// Only Left counts as previous; every other scroll type is treated as next.
				bool isScrollTypeNext = ( !isScrollTypePrevious );
				
				switch(navdir) 
				{
					case AccessibleNavigation.Right:
						if ( isScrollTypePrevious )
						{
							result = monthViewMulti.GetMonthScrollButtonAccessibleObject(ScrollButton.Right);
						}
						break;				
					case AccessibleNavigation.Left:
						if ( isScrollTypeNext )
						{
							result = monthViewMulti.GetMonthScrollButtonAccessibleObject(ScrollButton.Left);
						}
						break;
					case AccessibleNavigation.Next:
						if ( isScrollTypePrevious )
						{
							VisibleMonths visibleMonths = monthViewMulti.VisibleMonths;
							VisibleMonth visibleMonth = visibleMonths[0,0];
							result = visibleMonth.AccessibilityObject;
						}
						break;
					case AccessibleNavigation.Previous:
						if ( isScrollTypeNext )
						{
							result = monthViewMulti.GetScrollButtonPreviousAccessibleObject();
						}
						break;
					case AccessibleNavigation.Up:
						break;
					case AccessibleNavigation.Down:
						// Down goes to the month below the button: the first month for the
						// previous button, the top-right month for the next button.
						VisibleMonths visibleMonths1 = monthViewMulti.VisibleMonths;

						if ( isScrollTypePrevious )
						{
							VisibleMonth visibleMonth = visibleMonths1[0,0];
							result = visibleMonth.AccessibilityObject;
						}
						else
						{
							Size visibleMonthSize1 = monthViewMulti.MonthDimensionsResolved;
							VisibleMonth visibleMonth = visibleMonths1[0, visibleMonthSize1.Width - 1];
							result = visibleMonth.AccessibilityObject;
						}
						break;
				}

				return result;
			}

			#endregion // Navigate

			#region Parent

			/// <summary>
			/// Gets the parent of an accessible object.
			/// </summary>
			public override System.Windows.Forms.AccessibleObject Parent
			{
				get 
				{
					System.Windows.Forms.Control control = this.MonthScrollButtonUIElement.Control;
					if (control == null || !control.IsHandleCreated)
						return null;

					return this.MonthScrollButtonUIElement.Control.AccessibilityObject;
				}
			}
			#endregion // Parent

			#region Role

			/// <summary>
			/// Gets the role of this accessible object.
			/// </summary>
			public override AccessibleRole Role
			{
				get { return AccessibleRole.PushButton; }
			}
			#endregion // Role

			#region Select

			/// <summary>
			/// Modifies the selection or moves the keyboard focus of the accessible object.
			/// </summary>
			/// <param name="flags"></param>
			public override void Select(AccessibleSelection flags)
			{
				// do nothing 
			}
			#endregion // Select

			#region State

			/// <summary>
			/// Gets the state of the accessible object.
			/// </summary>
			public override AccessibleStates State
			{
				get
				{
					AccessibleStates result = AccessibleStates.None;

					// Check if enabled
					if (!this.MonthScrollButtonUIElement.Enabled)
						result |= AccessibleStates.Unavailable;
					else
						if (null != this.monthScrollButtonUIElement.monthViewMulti && false == this.monthScrollButtonUIElement.monthViewMulti.ScrollButtonsVisible)
							result |= AccessibleStates.Invisible;

					// Check if it is not visible
					if (this.Bounds.IsEmpty)
						result |= AccessibleStates.Offscreen;

					return result;
				}
			}
			#endregion // State

			#region Value

			/// <summary>
			/// Gets or sets the state of the accessible object.
			/// </summary>
			public override string Value
			{
				get
				{
					return string.Empty;
				}
				set
				{
					// do nothing 
				}
			}
			#endregion // Value

			#endregion // AccessibleObject Overrides

			#region Properties
			#region MonthScrollButtonUIElement
			internal MonthScrollButtonUIElement MonthScrollButtonUIElement
			{
				get { return this.monthScrollButtonUIElement; }
			}
			#endregion // MonthScrollButtonUIElement

			// Cache the value since it will not change for the life of the element
			#region ScrollButtonType
			internal ScrollButton ScrollButtonType
			{
				get { return this.scrollButtonType; }
			}
			#endregion // ScrollButtonType

			#endregion // Properties
		}
		#endregion // Accessibility
	}

	#endregion // MonthScrollButtonUIElement Class
}
