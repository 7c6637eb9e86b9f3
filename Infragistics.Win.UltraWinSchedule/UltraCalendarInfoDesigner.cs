namespace Infragistics.Win.UltraWinSchedule
{
	using System;
	using System.Collections.Generic;
	using System.Text;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Diagnostics.CodeAnalysis;
    using System.Windows.Forms;
    using System.Collections;
    using System.Drawing.Design;

	using Infragistics.Shared;
	using Infragistics.Win.Design;

	/// <summary>
	/// Provides the UltraCalendarInfo-specific features to the UltraCalendarInfo's design-time objects.
	/// </summary>
	/// <seealso cref="System.ComponentModel.Design.ComponentDesigner"/>
	/// <seealso cref="System.ComponentModel.Design.DesignerActionList"/> 
	public class UltraCalendarInfoDesigner : UltraComponentDesigner
	{
		#region UltraCalendarInfoActionList

		/// <summary>
		/// Defines the UltraCalendarInfo 'SmartTag' Action List.
		/// </summary>
		/// <seealso cref="System.ComponentModel.Design.DesignerActionList"/>
		public class UltraCalendarInfoActionList : UltraActionListBase<UltraCalendarInfo>
		{
			/// <summary>
			/// Constructor
			/// </summary>
			/// <param name="product">Associated UltraCalendarInfo instance</param>
			public UltraCalendarInfoActionList(UltraCalendarInfo product)
				: base(product)
			{
			}

			#region Base Class Overrides

			#region CreateActionItems

			/// <summary>
			/// Builds the list of <see cref="DesignerActionItem"/> objects associated with this ActionList.
			/// </summary>
			/// <param name="actionItems"></param>
			protected override void CreateActionItems( DesignerActionItemCollection actionItems )
			{
                // Each string passed as the first argument must match a public property of this
                // action list exactly, since the designer finds the property by that name;
                // category and description are looked up by the same name.
                actionItems.Add(new DesignerActionPropertyItem("AllowRecurringAppointments", SR.GetString("UltraCalendarInfoActionList_P_AllowRecurringAppointments_DisplayName"), this.GetCategory("AllowRecurringAppointments"), this.GetDescription("AllowRecurringAppointments")));
                actionItems.Add(new DesignerActionPropertyItem("FirstDayOfWeek", SR.GetString("UltraCalendarInfoActionList_P_FirstDayOfWeek_DisplayName"), this.GetCategory("FirstDayOfWeek"), this.GetDescription("FirstDayOfWeek")));
                actionItems.Add(new DesignerActionPropertyItem("LogicalDayDuration", SR.GetString("UltraCalendarInfoActionList_P_LogicalDayDuration_DisplayName"), this.GetCategory("LogicalDayDuration"), this.GetDescription("LogicalDayDuration")));
                actionItems.Add(new DesignerActionPropertyItem("LogicalDayOffset", SR.GetString("UltraCalendarInfoActionList_P_LogicalDayOffset_DisplayName"), this.GetCategory("LogicalDayOffset"), this.GetDescription("LogicalDayOffset")));
                // Items appear in the panel in the order they are added here.
                actionItems.Add(new DesignerActionPropertyItem("SaveSettingsCategories", SR.GetString("UltraCalendarInfoActionList_P_SaveSettingsCategories_DisplayName"), this.GetCategory("SaveSettingsCategories"), this.GetDescription("SaveSettingsCategories")));
            }

			#endregion //CreateActionItems

			#endregion //Base Class Overrides

            #region Properties

            #region AllowRecurringAppointments
            /// <summary>
            /// Gets/sets whether recurring appointments are allowed. 
            /// </summary>
            public bool AllowRecurringAppointments
            {
                get
                {
                    // Reads go through the base helper by property name, so the name must match
                    // the component's own property for the value to round-trip.
                    return this.GetValueTypeValue<bool>("AllowRecurringAppointments");
                }
                set
                {
                    // Writes go through SetValue rather than assigning the component directly, so
                    // the change passes through the designer's property machinery instead of
                    // bypassing it.
                    this.SetValue("AllowRecurringAppointments", value);
                }
            }
            #endregion AllowRecurringAppointments

            #region FirstDayOfWeek
                /// <summary>
                /// Gets/sets the default first day of week.
                /// </summary>
                public Infragistics.Win.UltraWinSchedule.FirstDayOfWeek FirstDayOfWeek
                {
                    get
                    {
                        return this.GetValueTypeValue<Infragistics.Win.UltraWinSchedule.FirstDayOfWeek>("FirstDayOfWeek");
                    }
                    set
                    {
                        this.SetValue("FirstDayOfWeek", value);
                    }
                }
            #endregion //FirstDayOfWeek

            #region LogicalDayDuration
            /// <summary>
            /// Gets/sets the <see cref="System.TimeSpan"/> that represents the length of a logical day in the UI. This setting does not change the length of a day within the data model, only in the UI presentation.
            /// </summary>
            [Editor(typeof(LogicalDayDurationTypeEditor), typeof(UITypeEditor))]
            [TypeConverter(typeof(LogicalDayDurationTypeConverter))]
            public TimeSpan LogicalDayDuration
            {
                get
                {
                    // The value is a TimeSpan; the custom editor and converter on this property
                    // control how it is entered and shown in the panel.
                    return this.GetValueTypeValue<TimeSpan>("LogicalDayDuration");
                }
                set
                {
                    this.SetValue("LogicalDayDuration", value);
                }
            }
            #endregion //LogicalDayDuration

            #region LogicalDayOffset
            /// <summary>
            /// Gets/sets the <see cref="System.TimeSpan"/> that represents the offset of the logical day from <see cref="System.DateTime"/>.MinValue in the UI. This setting does not change the offset in the data model, only in the UI presentation.
            /// </summary>
            [Editor(typeof(LogicalDayOffsetTypeEditor), typeof(UITypeEditor))]
            [TypeConverter(typeof(LogicalDayOffsetTypeConverter))]
            public TimeSpan LogicalDayOffset
            {
                get
                {
                    // As with the duration, only the UI presentation of the logical day is shifted
                    // by this value, not the data model.
                    return this.GetValueTypeValue<TimeSpan>("LogicalDayOffset");
                }
                set
                {
                    this.SetValue("LogicalDayOffset", value);
                }
            }
            #endregion //LogicalDayOffset

            #region SaveSettingsCategories
                /// <summary>
                /// Gets/sets the <see cref="CalendarInfoCategories"/> to save into settings.
                /// </summary>
                [Editor(typeof(FlagsEnumUITypeEditor), typeof(UITypeEditor))]
                public CalendarInfoCategories SaveSettingsCategories
                {
                    get
                    {
                        // This is a flags enum, so the panel uses a flags editor that lets several
                        // categories be combined into one value.
                        return this.GetValueTypeValue<CalendarInfoCategories>("SaveSettingsCategories");
                    }
                    set
                    {
                        this.SetValue("SaveSettingsCategories", value);
                    }
                }
                #endregion //SaveSettingsCategories

                #endregion //Properties
        }
		#endregion //UltraCalendarInfoActionList

		#region Member Variables

		/// <summary>
		/// Created lazily on first access to ActionLists and null until then.
		/// </summary>
		private DesignerActionListCollection actionLists;

		#endregion //Member Variables

		#region Base Class Overrides

		#region ActionLists

		/// <summary>
		/// Gets a collection of <see cref="DesignerActionList"/> objects used to define the items displayed by an associated SmartTag.
		/// </summary>
		/// <value>A System.ComponentModel.Design.DesignerActionListCollection containing System.ComponentModel.Design.DesignerActionList objects.</value>
		public override DesignerActionListCollection ActionLists
		{
			get
			{
				// The collection is built once per designer and reused, so the smart-tag panel
				// keeps the same action list instance across repeated openings.
				if ( this.actionLists == null )
				{
					actionLists = new DesignerActionListCollection();
					// A component that is not an UltraCalendarInfo reaches the action list as null
					// because of the "as" cast.
					this.actionLists.Add( new UltraCalendarInfoActionList( this.Component as UltraCalendarInfo ) );
				}
				return this.actionLists;
			}
		}

		#endregion //ActionLists

		#region InitializeNewComponent

		/// <summary>
		/// Invoked after the control has been added to the design surface.
		/// </summary>
		/// <param name="defaultValues">A dictionary that contains properties and their values for the control
		/// being initialized.</param>
		public override void InitializeNewComponent(IDictionary defaultValues)
        {
			// The base initialization runs first so that default values from the toolbox are
			// applied before the binding context is assigned.
			base.InitializeNewComponent( defaultValues );

            // GetService is assumed to return a designer host here; without one the cast yields
            // null and the next line throws.
            IDesignerHost host = (IDesignerHost)this.GetService(typeof(IDesignerHost));
            // The root component can be a non-control (for example a component class), in which
            // case no binding context is assigned and the bindings keep whatever context they had.
            Control parent = host.RootComponent as Control;
            if ( null != parent )
            {
                UltraCalendarInfo ci = (UltraCalendarInfo)this.Component;
                // Both binding managers get the root form as their binding context so that data
                // sources bound at design time resolve their currency managers against the same
                // form the component sits on.
                ci.DataBindingsForAppointments.BindingContextControl = parent;
                ci.DataBindingsForOwners.BindingContextControl = parent;
            }

        }
		#endregion

		#endregion //Base Class Overrides
	}

    /// <summary>
    /// Coverter class that ensures the CalendarInfo's properties don't show up in the property grid.
    /// </summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public class CalendarInfoConverter : System.ComponentModel.ComponentConverter
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public CalendarInfoConverter() 
            : base(typeof(UltraCalendarInfo))
        {
        }

        /// <summary>
        /// Returns whether this object supports properties.
        /// </summary>
        /// <param name="context">Specifies the context.</param>
        /// <returns>Whether this object supports properties.</returns>
        public override bool GetPropertiesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Returning false makes the property grid show no expandable properties for an
            // UltraCalendarInfo value, even though ComponentConverter would otherwise list the
            // component's properties.
            return false;
        }
    }
}
