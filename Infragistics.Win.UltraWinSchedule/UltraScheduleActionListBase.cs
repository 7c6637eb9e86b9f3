/*
 * Shared base for the schedule controls' smart-tag action lists, wrapping a component of the given
 * type. CreateActionItems always adds CalendarLook and CalendarInfo entries. It adds Dock only
 * when a derived list sets IncludeDockProperty, and adds the two owner style entries only for
 * products derived from UltraMonthViewSingleBase. Each entry is bound by name to a matching
 * property declared here, which forwards to the product through the base class value helpers.
 * Derived lists override CreateActionItems, call this version, then add their own entries.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Text;
using System.Windows.Forms.Design;
using Infragistics.Shared;
using Infragistics.Win.Design;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// The product must be a Component.
    /// </summary>
    public abstract class UltraScheduleActionListBase<ProductType> : UltraActionListBase<ProductType> where ProductType : System.ComponentModel.Component
    {
        public UltraScheduleActionListBase(ProductType product) : base(product) { }

        #region Base Overrides

        /// <summary>
        /// The order of the Add calls sets the order of the entries in the panel.
        /// </summary>
        protected override void CreateActionItems(DesignerActionItemCollection actionItems)
        {
            actionItems.Add(new DesignerActionPropertyItem("CalendarLook", SR.GetString("UltraScheduleActionListBase_P_CalendarLook_DisplayName"), GetCategory("CalendarLook"), GetDescription("CalendarLook")));
            actionItems.Add(new DesignerActionPropertyItem("CalendarInfo", SR.GetString("UltraScheduleActionListBase_P_CalendarInfo_DisplayName"), GetCategory("CalendarInfo"), GetDescription("CalendarInfo")));

            // Dock appears only when a derived list has turned IncludeDockProperty on before the
            // items are created.
            if (this.IncludeDockProperty)
                actionItems.Add(new DesignerActionPropertyItem("Dock", SR.GetString("UltraScheduleActionListBase_P_Dock_DisplayName"), GetCategory("Dock"), GetDescription("Dock")));

            // The product's type is checked while the items are created, so month view multi and
            // combo products never show the owner style entries.
            if (this.Product is UltraMonthViewSingleBase)
            {
                actionItems.Add(new DesignerActionPropertyItem("OwnerDisplayStyle", SR.GetString("UltraScheduleActionListBase_P_OwnerDisplayStyle_DisplayName"), GetCategory("OwnerDisplayStyle"), GetDescription("OwnerDisplayStyle")));
                actionItems.Add(new DesignerActionPropertyItem("OwnerNavigationStyle", SR.GetString("UltraScheduleActionListBase_P_OwnerNavigationStyle_DisplayName"), GetCategory("OwnerNavigationStyle"), GetDescription("OwnerNavigationStyle")));
            }
        }
        #endregion // Base Overrides

        #region Properties

        /// <summary>
        /// False by default, and read only while items are created.
        /// </summary>
        private bool includeDockProperty;
        protected bool IncludeDockProperty
        {
            get { return this.includeDockProperty; }
            set { this.includeDockProperty = value; }
        }
        #region Common Behavior/Appearance Properties
        /// <summary>
        /// Gets/sets the value for the 'CalendarLook' property.
        /// </summary>
        [System.ComponentModel.TypeConverter(typeof(Infragistics.Win.UltraWinSchedule.CalendarLookConverter))]
        public UltraCalendarLook CalendarLook
        {
            // Class-valued properties use the reference-type helper; the enum properties below use
            // the value-type helper.
            get { return this.GetReferenceTypeValue<UltraCalendarLook>("CalendarLook"); }
            set { this.SetValue("CalendarLook", value); }
        }

        /// <summary>
        /// Gets/sets the value for the 'CalendarInfo' property.
        /// </summary>
        [System.ComponentModel.TypeConverter(typeof(Infragistics.Win.UltraWinSchedule.CalendarInfoConverter))]
        public UltraCalendarInfo CalendarInfo
        {
            get { return this.GetReferenceTypeValue<UltraCalendarInfo>("CalendarInfo"); }
            set { this.SetValue("CalendarInfo", value); }
        }

        /// <summary>
        /// Gets/sets the value for the Dock property
        /// </summary>
        public System.Windows.Forms.DockStyle Dock
        {
            get { return this.GetValueTypeValue<System.Windows.Forms.DockStyle>("Dock"); }
            set { this.SetValue("Dock", value); }
        }
        #endregion

        #region MonthViewSingle Specific Behavior Properties

        /// <summary>
        /// Gets/sets the OwnerDisplayStyle
        /// </summary>
        public OwnerDisplayStyle OwnerDisplayStyle
        {
            // These properties exist on every list built from this base, but only lists for
            // UltraMonthViewSingleBase products ever show an entry bound to them.
            get { return this.GetValueTypeValue<OwnerDisplayStyle>("OwnerDisplayStyle"); }
            set { this.SetValue("OwnerDisplayStyle", value); }
        }

        /// <summary>
        /// Gets/sets the OwnerNavigationStyle
        /// </summary>
        public OwnerNavigationStyle OwnerNavigationStyle
        {
            get { return this.GetValueTypeValue<OwnerNavigationStyle>("OwnerNavigationStyle"); }
            set { this.SetValue("OwnerNavigationStyle", value); }
        }
        #endregion



        #endregion
    }
}
