namespace Infragistics.Win.UltraWinToolbars
{
	/// <summary>
	/// A class that is used to resolve the resultant value of various UltraToolbarsManager and UltraToolbar settings.
	/// Ultratoolbar Settings take precedence over the UltraToolbarsManager Settings, followed by Developer provided Style, and then Default Value. 
	/// </summary>
	public class ToolbarSettingsResolved
	{
		#region ToolbarSettingsResolved


		UltraToolbar toolbar;
		internal ToolbarSettingsResolved(UltraToolbar toolbar) 
		{
			this.toolbar = toolbar;
		}



		#endregion

		#region AllowCustomizeResolved

		/// <summary>
		/// Determines whether the user can use the context menu to customize a tool or to show the Customize dialog box to customize the toolbars (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false</value>
		/// <seealso cref="P:Infragistics.Win.UltraWinToolbars.ButtonTool.IsCustomizable"/>
		/// <seealso cref="P:Infragistics.Win.UltraWinToolbars.UltraToolbarsManager.ShowQuickCustomizeButton"/>
		/// <seealso cref="P:Infragistics.Win.UltraWinToolbars.ToolbarSettings.AllowCustomize"/>
		public bool AllowCustomizeResolved 
		{
			get 
			{
			    // The design-time rules run before the settings chain. An inherited toolbar is
			    // locked even while customizing, because the Inherited check comes first.
			    if ( this.toolbar.ToolbarsManager.IsDesignMode )
				{
					// at design-time if this toolbar is inherited then it does not allow customizing
					//
					if ( this.toolbar.Inherited )
						return false;

					// at design-time if we are in the process of customizing then allow customizing
					//
					if ( this.toolbar.ToolbarsManager.Customizing )
						return true;
				}

				// This is only the last fallback. An explicit True in the toolbar or manager
				// settings still allows customizing in task panes.
				bool defaultVal = true;

				// toolbars and tools in taskpanes can't be customized by default
				if ( this.toolbar is UltraTaskPaneToolbar ||
					 this.toolbar.OwningTaskPaneToolbar != null )
					defaultVal = false;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.AllowCustomize,
					this.toolbar.ToolbarsManager.ToolbarSettings.AllowCustomize,
					defaultVal);
            }
		}
		#endregion //AllowCustomizeResolved

		#region AllowDockTopResolved

		/// <summary>
		/// Determines whether tools associated with this toolbar can be docked to the top (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false</value>
		/// <seealso cref="AllowDockTopResolved"/>
		/// <seealso cref="ToolbarSettings.AllowDockTop"/>
		public bool AllowDockTopResolved 
		{
			get 
			{
				// The popup control container toolbar is never allow to dock
				// (i.e. not allow to get a top level parent its not owned by).
				//
				if ( this.toolbar.TearawayToolOwner is PopupControlContainerToolBase )
					return false;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.AllowDockTop,
					this.toolbar.ToolbarsManager.ToolbarSettings.AllowDockTop,
					true);
			}
		}
		#endregion //AllowDockTopResolved

		#region AllowDockBottomResolved

		/// <summary>
		/// Determines whether tools associated with this toolbar can be docked to the bottom (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false</value>
		/// <seealso cref="AllowDockBottomResolved"/>
		/// <seealso cref="ToolbarSettings.AllowDockBottom"/>
		public bool AllowDockBottomResolved 
		{
			get 
			{
				// The popup control container toolbar is never allow to dock
				// (i.e. not allow to get a top level parent its not owned by).
				//
				if ( this.toolbar.TearawayToolOwner is PopupControlContainerToolBase )
					return false;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.AllowDockBottom,
					this.toolbar.ToolbarsManager.ToolbarSettings.AllowDockBottom,
					true);
			}
		}
		#endregion //AllowDockBottomResolved

		#region AllowDockLeftResolved

		/// <summary>
		/// Determines whether tools associated with this toolbar can be docked to the left (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false</value>
		/// <seealso cref="AllowDockLeftResolved"/>
		/// <seealso cref="ToolbarSettings.AllowDockLeft"/>
		public bool AllowDockLeftResolved 
		{
			get 
			{
				// The popup control container toolbar is never allow to dock
				// (i.e. not allow to get a top level parent its not owned by).
				//
				if ( this.toolbar.TearawayToolOwner is PopupControlContainerToolBase )
					return false;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.AllowDockLeft,
					this.toolbar.ToolbarsManager.ToolbarSettings.AllowDockLeft,
					true);
			}
		}
		#endregion //AllowDockLeftResolved

		#region AllowDockRightResolved

		/// <summary>
		/// Determines whether tools associated with this toolbar can be docked to the right (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false</value>
		/// <seealso cref="AllowDockRightResolved"/>
		/// <seealso cref="ToolbarSettings.AllowDockRight"/>
		public bool AllowDockRightResolved 
		{
			get 
			{
				// The popup control container toolbar is never allow to dock
				// (i.e. not allow to get a top level parent its not owned by).
				//
				if ( this.toolbar.TearawayToolOwner is PopupControlContainerToolBase )
					return false;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.AllowDockRight,
					this.toolbar.ToolbarsManager.ToolbarSettings.AllowDockRight,
					true);
			}
		}
		#endregion //AllowDockRightResolved

		#region AllowFloatingResolved

		/// <summary>
		/// Determines whether tools associated with this toolbar can be floated (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false</value>
		/// <seealso cref="AllowFloatingResolved"/>
		/// <seealso cref="ToolbarSettings.AllowFloating"/>
		public bool AllowFloatingResolved 
		{
			get 
			{
				// if this toolbar is inherited then it does not allow tools to float
				//
				if (this.toolbar.ToolbarsManager.IsDesignMode && this.toolbar.Inherited)
					return false;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.AllowFloating,
					this.toolbar.ToolbarsManager.ToolbarSettings.AllowFloating,
					true);
			}
		}
		#endregion //AllowFloatingResolved

		#region AllowHidingResolved

		/// <summary>
		/// Determines whether tools associated with this toolbar can be hidden when the toolbars are customized.
		/// </summary>
		/// <seealso cref="AllowHidingResolved"/>
		/// <seealso cref="ToolbarSettings.AllowHiding"/>
		public bool AllowHidingResolved 
		{
			get 
			{
				// if this toolbar is inherited then it does not allow tools to be hidden
				//
				if (this.toolbar.ToolbarsManager.IsDesignMode)
					return !this.toolbar.Inherited;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.AllowHiding,
					this.toolbar.ToolbarsManager.ToolbarSettings.AllowHiding,
					true);
			}
		}
		#endregion //AllowHidingResolved

		#region BorderStyleDockedResolved

		/// <summary>
		/// Determines or specifies the border style for this toolbar when docked.
		/// </summary>
		public UIElementBorderStyle BorderStyleDockedResolved 
		{
			get 
			{
				if ( this.toolbar.Settings.BorderStyleDocked != UIElementBorderStyle.Default )
					return this.toolbar.Settings.BorderStyleDocked;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.BorderStyleDocked != UIElementBorderStyle.Default)
					return this.toolbar.ToolbarsManager.ToolbarSettings.BorderStyleDocked;

				// Both explicit settings are checked before the style. Default at either level
				// means "not set".
				if (this.toolbar.ToolbarsManager.IsXpOr2003OrVS2005Style)
					return UIElementBorderStyle.None;

				return UIElementBorderStyle.RaisedSoft;
			}
		}
		#endregion //BorderStyleDockedResolved

		#region FillEntireRowResolved
		/// <summary>
		/// Determines whether or not a toolbar will fill the entire row when docked (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false.</value>
		/// <seealso cref="P:Infragistics.Win.UltraWinToolbars.UltraToolbar.FillEntireRowResolved"/>
		/// <seealso cref="ToolbarSettings.FillEntireRow"/>
		public bool FillEntireRowResolved 
		{
			get 
			{
				// The main menu bar and UltraTaskPaneToolbars will always fill the entire row.
				//
				if ( this.toolbar.IsMainMenuBar ||
					 this.toolbar is UltraTaskPaneToolbar ||
					 this.toolbar.OwningTaskPaneToolbar != null )
					return true;

				return this.ResolveDefaultableBoolean(
					this.toolbar.Settings.FillEntireRow,
					this.toolbar.ToolbarsManager.ToolbarSettings.FillEntireRow,
					false);
			}
		}
		#endregion //FillEntireRowResolved

		#region GrabHandleStyleResolved

		/// <summary>
		/// Gets the resolved <see cref="GrabHandleStyle"/>
		/// </summary>
		/// <seealso cref="UltraToolbar.Settings"/>
		/// <seealso cref="ToolbarSettings.GrabHandleStyle"/>
		/// <seealso cref="UltraToolbarsManager.ToolbarSettings"/>
		public GrabHandleStyle GrabHandleStyleResolved
		{
			get
			{
				UltraToolbarsManager mgr = this.toolbar.ToolbarsManager;

				// Return None when there is no manager, because every later step reads the manager
				// or its style.
				if (mgr == null)
					return GrabHandleStyle.None;

				// The style value is fetched once and reused for both the before and after checks.
				// Default here means the style supplies no value.
				GrabHandleStyle styleProvidedValue = (GrabHandleStyle)StyleUtils.GetCachedPropertyVal(mgr,
					StyleUtils.CustomProperty.GrabHandleStyle, GrabHandleStyle.Default, GrabHandleStyle.Default, GrabHandleStyle.Default);

				// The resolution order decides whether the style wins over the control settings,
				// is used only as a fallback, or is skipped.
				Infragistics.Win.AppStyling.ResolutionOrderInfo orderInfo = StyleUtils.GetResolutionOrder(mgr);

				// apply the value before the control settings were applied
				if (orderInfo.UseStyleBefore && styleProvidedValue != GrabHandleStyle.Default)
					return styleProvidedValue;

				//					
				// Resolution order of the UltraToolbar.Settings, UltraToolbarsManager.ToolbarSettings & the MS Colors Feature
				//
				if (orderInfo.UseControlInfo)
				{

					// UltraToolbar.Settings
					if (this.toolbar.Settings.GrabHandleStyle != GrabHandleStyle.Default)
						return this.toolbar.Settings.GrabHandleStyle;

					// Toolbars Manager.Settings
					if (mgr.ToolbarSettings.GrabHandleStyle != GrabHandleStyle.Default)
						return mgr.ToolbarSettings.GrabHandleStyle;
				}

				// apply the value after the control settings were applied
				if (orderInfo.UseStyleAfter && styleProvidedValue != GrabHandleStyle.Default)
					return styleProvidedValue;

				//Internal Default Logic Below
				if (this.toolbar.OwningTaskPaneToolbar != null && mgr.MSColors == null)
					return GrabHandleStyle.None;

				if (mgr.StyleResolved == ToolbarStyle.OfficeXP)
					return GrabHandleStyle.OfficeXP;

				// With MS colors, every toolbar except the main menu bar gets an Office2003
				// handle. The main menu bar also gets one when the resolved style is Office2003.
				if (mgr.MSColors != null)
				{
					if (mgr.StyleResolved == ToolbarStyle.Office2003 || toolbar.IsMainMenuBar == false)
						return GrabHandleStyle.Office2003;
					else
						return GrabHandleStyle.None;
				}

				return GrabHandleStyle.Office2000;
			}
		}
		#endregion //GrabHandleStyleResolved

		#region PaddingBottomResolved

		/// <summary>
		/// Gets the resolved <see cref="UltraToolbar.PaddingBottom"/> value.
		/// </summary>
		/// <seealso cref="UltraToolbar.PaddingBottomResolved"/>
		/// <seealso cref="ToolbarSettings.PaddingBottom"/>
		/// <seealso cref="UltraToolbarsManager.DefaultToolBarPadding"/>
		/// <seealso cref="UltraToolbarsManager.DefaultFloatingToolBarPadding"/>
		public int PaddingBottomResolved 
		{
			get 
			{
				// A value of -1 marks padding as unset, so 0 is an explicit value that is kept.
				// The same sentinel is used for the other padding sides and for ToolSpacing.
				if (this.toolbar.Settings.PaddingBottom != -1)
					return this.toolbar.Settings.PaddingBottom;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.PaddingBottom != -1)
					return this.toolbar.ToolbarsManager.ToolbarSettings.PaddingBottom;

				// If the MS colors are in use and this is the 
				// main menu bar then use 0 for the padding.
				if (this.toolbar.ToolbarsManager.MSColors != null && this.toolbar.IsMainMenuBar)
					return 0;

				if (this.toolbar.DockedPosition == DockedPosition.Floating)
					return this.toolbar.ToolbarsManager.DefaultFloatingToolBarPadding;

				// The metal feature needs the padding to be increased.
				//
				if ( this.toolbar.ToolbarsManager.MSColors != null &&
					this.toolbar.DockedPosition != DockedPosition.Floating )
				{
					if ( this.toolbar.IsVertical )
						return this.toolbar.ToolbarsManager.DefaultToolBarPadding + 2;
					else
						return this.toolbar.ToolbarsManager.DefaultToolBarPadding + 1;
				}

				return this.toolbar.ToolbarsManager.DefaultToolBarPadding;
			}
		}

		#endregion //PaddingBottomResolved

		#region PaddingTopResolved

		/// <summary>
		/// Gets the resolved <see cref="UltraToolbar.PaddingTop"/> value.
		/// </summary>
		/// <seealso cref="UltraToolbar.PaddingTopResolved"/>
		/// <seealso cref="ToolbarSettings.PaddingTop"/>
		/// <seealso cref="UltraToolbarsManager.DefaultToolBarPadding"/>
		/// <seealso cref="UltraToolbarsManager.DefaultFloatingToolBarPadding"/>
		public int PaddingTopResolved 
		{
			get 
			{
				if (this.toolbar.Settings.PaddingTop != -1)
					return this.toolbar.Settings.PaddingTop;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.PaddingTop != -1)
					return this.toolbar.ToolbarsManager.ToolbarSettings.PaddingTop;

				if (this.toolbar.DockedPosition == DockedPosition.Floating)
					return this.toolbar.ToolbarsManager.DefaultFloatingToolBarPadding;

				return this.toolbar.ToolbarsManager.DefaultToolBarPadding;
			}
		}

		#endregion //PaddingTopResolved

		#region PaddingLeftResolved

		/// <summary>
		/// Gets the resolved <see cref="UltraToolbar.PaddingLeft"/> value.
		/// </summary>
		/// <seealso cref="UltraToolbar.PaddingLeftResolved"/>
		/// <seealso cref="ToolbarSettings.PaddingLeft"/>
		/// <seealso cref="UltraToolbarsManager.DefaultToolBarPadding"/>
		/// <seealso cref="UltraToolbarsManager.DefaultFloatingToolBarPadding"/>
		public int PaddingLeftResolved 
		{
			get 
			{
				if (this.toolbar.Settings.PaddingLeft != -1)
					return this.toolbar.Settings.PaddingLeft;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.PaddingLeft != -1)
					return this.toolbar.ToolbarsManager.ToolbarSettings.PaddingLeft;

				if (this.toolbar.DockedPosition == DockedPosition.Floating)
					return this.toolbar.ToolbarsManager.DefaultFloatingToolBarPadding;

				// Only increase the left padding on a docked toolbar without a grab handle.
				//
				if (this.toolbar.ToolbarsManager.MSColors != null)
				{
					if (this.toolbar.IsMainMenuBar == false && 
						this.toolbar.DockedPosition != DockedPosition.Floating &&
						this.toolbar.OwningTaskPaneToolbar == null &&
						this.toolbar.GrabHandleWidth == 0)
						return 2;
					else
						return this.toolbar.ToolbarsManager.DefaultToolBarPadding - 1;
				}

				return this.toolbar.ToolbarsManager.DefaultToolBarPadding;
			}
		}

		#endregion //PaddingLeftResolved

		#region PaddingRightResolved

		/// <summary>
		/// Gets the resolved <see cref="UltraToolbar.PaddingRight"/> value.
		/// </summary>
		/// <seealso cref="UltraToolbar.PaddingRightResolved"/>
		/// <seealso cref="ToolbarSettings.PaddingRight"/>
		/// <seealso cref="UltraToolbarsManager.DefaultToolBarPadding"/>
		/// <seealso cref="UltraToolbarsManager.DefaultFloatingToolBarPadding"/>
		public int PaddingRightResolved 
		{
			get 
			{
				if (this.toolbar.Settings.PaddingRight != -1)
					return this.toolbar.Settings.PaddingRight;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.PaddingRight != -1)
					return this.toolbar.ToolbarsManager.ToolbarSettings.PaddingRight;

				if (this.toolbar.DockedPosition == DockedPosition.Floating)
					return this.toolbar.ToolbarsManager.DefaultFloatingToolBarPadding;

				// MS colors trim one pixel from the right on docked toolbars, matching the
				// non-grab-handle case on the left.
				if ( this.toolbar.ToolbarsManager.MSColors != null )
					return this.toolbar.ToolbarsManager.DefaultToolBarPadding - 1;

				return this.toolbar.ToolbarsManager.DefaultToolBarPadding;
			}
		}

		#endregion //PaddingRightResolved

		#region CaptionPlacementResolved

		/// <summary>
		/// Gets the resolved value which determines where the toolbar's caption will be displayed.
		/// </summary>
		/// <seealso cref="UltraToolbar.CaptionPlacementResolved"/>
		/// <seealso cref="ToolbarSettings.CaptionPlacement"/>
		public TextPlacement CaptionPlacementResolved 
		{
			get 
			{
				if (this.toolbar.Settings.CaptionPlacement != Infragistics.Win.UltraWinToolbars.TextPlacement.Default)
					return this.toolbar.Settings.CaptionPlacement;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.CaptionPlacement != Infragistics.Win.UltraWinToolbars.TextPlacement.Default)
					return this.toolbar.ToolbarsManager.ToolbarSettings.CaptionPlacement;

				return Infragistics.Win.UltraWinToolbars.TextPlacement.LeftOfFirst;
			}
		}
		#endregion //CaptionPlacementResolved

		#region ShowToolTipsResolved

		/// <summary>
		/// Gets the resolved value which determines if the toolbar's tools will display tooltips. (<b>Read Only</b> )
		/// </summary>
		/// <seealso cref="ToolbarSettings.ShowToolTips"/>
		public bool ShowToolTipsResolved 
		{
			get 
			{
				// Only Default falls through. Any other value also continues on to the manager
				// settings.
				switch ( this.toolbar.Settings.ShowToolTips )
				{
					case Infragistics.Win.DefaultableBoolean.True:
						return true;
					case Infragistics.Win.DefaultableBoolean.False:
						return false;
				}

                // The manager's shared setting wins over the manager-wide ShowToolTips flag. That
                // flag only applies when both settings levels are Default.
                if (this.toolbar.ToolbarsManager.ToolbarSettings.ShowToolTips != DefaultableBoolean.Default)
					return this.toolbar.ToolbarsManager.ToolbarSettings.ShowToolTips == DefaultableBoolean.True;

				// The null check comes too late to protect the lines above, which already
				// dereference the manager.
				if ( this.toolbar.ToolbarsManager != null && this.toolbar.ToolbarsManager.ShowToolTips == false )
					return false;

				return true;
			}
		}

		#endregion //ShowToolTipsResolved

		#region ToolDisplayStyleResolved

		/// <summary>
		/// Gets the resolved value which determines how a toolbar's tool's are displayed.
		/// </summary>
		/// <seealso cref="UltraToolbar.ToolDisplayStyleResolved"/>
		/// <seealso cref="ToolbarSettings.ToolDisplayStyle"/>
		public ToolDisplayStyle ToolDisplayStyleResolved 
		{
			get 
			{
				if (this.toolbar.Settings.ToolDisplayStyle != ToolDisplayStyle.DefaultForToolType)
					return this.toolbar.Settings.ToolDisplayStyle;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.ToolDisplayStyle != ToolDisplayStyle.DefaultForToolType)
					return this.toolbar.ToolbarsManager.ToolbarSettings.ToolDisplayStyle;

				// DefaultForToolType doubles as the "unset" marker, so the final result may still
				// be it. Callers must then resolve it per tool type.
				return ToolDisplayStyle.DefaultForToolType;
			}
		}

		#endregion //ToolDisplayStyleResolved

		#region ToolSpacingResolved

		/// <summary>
		/// Gets the resolved value which determines how far part the toolbars tools will be drawn.
		/// </summary>
		/// <seealso cref="UltraToolbar.ToolSpacingResolved"/>
		/// <seealso cref="ToolbarSettings.ToolSpacing"/>
		public int ToolSpacingResolved 
		{
			get 
			{
				if (this.toolbar.Settings.ToolSpacing != -1)
					return this.toolbar.Settings.ToolSpacing;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.ToolSpacing != -1)
					return this.toolbar.ToolbarsManager.ToolbarSettings.ToolSpacing;

				return UltraToolbar.DEFAULT_TOOL_SPACING;
			}
		}

		#endregion //ToolSpacingResolved

		#region ToolOrientationResolved

		/// <summary>
		/// Returns the resolved value for what the tool orientation should be.
		/// </summary>
		/// <seealso cref="ToolbarSettings.ToolOrientation"/>
		/// <seealso cref="UltraToolbar.ToolOrientationResolved"/>
		public ToolOrientation ToolOrientationResolved 
		{
			get 
			{
				if (this.toolbar.Settings.ToolOrientation != ToolOrientation.BaseOnToolbarOrientation)
					return this.toolbar.Settings.ToolOrientation;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.ToolOrientation != ToolOrientation.BaseOnToolbarOrientation)
					return this.toolbar.ToolbarsManager.ToolbarSettings.ToolOrientation;

				// BaseOnToolbarOrientation is both the unset marker and the result when nothing is
				// set. It leaves orientation to follow the toolbar.
				return ToolOrientation.BaseOnToolbarOrientation;
			}
		}
		#endregion //ToolOrientationResolved

		#region UseLargeImagesResolved

		/// <summary>
		/// Determines whether tools on the this toolbar uses the larger images or the small images (<b>Read Only</b> property).
		/// </summary>
		/// <value>Resolves to true/false</value>
		/// <seealso cref="UltraToolbarsManager.UseLargeImagesOnToolbarResolved"/>
		/// <seealso cref="ToolbarSettings.UseLargeImages"/>
		public bool UseLargeImagesResolved 
		{
			get 
			{
				if (this.toolbar.Settings.UseLargeImages != DefaultableBoolean.Default)
					return this.toolbar.Settings.UseLargeImages == DefaultableBoolean.True;

				if (this.toolbar.ToolbarsManager.ToolbarSettings.UseLargeImages != DefaultableBoolean.Default)
					return this.toolbar.ToolbarsManager.ToolbarSettings.UseLargeImages == DefaultableBoolean.True;

				// When both settings levels are Default, the manager's own resolved choice for all
				// toolbars decides.
				return this.toolbar.ToolbarsManager != null && this.toolbar.ToolbarsManager.UseLargeImagesOnToolbarResolved;
			}
		}

		#endregion UseLargeImagesResolved

		#region ResolveDefaultableBoolean

		/// <summary>
		/// Toolbar setting first, then the manager's shared setting, then defaultBool. An explicit
		/// False at either level stops resolution; only Default falls through. For example, primary
		/// Default, secondary False and default true gives false.
		/// </summary>
		private bool ResolveDefaultableBoolean(DefaultableBoolean primaryBool,
			DefaultableBoolean secondaryBool,
			bool defaultBool)
		{
			switch (primaryBool)
			{
				case DefaultableBoolean.True:
					return true;
				case DefaultableBoolean.Default:
					switch (secondaryBool)
					{
						case DefaultableBoolean.True:
							return true;
						case DefaultableBoolean.Default:
							return defaultBool;
					}
					// Only reached when secondaryBool is False, so it falls to the final false.
					break;
			}

			// Reached when primaryBool is False, or when it is Default and secondaryBool is False.
			// Any other unknown enum value also lands here and resolves to false rather than to
			// the default.
			return false;
		}

		#endregion //ResolveDefaultableBoolean
	}
}
