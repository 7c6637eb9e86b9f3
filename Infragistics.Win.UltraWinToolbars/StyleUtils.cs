/*
 * Holds the fixed tables that describe a toolbar manager's app-style surface, and the helpers that
 * read them. One flat table lists the custom properties at six items per row, and another lists
 * the UI roles at five items per row. Both tables are walked with a fixed stride, and the
 * CustomProperty and Role enum values act as row or slot numbers, so each enum must stay in step
 * with its table. A property read goes through the manager's ComponentRole: GetCachedPropertyVal
 * asks the role's cache first, and on a miss CachePropertyValue looks the value up by name,
 * derives Style from the view style when it is unset, and hands the result to the role to store.
 * DirtyCachedPropertyVals clears that cache, and the role table is turned into role names or
 * UIRoleDefinition objects on demand.
 */
using System;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.AppStyling;
using CustomPropertyInfo = Infragistics.Win.AppStyling.Definitions.AppStyleProperty;
using CustomPropertyConstraint = Infragistics.Win.AppStyling.Definitions.AppStylePropertyConverter;
using Infragistics.Win.AppStyling.Definitions;
using System.Collections;
using System.Windows.Forms;


namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>
    /// A helper internal class used for caching/getting certain selected properties
    /// of the UTM.
    /// </summary>
    internal sealed class StyleUtils
    {
        #region Property Cache Related

        // Name, Type, DefaultValue, Converter, Constraint, Description

        private const int PROPS_STEP = 6;

        /// <summary>
        /// Stays null until the first call to GetCustomPropertyNames, which fills it. Later calls
        /// return this same array, and nothing resets it, since the table it is built from never
        /// changes.
        /// </summary>
        private static string[] cachedCustomPropertyNames = null;

        /// <summary>
        /// Each member's value is the row number of that property in GetCustomPropertiesInfo, and
        /// GetCustomPropertyName uses it as an index into the names array. Adding, removing or
        /// reordering a member must be matched in that table. For example, Style is 2, and row 2
        /// starts at flat index 12, which holds "Style".
        /// </summary>
        internal enum CustomProperty
        {
            AlwaysShowMenusExpanded,
            GrabHandleStyle,
            Style,
            ToolSeparatorColor,
            ToolSeparatorColor2,
            MenuItemSeparatorColor,
            MenuItemSeparatorColor2,
            NavigationToolSeparatorColor,
            NavigationToolSeparatorColor2,
            HorizontalToolbarGrabHandleWidth,
            VerticalToolbarGrabHandleHeight,
            ImageTransparentColor,

            /// <summary>
            /// An alias of the highest member, 11, so code can bound a loop over the twelve
            /// properties without naming the last one. It must be moved if a member is appended
            /// after ImageTransparentColor.
            /// </summary>
            LastValue = ImageTransparentColor
        }

        /// <summary>
        /// Reads manager.ComponentRole directly rather than through GetComponentRole. Unlike the
        /// cache helpers below, it therefore needs a non-null manager and throws a
        /// NullReferenceException when given null.
        /// </summary>
        internal static bool UseControlInfo( UltraToolbarsManager manager )
        {
            return manager.ComponentRole.GetResolutionOrderInfo().UseControlInfo;
        }

        /// <summary>
        /// Has the same direct access, and the same non-null requirement, as UseControlInfo.
        /// Callers that need a role as well can use the three-argument GetRole overload to read
        /// both in one pass.
        /// </summary>
        internal static ResolutionOrderInfo GetResolutionOrder( UltraToolbarsManager manager )
        {
            return manager.ComponentRole.GetResolutionOrderInfo( );
        }

        /// <summary>
        /// Passes the Role enum as its integer value. The lookup itself is done by
        /// ComponentRole.GetRole.
        /// </summary>
        internal static UIRole GetRole( UltraToolbarsManager manager, Role role )
        {
            return manager.ComponentRole.GetRole( (int)role );
        }

        internal static UIRole GetRole( UltraToolbarsManager manager, Role role, out ResolutionOrderInfo resOrder )
        {
            // Reads the component role once and uses it for both outputs, rather than going
            // through the manager twice. A null manager throws here, as in the overloads above.
            ComponentRole cr = manager.ComponentRole;
            resOrder = cr.GetResolutionOrderInfo( );
            return cr.GetRole( (int)role );
        }

        /// <summary>
        /// Entry point for reading the cache. It turns the enum into the integer slot that the
        /// component role caches by, and CachePropertyValue stores into that same slot.
        /// </summary>
        internal static bool GetCachedPropertyVal(UltraToolbarsManager manager, CustomProperty prop, out object val)
        {
            return StyleUtils.GetCachedPropertyVal(manager, (int)prop, out val);
        }

        private static bool GetCachedPropertyVal(UltraToolbarsManager manager, int prop, out object val )
        {
            // Goes through GetComponentRole, so a null manager gives a cache miss here rather than
            // an exception.
            ComponentRole componentRole = StyleUtils.GetComponentRole(manager);
            if (componentRole != null)
            {
                return componentRole.GetCachedProperty( prop, out val );
            }
            else
            {
                // The out parameter must be assigned on every path. Returning null together with
                // false tells the caller to compute the value itself.
                val = null;
                return false;
            }
        }

		/// <summary>
		/// Read-through cache. A hit returns the stored value. A miss computes the value with
		/// CachePropertyValue, which also hands it to the component role when one exists.
		/// controlVal is the manager's own setting, defVal is the value that means not set, and
		/// resolveVal is what to use in that case. With no manager nothing is stored, so every call
		/// recomputes the value through ResolveValueHelper.
		/// </summary>
		internal static object GetCachedPropertyVal( UltraToolbarsManager manager, 
			CustomProperty prop, 
			object controlVal, 
			object defVal, 
			object resolveVal )
		{
			object val;

			if ( ! GetCachedPropertyVal( manager, prop, out val ) )
				val = StyleUtils.CachePropertyValue( manager, prop, controlVal, defVal, resolveVal );

			return val;
		}

		/// <summary>
		/// Replaces a value that equals the not-set default with the fallback, and leaves any other
		/// value alone. The first test compares object references, so the swap is skipped only when
		/// the very same object is passed for both defaults. Example: val Color.Empty, defVal
		/// Color.Empty and resolveVal Color.Black gives Color.Black, because object.Equals compares
		/// the boxed colors by value. With val Color.Red the result is Color.Red.
		/// </summary>
		private static object ResolveValueHelper( object val, object defVal, object resolveVal )
		{
			return defVal != resolveVal && object.Equals( val, defVal ) ? resolveVal : val;
		}

        /// <summary>
        /// Computes the value for one custom property and hands it to the component role for
        /// caching. With a role, the app-style value is looked up by its table name, and an unset
        /// Style falls back to the view style. The role's own CachePropertyValue then gets that
        /// value, the control value, both defaults and the enum's integer as the cache slot.
        /// Without a role, only the control value is resolved, and nothing is cached.
        /// </summary>
        internal static object CachePropertyValue(UltraToolbarsManager manager,
            CustomProperty prop, object controlVal, object notSetVal, 
			object fallbackVal)
        {
            ComponentRole componentRole = StyleUtils.GetComponentRole(manager);
            if (componentRole != null)
            {
                // The name comes from the row of GetCustomPropertiesInfo that matches the enum
                // value, so this lookup relies on the enum and the table staying aligned.
                string propName = StyleUtils.GetCustomPropertyName( prop );	

                // Stays null when the app style does not define the property. For Style, a null
                // value triggers the view-style fallback below.
                object val = null;

                // GetProperty is called only for names the role reports having; otherwise val
                // stays null.
                if ( componentRole.HasProperty( propName ) )
                    val = componentRole.GetProperty( propName );

                // When the Style is not set, it is derived from the view style.
                //
                if ( StyleUtils.CustomProperty.Style == prop &&
                     ( ! ( val is ToolbarStyle ) || ToolbarStyle.Default == (ToolbarStyle)val ) )
                {
                    // This branch is reached when val is null, is not a ToolbarStyle at all, or is
                    // ToolbarStyle.Default. Each listed view style maps to the toolbar style of
                    // the same name. Standard has no toolbar style of its own and shares the case
                    // written after it.
                    switch ( componentRole.ViewStyle )
                    {
                        case ViewStyle.Office2000:
                            val = ToolbarStyle.Office2000;
                            break;
                        case ViewStyle.Office2003:
                            val = ToolbarStyle.Office2003;
                            break;
                        case ViewStyle.VisualStudio2005:
                            val = ToolbarStyle.VisualStudio2005;
                            break;
                        case ViewStyle.Standard:
                        case ViewStyle.OfficeXP:
                            val = ToolbarStyle.OfficeXP;
                            break;
                        // A view style not listed above keeps Style at Default, so the resolved
                        // style can still be Default after this step.
                        default:
                            val = ToolbarStyle.Default;
                            break;
                    }
                }

                // The cache slot is (int)prop, the same integer that GetCachedPropertyVal reads
                // with, so a later read of this property asks for the slot just filled.
                return componentRole.CachePropertyValue( val, controlVal, notSetVal, fallbackVal, (int)prop );
            }
			
            // With no component role there is no app-style value and no cache. The control value
            // alone is resolved against the not-set default and the fallback, and this happens
            // again on every call.
            return ResolveValueHelper( controlVal, notSetVal, fallbackVal );
        }

        /// <summary>
        /// Clears the component role's cached values, so the next five-argument
        /// GetCachedPropertyVal misses and recomputes through CachePropertyValue. With no manager
        /// there is nothing to clear, and the call does nothing.
        /// </summary>
        internal static void DirtyCachedPropertyVals(UltraToolbarsManager manager)
        {
            ComponentRole cr = StyleUtils.GetComponentRole( manager );
            if ( null != cr )
                cr.ClearCachedPropertyValues( );
        }

        #endregion // Property Cache Related

        #region Custom Property Related

        private static string[] GetCustomPropertyNames()
        {
            // After the first call, this returns the stored array without touching the table
            // again.
            if ( null != StyleUtils.cachedCustomPropertyNames )
                return StyleUtils.cachedCustomPropertyNames;

            object[] propsInfo = GetCustomPropertiesInfo();

            // Integer division gives one slot per row. The table has 72 items, which makes 12
            // names, one for each CustomProperty member.
            string[] propNames = new string[ propsInfo.Length / PROPS_STEP ];

            // i moves from row start to row start (0, 6, 12 and so on), and i / PROPS_STEP turns
            // it back into the row number. The name at flat index 12 therefore lands in slot 2.
            for ( int i = 0; i < propsInfo.Length; i += PROPS_STEP )
                propNames[i / PROPS_STEP] = (string)propsInfo[ 0 + i ];

            // Assigns the field and returns in one expression, so the first caller gets the same
            // array that later callers read from the field.
            return StyleUtils.cachedCustomPropertyNames = propNames;
        }

        /// <summary>
        /// There is no range check. A value outside 0 to LastValue, such as an int cast to the
        /// enum, throws IndexOutOfRangeException on the array index.
        /// </summary>
        internal static string GetCustomPropertyName( CustomProperty prop )
        {
            string[] custPropNames = StyleUtils.GetCustomPropertyNames();
            return custPropNames[(int)prop ];
        }

        /// <summary>
        /// Returns the custom properties as a flat array with PROPS_STEP entries per property:
        /// name, type, default value, converter, constraint and description resource string key.
        /// </summary>
        private static object[] GetCustomPropertiesInfo()
        {
            // Builds a new array on each call, so GetCustomProperties and GetCustomPropertyNames
            // each get their own copy. The rows must follow CustomProperty order, and every row
            // here leaves the converter and constraint positions null.
            return new object[]
				{
                    "AlwaysShowMenusExpanded", typeof( DefaultableBoolean ), DefaultableBoolean.Default, null, null, "LD_UltraToolbarsManager_P_AlwaysShowMenusExpanded",
                    "GrabHandleStyle", typeof( GrabHandleStyle ), GrabHandleStyle.Default, null, null, "LD_ToolbarSettings_P_GrabHandleStyle",
                    "Style", typeof( ToolbarStyle ), ToolbarStyle.Default, null, null, "LD_UltraToolbarsManager_P_Style",
                    "ToolSeparatorColor", typeof( Color ), Color.Empty, null, null, "LD_UltraToolbarsManager_P_ToolSeparatorColor",
                    "ToolSeparatorColor2", typeof( Color ), Color.Empty, null, null, "LD_UltraToolbarsManager_P_ToolSeparatorColor2",
                    "MenuItemSeparatorColor", typeof( Color ), Color.Empty, null, null, "LD_UltraToolbarsManager_P_MenuItemSeparatorColor",
                    "MenuItemSeparatorColor2", typeof( Color ), Color.Empty, null, null, "LD_UltraToolbarsManager_P_MenuItemSeparatorColor2",
                    "NavigationToolSeparatorColor", typeof( Color ), Color.Empty, null, null, "LD_UltraToolbarsManager_P_NavigationToolSeparatorColor",
                    "NavigationToolSeparatorColor2", typeof( Color ), Color.Empty, null, null, "LD_UltraToolbarsManager_P_NavigationToolSeparatorColor2",
                    "HorizontalToolbarGrabHandleWidth", typeof( int ), 0, null, null, "LD_UltraToolbarsManager_P_HorizontalToolbarGrabHandleWidth",
                    "VerticalToolbarGrabHandleHeight", typeof( int ), 0, null, null, "LD_UltraToolbarsManager_P_VerticalToolbarGrabHandleHeight",
                    "ImageTransparentColor", typeof( Color ), Color.Empty, null, null, "LD_UltraToolbarsManager_P_ImageTransparentColor",
				};
        }

        #endregion // Custom Property Related

        #region GetCustomProperties

        /// <summary>
        /// Turns each six-item row into a CustomPropertyInfo carrying the default value, constraint
        /// and looked-up description, in table order. A new array and new info objects are created
        /// on every call, because the table itself is rebuilt each time by GetCustomPropertiesInfo.
        /// </summary>
        internal static CustomPropertyInfo[] GetCustomProperties()
        {
            object[] propsInfo = GetCustomPropertiesInfo();
            System.Collections.ArrayList props = new System.Collections.ArrayList();

            // Uses the same stride walk as GetCustomPropertyNames, and each offset from 0 to 5
            // picks one field of the current row.
            for ( int i = 0; i < propsInfo.Length; i += PROPS_STEP )
            {
                string               name =           (string)propsInfo[i];
                Type                 type =           (Type)propsInfo[1 + i];
                object defVal =                       propsInfo[2 + i];
                // Both casts accept null, which is what every row holds in these two positions.
                // Each property is therefore created with no converter and no value constraint.
                CustomPropertyConstraint constraint = (CustomPropertyConstraint)propsInfo[3 + i];
                ValueConstraint      vc =  (ValueConstraint)propsInfo[4 + i];
                string               descrStr =       (string)propsInfo[5 + i];

                CustomPropertyInfo info = new CustomPropertyInfo( name, type, constraint );
                info.DefaultValue = defVal;
                info.Constraint = vc;
                // The last item of the row is a resource key, not display text. It is looked up
                // through Shared.SR.GetString rather than used as it stands.
                info.Description = Shared.SR.GetString( descrStr );
                props.Add( info );
            }
			
            // ArrayList.ToArray with an element type returns an array of that type, which is what
            // makes the cast to the typed array valid.
            return (CustomPropertyInfo[])props.ToArray( typeof( CustomPropertyInfo ) );
        }

        #endregion // GetCustomProperties
		
        #region Role Related

        // Role, Name, BaseRoleName, States, SupportedProperties

        internal const int ROLES_STEP = 5;
        /// <summary>
        /// These are the offsets of the five items inside one ROLES row, added to the row start i.
        /// The name of row k is therefore at 5k + 1, and its base role name is at 5k + 2.
        /// </summary>
        internal const int ROLES_ROLE_ENUM = 0;
        internal const int ROLES_ROLE_NAME = 1;
        internal const int ROLES_BASE_ROLE_NAME = 2;
        internal const int ROLES_STATES = 3;
        internal const int ROLES_SUPPORTED_PROPS = 4;

        /// <summary>
        /// Each member's integer value is the slot that GetSortedRoleNamesForCaching writes its
        /// name into, and the number that GetRole passes to ComponentRole.GetRole. A new member
        /// therefore needs a matching ROLES row, or its slot stays null. Example: ToolbarDockArea
        /// is 0, and Toolbar, the thirteenth member, is 12.
        /// </summary>
        internal enum Role
        {	
            ToolbarDockArea,				
            ToolbarDockAreaFloating,		
            ToolbarDockAreaVertical,		
            ToolbarDockAreaHorizontal,	
            ToolbarDockAreaLeft,			
            ToolbarDockAreaRight,			
            ToolbarDockAreaTop,			
            ToolbarDockAreaBottom,		
            ToolbarDockAreaPopup,			

            TaskPane,						
            TaskPaneNavigationButtonArea,	
		
            ToolbarBase,					
            Toolbar,						
            ToolbarHorizontal,			
            ToolbarVertical,				

            MainMenubar,					
            MainMenubarHorizontal,		
            MainMenubarVertical,			

            QuickCustomizeToolbar,		
            TaskPaneToolbar,				

            Menu,							
            PopupMenu,					
            ToolbarListMenu,				
            ToolbarPickerMenu,			
            SystemMenu,					
            AddRemoveToolsMenu,			
            TaskPaneToolbarMenu,			

            PopupControlContainer,		

            ToolbarItem,					
            ToolbarItemButton,			
            ToolbarItemButtonVertical,	
            ToolbarItemComboBox,
            ToolbarItemControlContainer,	
            ToolbarItemEditor,			
            ToolbarItemFontList,			
            ToolbarItemLabel,			
            ToolbarItemLabelVertical,		
            ToolbarItemMaskedEdit,		
            ToolbarItemPopup,				
            ToolbarItemPopupColorPicker,	
            ToolbarItemPopupControlContainer,
            ToolbarItemPopupMenu,			
            ToolbarItemPopupMenuVertical,
            ToolbarItemProgressBar,
            ToolbarItemProgressBarVertical,
            ToolbarItemStateButton,		
            ToolbarItemStateButtonVertical, 
            ToolbarItemTextEditor,	
            ToolbarItemTextBox,			
            ToolbarItemQuickCustomize,	
            ToolbarItemSystemMenu,		
            ToolbarItemSystemAction,		
            ToolbarItemSystemActionClose,	
            ToolbarItemSystemActionMinimize, 
            ToolbarItemSystemActionRestore,	
            ToolbarItemTaskPaneLabel,		
            ToolbarItemTaskPaneMenu,		
            ToolbarItemTaskPaneMenuWithLabel,
            ToolbarItemTaskPaneMenuDropDownOnly, 
            ToolbarItemTaskPaneNavigation,		
            ToolbarItemTaskPaneNavigationForward, 
            ToolbarItemTaskPaneNavigationBack,	
            ToolbarItemTaskPaneNavigationHome,	
            ToolbarItemNewToolPlaceHolder,		

            MenuItem,									
            MenuItemButton,							
            MenuItemComboBox,							
            MenuItemEditor,							
            MenuItemFontList,							
            MenuItemLabel,							
            MenuItemListItem,							
            MenuItemMaskedEdit,						
            MenuItemMdiWindowListItem,				
            MenuItemPopup,							
            MenuItemPopupColorPicker,					
            MenuItemPopupControlContainer,			
            MenuItemPopupMenu,						
            MenuItemAddRemoveToolPopup,				
            MenuItemProgressBar,		
            MenuItemStateButton,		
            MenuItemTextEditor,		
            MenuItemTextBox,		
            MenuItemSystemAction,		
            MenuItemTaskPane,			
            MenuItemToolbarList,		
            MenuItemToolbarPicker,		
            MenuItemAddRemoveTool,		
            MenuItemNewToolPlaceHolder,		
            MenuItemLockToolbars,		
            MenuItemCustomize,		
            MenuItemResetToolbar,		
            MenuCheckMark,			
            MenuIconArea,					
            MenuIconAreaRecentlyUsed,			
            MenuIconAreaNonRecentlyUsed,			
            MenuSideStrip,				
            MenuScrollButton,			
            MenuScrollButtonUp,				
            MenuScrollButtonDown,			
            MenuExpander,				
            MenuTearAwayStrip,			

            ToolbarCloseButton,			
            ToolbarGrabHandle,		
            ToolbarGrabHandleVertical,				
            ToolbarGrabHandleHorizontal,			
            ToolbarFloatingCaption,		

            ToolbarEditArea,					
            ToolbarEditAreaTextBase,			
            ToolbarEditAreaTextBox,			
            ToolbarEditAreaComboBox,			
            ToolbarEditAreaFontList,			
            ToolbarEditAreaMaskedEdit,			
            ToolbarEditAreaProgressBar,			

            Pager,				
            PagerContentArea,			
            PagerScrollButton,			
            PagerScrollButtonUp,		
			PagerScrollButtonDown
        }

        /// <summary>
        /// Holds one five-item row per role: the enum value, the role name, the name of the role it
        /// derives from, its states and its supported properties. Base names refer to other rows by
        /// name, except Base and ControlArea, which have no row here. Each states array holds a
        /// single entry with its flags already combined, and GetRolesHelper ORs the entries
        /// together anyway. Most rows support all properties, and a few are limited to appearance
        /// or button style.
        /// </summary>
        private static object[] ROLES = new object[]{
			// ToolbarDockArea
			Role.ToolbarDockArea, "ToolbarDockArea", "ControlArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaFloating, "ToolbarDockAreaFloating", "ToolbarDockArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaVertical, "ToolbarDockAreaVertical", "ToolbarDockArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaHorizontal, "ToolbarDockAreaHorizontal", "ToolbarDockArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaLeft, "ToolbarDockAreaLeft", "ToolbarDockAreaVertical", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaRight, "ToolbarDockAreaRight", "ToolbarDockAreaVertical", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaTop, "ToolbarDockAreaTop", "ToolbarDockAreaHorizontal", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaBottom, "ToolbarDockAreaBottom", "ToolbarDockAreaHorizontal", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarDockAreaPopup, "ToolbarDockAreaPopup", "ToolbarDockArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			// TaskPane
			Role.TaskPane, "TaskPane", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.TaskPaneNavigationButtonArea, "TaskPaneNavigationButtonArea", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			// ToolbarBase
			Role.ToolbarBase, "ToolbarBase", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.Toolbar, "Toolbar", "ToolbarBase", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarHorizontal, "ToolbarHorizontal", "Toolbar", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarVertical, "ToolbarVertical", "Toolbar", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			// MainMenubar
			Role.MainMenubar, "MainMenubar", "ToolbarBase", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MainMenubarHorizontal, "MainMenubarHorizontal", "MainMenubar", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MainMenubarVertical, "MainMenubarVertical", "MainMenubar", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			// QuickCustomizeToolbar, TaskPaneToolbar
			Role.QuickCustomizeToolbar, "QuickCustomizeToolbar", "ToolbarBase", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.TaskPaneToolbar, "TaskPaneToolbar", "ToolbarBase", new RoleState[]{ RoleState.Normal | RoleState.Disabled }, SupportedRoleProperties.All,
			// Menu
			Role.Menu, "Menu", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.PopupMenu, "PopupMenu", "Menu", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarListMenu, "ToolbarListMenu", "Menu", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarPickerMenu, "ToolbarPickerMenu", "Menu", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.SystemMenu, "SystemMenu", "Menu", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.AddRemoveToolsMenu, "AddRemoveToolsMenu", "Menu", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.TaskPaneToolbarMenu, "TaskPaneToolbarMenu", "Menu", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			// PopupControlContainer
			Role.PopupControlContainer, "PopupControlContainer", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,

			// ToolbarItem
			Role.ToolbarItem, "ToolbarItem", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarItemButton, "ToolbarItemButton", "ToolbarItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemButtonVertical, "ToolbarItemButtonVertical", "ToolbarItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemComboBox, "ToolbarItemComboBox", "ToolbarItemTextBox", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemControlContainer, "ToolbarItemControlContainer", "ToolbarItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemEditor, "ToolbarItemEditor", "ToolbarItem", new RoleState[]{ RoleState.Normal | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemFontList, "ToolbarItemFontList", "ToolbarItemComboBox", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemLabel, "ToolbarItemLabel", "ToolbarItem", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarItemLabelVertical, "ToolbarItemLabelVertical", "ToolbarItemLabel", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarItemMaskedEdit, "ToolbarItemMaskedEdit", "ToolbarItemTextEditor", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemPopup, "ToolbarItemPopup", "ToolbarItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemPopupColorPicker, "ToolbarItemPopupColorPicker", "ToolbarItemPopup", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemPopupControlContainer, "ToolbarItemPopupControlContainer", "ToolbarItemPopup", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemPopupMenu, "ToolbarItemPopupMenu", "ToolbarItemPopup", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemPopupMenuVertical, "ToolbarItemPopupMenuVertical", "ToolbarItemPopupMenu", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemProgressBar, "ToolbarItemProgressBar", "ToolbarItemEditor", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarItemProgressBarVertical, "ToolbarItemProgressBarVertical", "ToolbarItemProgressBar", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarItemStateButton, "ToolbarItemStateButton", "ToolbarItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemStateButtonVertical, "ToolbarItemStateButtonVertical", "ToolbarItemStateButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemTextEditor, "ToolbarItemTextEditor", "ToolbarItemEditor", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemTextBox, "ToolbarItemTextBox", "ToolbarItemTextEditor", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemQuickCustomize, "ToolbarItemQuickCustomize", "ToolbarItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemSystemMenu, "ToolbarItemSystemMenu", "ToolbarItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemSystemAction, "ToolbarItemSystemAction", "ToolbarItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemSystemActionClose, "ToolbarItemSystemActionClose", "ToolbarItemSystemAction", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemSystemActionMinimize, "ToolbarItemSystemActionMinimize", "ToolbarItemSystemAction", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemSystemActionRestore, "ToolbarItemSystemActionRestore", "ToolbarItemSystemAction", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneLabel, "ToolbarItemTaskPaneLabel", "ToolbarItemLabel", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneMenu, "ToolbarItemTaskPaneMenu", "ToolbarItemPopupMenu", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneMenuWithLabel, "ToolbarItemTaskPaneMenuWithLabel", "ToolbarItemTaskPaneMenu", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneMenuDropDownOnly, "ToolbarItemTaskPaneMenuDropDownOnly", "ToolbarItemTaskPaneMenu", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneNavigation, "ToolbarItemTaskPaneNavigation", "ToolbarItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneNavigationForward, "ToolbarItemTaskPaneNavigationForward", "ToolbarItemTaskPaneNavigation", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneNavigationBack, "ToolbarItemTaskPaneNavigationBack", "ToolbarItemTaskPaneNavigation", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed }, SupportedRoleProperties.All,
			Role.ToolbarItemTaskPaneNavigationHome, "ToolbarItemTaskPaneNavigationHome", "ToolbarItemTaskPaneNavigation", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed }, SupportedRoleProperties.All,
			Role.ToolbarItemNewToolPlaceHolder, "ToolbarItemNewToolPlaceHolder", "ToolbarItem", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.Appearance,

			// MenuItem(s)
			Role.MenuItem, "MenuItem", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuItemButton, "MenuItemButton", "MenuItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemComboBox, "MenuItemComboBox", "MenuItemTextBox", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemEditor, "MenuItemEditor", "MenuItem", new RoleState[]{ RoleState.Normal | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemFontList, "MenuItemFontList", "MenuItemComboBox", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemLabel, "MenuItemLabel", "MenuItem", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuItemListItem, "MenuItemListItem", "MenuItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemMaskedEdit, "MenuItemMaskedEdit", "MenuItemTextEditor", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemMdiWindowListItem, "MenuItemMdiWindowListItem", "MenuItemListItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemPopup, "MenuItemPopup", "MenuItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemPopupColorPicker, "MenuItemPopupColorPicker", "MenuItemPopup", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemPopupControlContainer, "MenuItemPopupControlContainer", "MenuItemPopup", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemPopupMenu, "MenuItemPopupMenu", "MenuItemPopup", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemAddRemoveToolPopup, "MenuItemAddRemoveToolPopup", "MenuItemPopup", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemProgressBar, "MenuItemProgressBar", "MenuItemEditor", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuItemStateButton, "MenuItemStateButton", "MenuItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemTextEditor, "MenuItemTextEditor", "MenuItemEditor", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemTextBox, "MenuItemTextBox", "MenuItemTextEditor", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemSystemAction, "MenuItemSystemAction", "MenuItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemTaskPane, "MenuItemTaskPane", "MenuItemStateButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemToolbarList, "MenuItemToolbarList", "MenuItemStateButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemToolbarPicker, "MenuItemToolbarPicker", "MenuItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemAddRemoveTool, "MenuItemAddRemoveTool", "MenuItemStateButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemNewToolPlaceHolder, "MenuItemNewToolPlaceHolder", "MenuItem", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuItemLockToolbars, "MenuItemLockToolbars", "MenuItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Pressed | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemCustomize, "MenuItemCustomize", "MenuItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuItemResetToolbar, "MenuItemResetToolbar", "MenuItem", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Disabled }, SupportedRoleProperties.All,
			Role.MenuCheckMark, "MenuCheckMark", "Base", new RoleState[]{ RoleState.Normal | RoleState.HotTracked | RoleState.Checked }, SupportedRoleProperties.All,
			Role.MenuIconArea, "MenuIconArea", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuIconAreaRecentlyUsed, "MenuIconAreaRecentlyUsed", "MenuIconArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuIconAreaNonRecentlyUsed, "MenuIconAreaNonRecentlyUsed", "MenuIconArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuSideStrip, "MenuSideStrip", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.MenuScrollButton, "MenuScrollButton", "MenuItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.ButtonStyle,
			Role.MenuScrollButtonUp, "MenuScrollButtonUp", "MenuScrollButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.ButtonStyle,
			Role.MenuScrollButtonDown, "MenuScrollButtonDown", "MenuScrollButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.ButtonStyle,
			Role.MenuExpander, "MenuExpander", "MenuItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.ButtonStyle,
			Role.MenuTearAwayStrip, "MenuTearAwayStrip", "Base", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.Appearance,	

			// ToolbarCloseButton
			Role.ToolbarCloseButton, "ToolbarCloseButton", "ToolbarItemSystemActionClose", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.ButtonStyle,
			Role.ToolbarGrabHandle, "ToolbarGrabHandle", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarGrabHandleVertical, "ToolbarGrabHandleVertical", "ToolbarGrabHandle", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarGrabHandleHorizontal, "ToolbarGrabHandleHorizontal", "ToolbarGrabHandle", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarFloatingCaption, "ToolbarFloatingCaption", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarEditArea, "ToolbarEditArea", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarEditAreaTextBase, "ToolbarEditAreaTextBase", "ToolbarEditArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarEditAreaTextBox, "ToolbarEditAreaTextBox", "ToolbarEditAreaTextBase", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarEditAreaComboBox, "ToolbarEditAreaComboBox", "ToolbarEditAreaTextBox", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarEditAreaFontList, "ToolbarEditAreaFontList", "ToolbarEditAreaComboBox", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarEditAreaMaskedEdit, "ToolbarEditAreaMaskedEdit", "ToolbarEditAreaTextBase", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,
			Role.ToolbarEditAreaProgressBar, "ToolbarEditAreaProgressBar", "ToolbarEditArea", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.All,

			// Pager
			Role.Pager, "Pager", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.Appearance,
			Role.PagerContentArea, "PagerContentArea", "Base", new RoleState[]{ RoleState.Normal }, SupportedRoleProperties.Appearance,
			Role.PagerScrollButton, "PagerScrollButton", "MenuItemButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.ButtonStyle,
			Role.PagerScrollButtonUp, "PagerScrollButtonUp", "PagerScrollButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.All,		
			Role.PagerScrollButtonDown, "PagerScrollButtonDown", "PagerScrollButton", new RoleState[]{ RoleState.Normal | RoleState.HotTracked }, SupportedRoleProperties.All,
		};

        /// <summary>
        /// Returns the component role of the manager, or null if there is no manager.
        /// </summary>
        /// <param name="manager"></param>
        internal static ComponentRole GetComponentRole( UltraToolbarsManager manager )
        {
            // The cache helpers in this class reach the role through here, which is what lets them
            // accept a null manager.
            if ( null != manager)
                return manager.ComponentRole;

            return null;
        }

        /// <summary>
        /// gets the role definitions as an array of ui role definitions.
        /// This call merely maps the roles defined in ROLES to ui role
        /// definitions.
        /// </summary>
		internal static UIRoleDefinition[] GetRoleDefinitions( )
		{
			string[] roleNames;
			UIRoleDefinition[] roleDefs;

			// Only the definitions are requested, so no name list is built and roleNames comes
			// back null.
			GetRolesHelper( out roleNames, out roleDefs, false, true );

			return roleDefs;
		}

		internal static string[] GetRoleNames( )
		{
			string[] roleNames;
			UIRoleDefinition[] roleDefs;

			// Only names are requested, so no UIRoleDefinition objects are created. The list
			// follows ROLES row order, unlike GetSortedRoleNamesForCaching, which orders by enum
			// value.
			GetRolesHelper( out roleNames, out roleDefs, true, false );

			return roleNames;
		}

		/// <summary>
		/// Returns names indexed by Role value rather than by row order, so a caller can find a
		/// role's name from its enum integer. The array length comes from the row count, so it
		/// matches the number of enum members only while every member has exactly one row.
		/// </summary>
		internal static string[] GetSortedRoleNamesForCaching( )
		{
			string[] roleNames = new string[ StyleUtils.ROLES.Length / ROLES_STEP ];

			for ( int i = 0; i < StyleUtils.ROLES.Length; i += ROLES_STEP )
			{
				// The row's first item picks the slot, and the name, its second item, fills it.
				Role role = (Role)StyleUtils.ROLES[ i ];
				string roleName = (string)StyleUtils.ROLES[ 1 + i ];

				// Index checks in case a Role enum value was added
				// without a matching entry in the ROLES array.
				//
				int idx = (int)role;
				// When two rows share an enum value, the first name written wins and the later row
				// is ignored. A value with no row leaves its slot null.
				if ( idx >= 0 && idx < roleNames.Length && null == roleNames[ idx ] )
					roleNames[ idx ] = roleName;
			}

			return roleNames;
		}

		/// <summary>
		/// Walks ROLES once and fills whichever outputs the flags ask for. An output that was not
		/// asked for comes back null rather than empty. Both lists keep ROLES row order, so
		/// position n in each describes the same role.
		/// </summary>
		internal static void GetRolesHelper( out string[] roleNames, out UIRoleDefinition[] roleDefs, 
			bool getRoleNames, bool getRoleDefs )
		{
			ArrayList roleDefsArr = getRoleDefs ? new ArrayList( ) : null;
			ArrayList roleNameArr = getRoleNames ? new ArrayList( ) : null;
			
			for ( int i = 0; i < StyleUtils.ROLES.Length; i += ROLES_STEP )
			{
				Role role = (Role)StyleUtils.ROLES[ i ];
				string roleName = (string)StyleUtils.ROLES[ 1 + i ];
				string baseRoleName = (string)StyleUtils.ROLES[ 2 + i ];
				RoleState[] states = (RoleState[])StyleUtils.ROLES[ 3 + i ];
                SupportedRoleProperties supportedRoleProperties = (SupportedRoleProperties)StyleUtils.ROLES[4 + i];

                // The states are merged with a bitwise OR starting from no flags, so an empty
                // states array would give 0. Example: a single entry of Normal | HotTracked |
                // Disabled stays that same combination.
                RoleState totalStates = 0;
				for ( int j = 0; j < states.Length; j++ )
					totalStates |= states[ j ];

				if (roleDefsArr != null)
                    roleDefsArr.Add(new UIRoleDefinition(roleName, baseRoleName, totalStates, supportedRoleProperties));

				if ( null != roleNameArr )
					roleNameArr.Add( roleName );
			}

			roleDefs = null != roleDefsArr ? (UIRoleDefinition[])roleDefsArr.ToArray( typeof( UIRoleDefinition ) ) : null;
			roleNames = null != roleNameArr ? (string[])roleNameArr.ToArray( typeof( string ) ) : null;
		}

        /// <summary>
        /// With a null role, appData and flags are left exactly as they were passed in, so callers
        /// need no null check of their own. What gets filled in, and how flags mark properties
        /// already set, is up to UIRole.ResolveAppearance.
        /// </summary>
        internal static void ResolveAppearance(UIRole role, RoleState state, ref AppearanceData appData, ref AppearancePropFlags flags)
        {
            if (null != role)
                role.ResolveAppearance( ref appData, ref flags, state );
        }

        /// <summary>
        /// The check short-circuits on a null role, reporting no appearance instead of throwing.
        /// </summary>
        internal static bool HasAppearance(UIRole role, RoleState state)
        {
            return null != role && role.HasAppearance(state);
        }

        #endregion // Role Related

		/// <summary>
		/// As the only constructor, and a private one, this keeps the sealed class from being
		/// instantiated. Every member is static.
		/// </summary>
		private StyleUtils( ) { }
	}
}
