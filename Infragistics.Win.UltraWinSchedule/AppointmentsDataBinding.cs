/*
 * Connects the calendar's appointments to an external data source by recording, for each
 * appointment field, the name of the data-source member that supplies it. The nested adapter
 * exposes the owner's AppointmentsCollection through the list operations of DataBoundItemsBase,
 * and the binding base reaches the appointments only through ItemList. Member names live in the
 * base class's PropertyNames array, indexed by AppointmentsDataBindingPropertyId. Each change goes
 * through SetPropertyName, which stores the stripped name, rebuilds the property descriptors,
 * invalidates that field on existing appointments and raises the matching PropertyIds
 * notification. Source rows become Appointment objects in DataBoundItemCreator, and date values
 * are converted with the configured format string and provider.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Globalization;
using Infragistics.Shared;
using Infragistics.Win;
using System.Drawing.Design;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// ExpandableObjectConverter lets a property grid show this binding's settings as nested,
    /// expandable sub-properties of the owning component.
    /// </summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class AppointmentsDataBinding : DataBindingsBase
    {
        /// <summary>
        /// Forwards each list operation the binding base needs (add, remove, clear, count, index,
        /// enumerate, dirty) to the owner's AppointmentsCollection. This lets the base manage
        /// appointments without depending on the collection type.
        /// </summary>
        private class AppointmentsAdapter : DataBoundItemsBase
        {
            #region Member Variables

            /// <summary>
            /// Assigned once in the constructor. Every member below dereferences it, so a null
            /// collection throws a NullReferenceException on first use.
            /// </summary>
            private AppointmentsCollection appointments;

            #endregion Member Variables

            #region Constructor

            public AppointmentsAdapter(AppointmentsCollection appointments)
            {
                this.appointments = appointments;
            }

            #endregion Constructor

            #region Base Class Overrides

            #region Methods

            /// <summary>
            /// When dirtyEveryItem is true, every appointment is dirtied first. In both cases the
            /// version number is then bumped and an Appointment change notification is raised, so
            /// these two steps always come after any dirtying.
            /// </summary>
            public override void DirtyList(bool dirtyEveryItem)
            {
                if (dirtyEveryItem)
                {
                    this.appointments.DirtyAllAppointments(false);
                }
                
                this.appointments.BumpVersionNumber();
				this.appointments.NotifyPropChange(PropertyIds.Appointment);
            }

            public override void Clear()
            {
                this.appointments.ClearHelper(false);
            }

            /// <summary>
            /// The as cast yields null for any value that isn't an Appointment, so such a value
            /// reaches the helper as null. The returned index is whatever the helper reports.
            /// </summary>
            public override int Add(object value)
			{
				return this.appointments.AddAppointmentHelper(value as Appointment, false);
			}

            #endregion	// Methods

            #region Properties

            /// <summary>
            /// Count, the indexer and GetEnumerator all read the referenced collection directly, so
            /// they reflect any Add, RemoveAt or Clear as soon as it happens.
            /// </summary>
            public override int Count
			{
				get 
				{
					return this.appointments.Count;
				}
			}

            #endregion	// Properties

            #region Indexer

            public override object this[int index] 
			{
				get 
				{
                    return this.appointments[index];
				}
			}

			/// <summary>
			/// Looks up the appointment at the index first, because the helper removes by item
			/// rather than by position.
			/// </summary>
			public override void RemoveAt(int index)
			{
				this.appointments.RemoveHelper(this.appointments[index], false);
			}

            #endregion Indexer

            #region Interface

            public override IEnumerator GetEnumerator()
            {
                return this.appointments.GetEnumerator();
            }           

            #endregion Interface

            #endregion // Base Class Overrides
		}

        #region Member Variables

        /// <summary>
        /// Both stay null until set. ConvertDateTimeHelper passes them to DataBindConvert on every
        /// conversion. A non-null format string makes ShouldSerialize return true, and a non-null
        /// provider makes ShouldSerializeDateTimeFormatInfo return true.
        /// </summary>
        string dateTimeFormatString = null;
        IFormatProvider dateTimeFormatInfo = null;
        /// <summary>
        /// Built in the constructor over the owner's Appointments collection and handed to the base
        /// through ItemList.
        /// </summary>
        AppointmentsAdapter appointmentsAdapter = null;

        /// <summary>
        /// These initial values must agree with the DefaultValue attributes on the two mode
        /// properties, with the comparisons in ShouldSerialize and with the values Reset restores.
        /// Date members default to local time; the all-properties member defaults to universal
        /// time.
        /// </summary>
        private DateSerializationMode dateMembersSerializationMode =DateSerializationMode.SerializeDatesAsLocalTime;
        private DateSerializationMode allPropertiesMemberSerializationMode = DateSerializationMode.SerializeDatesAsUniversalTime;

        /// <summary>
        /// SetPropertyName indexes this array by (int)AppointmentsDataBindingPropertyId, so the
        /// order of its 14 entries must follow the enum values. A new bindable member needs its
        /// PropertyIds entry at the matching position; otherwise the wrong notification is raised
        /// or an IndexOutOfRangeException is thrown.
        /// </summary>
        private static PropertyIds[] notificationMapping = new PropertyIds[]
        {
            PropertyIds.StartDateTimeMember,
            PropertyIds.EndDateTimeMember,
            PropertyIds.SubjectMember,
            PropertyIds.DescriptionMember,
            PropertyIds.AllDayEventMember,
            PropertyIds.ReminderEnabledMember,
            PropertyIds.ReminderIntervalMember,
            PropertyIds.ReminderUnitsMember,
            PropertyIds.OwnerKeyMember,
            PropertyIds.DataKeyMember,
            PropertyIds.RecurrenceMember,
            PropertyIds.RecurrenceIdMember,
            PropertyIds.OriginalStartDateTimeMember,
            PropertyIds.AllPropertiesMember
        };

        #endregion Member Variables

        #region Constructor

        /// <summary>
        /// The base receives the number of names in AppointmentsDataBindingPropertyId minus four as
        /// its count. The adapter is created only after the base constructor has run, and reads the
        /// collection through OwnerCalendarInfo.
        /// </summary>
        internal AppointmentsDataBinding(UltraCalendarInfo ownerCalendarInfo) : base(ownerCalendarInfo, 
            Enum.GetNames(typeof(AppointmentsDataBindingPropertyId)).Length - 4)
        {
            this.appointmentsAdapter = new AppointmentsAdapter(this.OwnerCalendarInfo.Appointments);
        }		

        #endregion Constructor

        #region BaseClass Overrides

		internal override DataBoundItemsBase ItemList 
		{ 
			get 
			{
				return this.appointmentsAdapter; 
			}
		}

        /// <summary>
        /// Always throws with a localized message, so this override never produces a property
        /// descriptor for an item type.
        /// </summary>
        protected override System.ComponentModel.PropertyDescriptor ItemPropertyDescriptorCreator(System.Type type, string name)
        {
            throw new Exception(SR.GetString("LE_AppointmentsDataBinding_CannotBind"));
        }

        /// <summary>
        /// Wraps one source row. The new Appointment keeps the row's list index and object, and
        /// DirtyItem(true) runs immediately; its result becomes isValidItem. The appointment is
        /// returned whether or not it is valid, so the caller must check the flag.
        /// </summary>
        internal override IDataBoundItem DataBoundItemCreator(int listIndex, object listObject, out bool isValidItem)
        {
            Appointment appointment = new Appointment(this.OwnerCalendarInfo, listIndex, listObject);

            isValidItem = ((IDataBoundItem)appointment).DirtyItem(true);
			
            return appointment;
        }

        #endregion BaseClass Overrides

        #region ConvertDateTimeHelper

        /// <summary>
        /// Passes CultureInfo.InvariantCulture along with the current format string and provider,
        /// so changing DateTimeFormatString or DateTimeFormatInfo affects the next conversion. The
        /// flag reporting whether the format info was invariant is discarded.
        /// </summary>
        internal object ConvertDateTimeHelper(object source, System.Type destinationType)
        {
            bool formatInfoIsInvariant;

            return DataBindingUtils.DataBindConvert(source, destinationType, CultureInfo.InvariantCulture, 
                                                    this.dateTimeFormatString, this.dateTimeFormatInfo, 
                                                    out formatInfoIsInvariant);
        }

        #endregion ConvertDateTimeHelper

        #region Private Helper Methods

        /// <summary>
        /// The enum value is the slot index into the base class's PropertyNames array, so every id
        /// used here needs a slot within the count given to the base constructor.
        /// </summary>
        private string GetPropertyName(AppointmentsDataBindingPropertyId currentPropertyId)
        {
            return this.PropertyNames[(int)currentPropertyId];
        }

        /// <summary>
        /// For example, suppose StartDateTimeMember holds "Begin" and the setter gets a name that
        /// strips to "Start". The slot becomes "Start", the descriptors are rebuilt, every
        /// appointment's start value is dirtied, and the notificationMapping entry at
        /// StartDateTimeMember's index is raised. Had the slot been null, the dirtying loop would
        /// be skipped, but the notification would still be raised.
        /// </summary>
        private void SetPropertyName(string name, AppointmentsDataBindingPropertyId currentPropertyId)
        {			
            // The comparison uses the stripped form. A value that strips to the stored name
            // therefore changes nothing: no rebuild, no dirtying and no notification.
            string newValue = DataBindingUtils.StripMember(name);

            if (newValue != this.PropertyNames[(int)currentPropertyId])
            {
                string oldValue = this.PropertyNames[(int)currentPropertyId];
                // Captured before the slot is overwritten, because it decides below whether
                // existing appointments need their field invalidated.
                bool oldValueNotNullOrEmpty = oldValue != null && oldValue.Length > 0;

                this.PropertyNames[(int)currentPropertyId] = newValue;

                // Rebuilt immediately after the name changes and before any appointment is dirtied
                // or any listener is notified.
                this.InitializePropertyDescriptors();

                // If the binding is changing from one member to another invalidate the value of the 
                // associated property on all the appointments.
                //
                if (oldValueNotNullOrEmpty && this.OwnerCalendarInfo != null)
                {
                    // Runs only when an earlier member was bound. A first binding from null or
                    // empty leaves the existing appointments untouched.
                    AppointmentsCollection appts = this.OwnerCalendarInfo.Appointments;

                    for (int i = 0; i < appts.Count; i++)
                    {
                        Infragistics.Win.UltraWinSchedule.Appointment appt = appts[i];

                        // Only the field tied to currentPropertyId is invalidated; the other bound
                        // fields keep their values.
                        appt.DirtyBoundPropertyValue(currentPropertyId);
                    }
                }

                // Raised for every actual change, first bindings included. The id comes from
                // notificationMapping at the enum's index.
                this.NotifyPropChange(notificationMapping[(int)currentPropertyId]);
            }
        }

        #endregion Private Helper Methods

        #region Properties

        /// <summary>
        /// This and each member property below store a data-source member name through
        /// SetPropertyName and read it back through GetPropertyName. DefaultValue(null) marks an
        /// unset member as the designer default, and the Editor attribute offers the standard
        /// data-member picker from System.Design.
        /// </summary>
        [LocalizedCategory("LC_Data")]
        [DefaultValue(null)]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_StartDateTimeMember")]
        public string StartDateTimeMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.StartDateTimeMember);
            }
            set
            {	
                // Routing through SetPropertyName means assigning a new name may dirty this field
                // on every existing appointment.
                SetPropertyName(value, AppointmentsDataBindingPropertyId.StartDateTimeMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_EndDateTimeMember")]
        [DefaultValue(null)]
        public string EndDateTimeMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.EndDateTimeMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.EndDateTimeMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [DefaultValue(null)]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_SubjectMember")]
        public string SubjectMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.SubjectMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.SubjectMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [DefaultValue(null)]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_DescriptionMember")]
        public string DescriptionMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.DescriptionMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.DescriptionMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_AllDayEventMember")]
        [DefaultValue(null)]
        public string AllDayEventMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.AllDayEventMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.AllDayEventMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [DefaultValue(null)]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_ReminderEnabledMember")]
        public string ReminderEnabledMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.ReminderEnabledMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.ReminderEnabledMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_ReminderIntervalMember")]
        [DefaultValue(null)]
        public string ReminderIntervalMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.ReminderIntervalMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.ReminderIntervalMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [DefaultValue(null)]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_ReminderUnitsMember")]
        public string ReminderUnitsMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.ReminderUnitsMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.ReminderUnitsMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [DefaultValue(null)]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_OwnerKeyMember")]
        public string OwnerKeyMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.OwnerKeyMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.OwnerKeyMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
		[DefaultValue(null)]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_DataKeyMember")]
        public string DataKeyMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.DataKeyMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.DataKeyMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [DefaultValue(null)]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_RecurrenceMember")]
        public string RecurrenceMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.RecurrenceMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.RecurrenceMember);
            }
        }	

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_RecurrenceIdMember")]
        [DefaultValue(null)]
        public string RecurrenceIdMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.RecurrenceIdMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.RecurrenceIdMember);
            }
        }

        [LocalizedCategory("LC_Data")]
		[Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_OriginalStartDateTimeMember")]
        [DefaultValue(null)]
        public string OriginalStartDateTimeMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.OriginalStartDateTimeMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.OriginalStartDateTimeMember);
            }
        }

        /// <summary>
        /// Dates read through this member follow AllPropertiesMemberSerializationMode, whose
        /// default (universal time) differs from the default used for the date members.
        /// </summary>
        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
		[DefaultValue(null)]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_AllPropertiesMember")]
        public string AllPropertiesMember
        {
            get
            {
                return this.GetPropertyName(AppointmentsDataBindingPropertyId.AllPropertiesMember);
            }
            set
            {	
                SetPropertyName(value, AppointmentsDataBindingPropertyId.AllPropertiesMember);
            }
        }

        /// <summary>
        /// Stored as given and passed unchanged to DataBindConvert; null leaves formatting to the
        /// provider and culture.
        /// </summary>
        [LocalizedCategory("LC_Data")]
        [DefaultValue(null)]
        [LocalizedDescription("LD_AppointmentsDataBinding_P_DateTimeFormatString")]
        public string DateTimeFormatString 
        {
            get 
			{ 
				return this.dateTimeFormatString; 
			}
            set
            {
				// Ordinary string value comparison, so assigning an equal string raises no
				// DateTimeFormatString notification.
				if (value != this.dateTimeFormatString)
				{
					this.dateTimeFormatString = value;
					this.NotifyPropChange(PropertyIds.DateTimeFormatString);
				}
            }
        }

        /// <summary>
        /// DesignerSerializationVisibility.Visible together with ShouldSerializeDateTimeFormatInfo
        /// makes the designer persist the provider only when one is set. The type converter and
        /// editor give the property grid a way to choose it.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_DataBinding_P_FormatProvider")]

		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		TypeConverter( typeof(FormatProviderTypeConverter) ),
		Editor( typeof(FormatProviderEditor), typeof(UITypeEditor) )
		]
		public IFormatProvider DateTimeFormatInfo 
        {
			get 
			{ 
				return this.dateTimeFormatInfo; 
			}
			set
            {
				// != on an interface type compares references. A different provider object with
				// identical settings still counts as a change and raises a notification.
				if (value != this.dateTimeFormatInfo)
				{
					this.dateTimeFormatInfo = value;
					this.NotifyPropChange(PropertyIds.DateTimeFormatInfo);
				}
			}
        }

		/// <summary>
		/// Found by the component model through the ShouldSerialize naming convention; returns true
		/// exactly when a provider is set.
		/// </summary>
		protected bool ShouldSerializeDateTimeFormatInfo()
		{
			return this.dateTimeFormatInfo != null;
		}

		/// <summary>
		/// Goes through the property setter, so a notification is raised only if a provider was set
		/// before.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDateTimeFormatInfo() 
        {
			this.DateTimeFormatInfo = null;
		}

        #endregion	// Properties

        #region Serialization Methods

        /// <summary>
        /// Returns true as soon as any member name or the format string is non-null, either
        /// serialization mode differs from its default, or the base class has something to persist.
        /// </summary>
        public bool ShouldSerialize()
        {
            if (this.StartDateTimeMember != null ||
                this.EndDateTimeMember != null ||
                this.SubjectMember != null ||
                this.DescriptionMember != null ||
                this.AllDayEventMember != null ||
                this.ReminderEnabledMember != null ||
                this.ReminderIntervalMember != null ||
                this.ReminderUnitsMember != null ||
                this.OwnerKeyMember != null ||
                this.DataKeyMember != null ||
                this.RecurrenceMember != null ||
                this.RecurrenceIdMember != null ||
                this.OriginalStartDateTimeMember != null ||
                this.AllPropertiesMember != null ||
                this.DateTimeFormatString != null ||
                this.allPropertiesMemberSerializationMode!=DateSerializationMode.SerializeDatesAsUniversalTime ||
                this.dateMembersSerializationMode!=DateSerializationMode.SerializeDatesAsLocalTime ||
				base.ShouldSerialize())
            {
                return true;
            }

            return false;            
        }

		/// <summary>
		/// Each assignment goes through its property setter. Every member name that actually
		/// changes therefore triggers a descriptor rebuild, possible dirtying of appointments and
		/// its own notification. base.Reset runs last, after all of this class's settings have been
		/// restored.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public override void Reset()
        {
			this.AllPropertiesMember = string.Empty;
            // The two mode setters raise no notification, so these assignments only restore the
            // stored values.
            this.AllPropertiesMemberSerializationMode = DateSerializationMode.SerializeDatesAsUniversalTime;
			this.DataKeyMember = string.Empty;
            this.DateMembersSerializationMode = DateSerializationMode.SerializeDatesAsLocalTime;
			this.DateTimeFormatInfo = null;
			this.DateTimeFormatString = null;
			this.DescriptionMember = string.Empty;
			this.EndDateTimeMember = string.Empty;
			this.OriginalStartDateTimeMember = string.Empty;
			this.OwnerKeyMember = string.Empty;
			this.RecurrenceIdMember = string.Empty;
			this.RecurrenceMember = string.Empty;
			this.ReminderEnabledMember = string.Empty;
			this.ReminderIntervalMember = string.Empty;
			this.ReminderUnitsMember = string.Empty;
			this.StartDateTimeMember = string.Empty;
			this.SubjectMember = string.Empty;
			base.Reset();
		}

        #region DateTime Serialization Mode
        
        /// <summary>
        /// Read by ShouldSerialize and Reset. The setter stores the new value but raises no change
        /// notification and dirties no appointment.
        /// </summary>
        [LocalizedDescription("LD_AppointmentsAdapter_P_AllPropertiesMemberSerializationMode")]
        [LocalizedCategory("LC_Data")]
        [DefaultValue(DateSerializationMode.SerializeDatesAsUniversalTime)]
        public DateSerializationMode AllPropertiesMemberSerializationMode
        {
            get
            {
                return (DateSerializationMode)this.allPropertiesMemberSerializationMode;
            }

            set
            {
                // The check only skips a redundant assignment; no notification follows either way.
                if (this.allPropertiesMemberSerializationMode != value)
                {
                    this.allPropertiesMemberSerializationMode = value;
                }
            }
        }

        /// <summary>
        /// Default is local time, matching the field initializer and the comparison in
        /// ShouldSerialize. As with the other mode, setting it notifies no one.
        /// </summary>
        [LocalizedDescription("LD_AppointmentsAdapter_P_DateMembersSerializationMode")]
        [LocalizedCategory("LC_Data")]
        [DefaultValue(DateSerializationMode.SerializeDatesAsLocalTime)]
        public DateSerializationMode DateMembersSerializationMode
        {
            get
            {
                return (DateSerializationMode)this.dateMembersSerializationMode;
            }

            set
            {
                if (this.dateMembersSerializationMode != value)
                {
                    this.dateMembersSerializationMode = value;
                }
            }
        }

        #endregion DateTime Serialization Mode

        #endregion // Serialization Methods
    }
}
