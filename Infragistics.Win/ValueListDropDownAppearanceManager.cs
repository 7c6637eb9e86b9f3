using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
	/// <summary>
	/// This class manages the process of resolving appearance settings for the value list drop down UI elements.
	/// </summary>
	internal class ValueListDropDownAppearanceManager
	{
		private ValueListDropDown control = null;

		internal ValueListDropDownAppearanceManager( ValueListDropDown control )
		{
			this.control = control;
		}

		#region BackgroundPropFlags

		public static AppearancePropFlags BackgroundPropFlags
		{
			get
			{
				return 
					AppearancePropFlags.BackColor |
					AppearancePropFlags.BackColorAlpha |
					AppearancePropFlags.BackColorDisabled |
					AppearancePropFlags.BackColor2 |
					AppearancePropFlags.BackColorDisabled2 |
					AppearancePropFlags.BackGradientStyle |
					AppearancePropFlags.BackHatchStyle |
					AppearancePropFlags.BackGradientAlignment;
			}
		}
		#endregion //BackgroundPropFlags

		#region ForegroundPropFlags

		public static AppearancePropFlags ForegroundPropFlags
		{
			get 
			{ 
				return 
					AppearancePropFlags.ForeColor |
					AppearancePropFlags.ForegroundAlpha |
					AppearancePropFlags.ForeColorDisabled; 
			}
		}
		#endregion //ForegroundPropFlags

		#region ImageBackgroundPropFlags

		public static AppearancePropFlags ImageBackgroundPropFlags
		{
			get
			{ 
				return 
					AppearancePropFlags.ImageBackgroundOrigin |
					AppearancePropFlags.ImageBackgroundStyle |
					AppearancePropFlags.ImageBackground |
					AppearancePropFlags.ImageBackgroundAlpha |
					AppearancePropFlags.ImageBackgroundStretchMargins |
					AppearancePropFlags.ImageBackgroundDisabled;
			}
		}
		#endregion //ImageBackgroundPropFlags

		#region ImagePropFlags

		public static AppearancePropFlags ImagePropFlags
		{
			get
			{ 
				return 
					AppearancePropFlags.ImageHAlign |
					AppearancePropFlags.ImageVAlign |
					AppearancePropFlags.Image |
					AppearancePropFlags.ImageAlpha;
			}
		}
		#endregion //ImagePropFlags

		#region TextPropFlags

		public static AppearancePropFlags TextPropFlags
		{
			get 
			{ 
				return 
					AppearancePropFlags.TextHAlign |
					AppearancePropFlags.TextVAlign |
					AppearancePropFlags.TextTrimming;
			}
		}
		#endregion // TextPropFlags

		#region BorderPropFlags

		public static AppearancePropFlags BorderPropFlags
		{
			get
			{ 
				return 
					AppearancePropFlags.BorderColor |
					AppearancePropFlags.BorderAlpha |
					AppearancePropFlags.BorderColor3DBase;
			}
		}
		#endregion // BorderPropFlags

        #region ResolveValueListItemAppearance

        // Resolves the appearance of a value list item element. This needs
        // to be thread safe for supporting multi threaded paint.
        //
        public void ResolveValueListItemAppearance( ValueListItemUIElement valueListItemElement, ref AppearanceData appData, AppearancePropFlags requestedProps )
		{
			ValueListItem valueListItem = valueListItemElement != null ? valueListItemElement.ValueListItem : null;

			if ( valueListItemElement != null )
			{
				// ListIndex is compared with the highlight row, which includes the MRU rows, so
				// only that one copy of the item is drawn highlighted.
				bool isHighlighted = this.control.HighlightItemIndex == valueListItemElement.ListIndex;

				if ( isHighlighted )
				{
					// --------------------------------------------------------------------------
					ValueList valueList = null != valueListItem ? valueListItem.ValueList : null;
					IValueListOwner owner = null != valueList ? valueList.Owner : null;
					AppStyling.ResolutionOrderInfo orderInfo;
					//
					AppStyling.UIRole role = AppStyling.StyleUtilities.GetRole( owner, "ValueListItem", out orderInfo );

					// The style role is applied first, so the system highlight colours below only
					// fill properties that the style left unset.
					if ( orderInfo.UseStyleBefore || orderInfo.UseStyleAfter )
					{
						if ( null != role )
							role.ResolveAppearance( ref appData, ref requestedProps, AppStyling.RoleState.Selected );
					}
					// --------------------------------------------------------------------------

					AppearancePropFlags flag;

					flag = AppearancePropFlags.BackColor;
					if ( ( flag & requestedProps ) == flag && ! appData.HasPropertyBeenSet( flag ) )
					{
						appData.BackColor = SystemColors.Highlight;
						// Each property that is filled here is removed from the request, so the
						// value list appearance merged later cannot override it.
						requestedProps &= ~flag;
					}


					flag = AppearancePropFlags.ForeColor;
					if ( ( flag & requestedProps ) == flag && ! appData.HasPropertyBeenSet( flag ) )
					{
						appData.ForeColor = SystemColors.HighlightText;
						requestedProps &= ~flag;
					}


					// Prevent distorted borders in the highlighted item
					//
					flag = AppearancePropFlags.BorderColor;
					if ( ( flag & requestedProps ) == flag && ! appData.HasPropertyBeenSet( flag ) )
					{
						// A transparent border keeps the highlight fill from being framed by the
						// normal item border.
						appData.BorderColor = Color.Transparent;
						requestedProps &= ~flag;
					}
				}
			}

			// Call GetResolvedAppearance on ValueList
			AppearanceData columnResolveData = ValueList.GetResolvedAppearance( valueListItem, valueListItem.ValueList, requestedProps );

			AppearanceData.Merge( ref appData, ref columnResolveData, ref requestedProps );
        }
        #endregion //ResolveValueListItemAppearance

        /// <summary>
		/// Retrieves the resolved appearance for the drop down.
		/// </summary>
		public void ResolveValueListAppearance( ref AppearanceData appData, AppearancePropFlags requestedProps )
		{
			// Call GetResolvedAppearance on ValueList
			AppearanceData resolveData = ValueList.GetResolvedAppearance( null, this.control.ValueList, requestedProps );
			AppearanceData.Merge( ref appData, ref resolveData, ref requestedProps );
		}

        /// <summary>
        /// Applied last, as fallbacks: each default fills only a requested property still unset and
        /// then takes it off the request.
        /// </summary>
        internal void ResolveAppearanceUltimateDefaults(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            AppearancePropFlags flag;

            flag = AppearancePropFlags.BackColor;
            if ((flag & requestedProps) == flag && appData.HasPropertyBeenSet(flag) == false)
            {
                appData.BackColor = SystemColors.Window;
                requestedProps &= ~flag;
            }

            flag = AppearancePropFlags.ForeColor;
            if ((flag & requestedProps) == flag && appData.HasPropertyBeenSet(flag) == false)
            {
                appData.ForeColor = SystemColors.WindowText;
                requestedProps &= ~flag;
            }

            flag = AppearancePropFlags.BorderColor;
            if ((flag & requestedProps) == flag && appData.HasPropertyBeenSet(flag) == false)
            {
                appData.BorderColor = SystemColors.WindowText;
                requestedProps &= ~flag;
            }

            flag = AppearancePropFlags.TextHAlign;
            if ((flag & requestedProps) == flag && appData.HasPropertyBeenSet(flag) == false)
            {
                appData.TextHAlign = Win.HAlign.Left;
                requestedProps &= ~flag;
            }

            flag = AppearancePropFlags.TextVAlign;
            if ((flag & requestedProps) == flag && appData.HasPropertyBeenSet(flag) == false)
            {
                appData.TextVAlign = Win.VAlign.Middle;
                requestedProps &= ~flag;
            }
        }

		// These methods align text if the text is smaller then its containing rect.
		internal static void AdjustRectHorizontal( Rectangle outerRect, ref Rectangle innerRect, HAlign hAlign )
		{
			// Get the horizontal extent of the string rect.
			int		hExtent = innerRect.Width;

			// Only align if the string rect is smaller then the store rect.
			if ( hExtent < outerRect.Width )
			{
				switch ( hAlign )
				{
					// If aligned left, our job is done since the string already starts at the left of the store rect.
					// Adjust it if it doesn't.
					case HAlign.Left:
						// Called only when the inner rect is narrower, so a wider text keeps its X
						// position whatever the alignment.
						innerRect.X = outerRect.X;
						break;

						// If aligned center, take the middle of the cell interior.
					case HAlign.Center:
						int middle  = outerRect.Left + outerRect.Width / 2;
						// Integer division. For example, outer X 10 and width 101 with inner width
						// 31 gives middle 60 and X 45.
						innerRect.X = middle - ( hExtent / 2 );
						break;

						// if aligned right, writing backwards from the right is simple. 
					case HAlign.Right:
						innerRect.X = outerRect.Right - hExtent;
						break;
				}
			}
		}

		internal static void AdjustRectVertical( Rectangle outerRect, ref Rectangle innerRect, VAlign vAlign )
		{
			// Get the vertical extent of the string rect.
			int		vExtent = innerRect.Height;

			// Only align if the string rect is smaller then the store rect.
			if ( vExtent < outerRect.Height )
			{
				// As in the horizontal case, content taller than the outer rect keeps its
				// position.
				switch (vAlign)
				{
						// If aligned top, our job is done since the string already starts at the top of the store rect.
						// Adjust it if it doesn't.
					case VAlign.Top:
						innerRect.Y = outerRect.Y;
						break;

						// If aligned middle, take the middle of the cell interior.
					case VAlign.Middle:
						int middle  = outerRect.Top + outerRect.Height / 2;
						// Integer halves. For example, outer top 0 and height 20 with inner height
						// 13 gives Y 4, leaving 3 pixels below.
						innerRect.Y = middle - ( vExtent / 2 );
						break;

						// if aligned bottom, writing backwards from the bottom is simple. 
					case VAlign.Bottom:
						innerRect.Y = outerRect.Bottom - vExtent;
						break;
				}
			}
		}
	}
}
