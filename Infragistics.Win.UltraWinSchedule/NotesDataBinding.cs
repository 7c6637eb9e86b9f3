/*
 * Connects the calendar's notes to an external data source by recording which data-source member
 * supplies each note field. The nested adapter exposes the owner's NotesCollection through the
 * list operations of DataBoundItemsBase, and the binding base reaches the notes only through
 * ItemList. Member names live in the base's PropertyNames array, indexed by
 * NotesDataBindingPropertyId. SetPropertyName stores the stripped name, rebuilds descriptors,
 * invalidates that field on existing notes and raises the mapped notification.
 * DataBoundItemCreator wraps each source row in a Note and subscribes the note to its own change
 * event.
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
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class NotesDataBinding : DataBindingsBase
    {
        /// <summary>
        /// Forwards the base class's list operations to the owner's NotesCollection.
        /// </summary>
        private class NotesAdapter : DataBoundItemsBase
        {
            #region Member Variables

            /// <summary>
            /// Assigned once in the constructor and dereferenced by every member, so it must not be
            /// null.
            /// </summary>
            private NotesCollection notes;

            #endregion Member Variables

            #region Constructor

            public NotesAdapter(NotesCollection notes)
            {
                this.notes = notes;
            }

            #endregion Constructor

            #region Base Class Overrides

            #region Methods

            /// <summary>
            /// When dirtyEveryItem is true, every note is dirtied first. CollectionChanged and the
            /// Note notification follow in both cases.
            /// </summary>
            public override void DirtyList(bool dirtyEveryItem)
            {
                if (dirtyEveryItem)
                {
                    this.notes.DirtyAllNotes();
                }

                this.notes.CollectionChanged();
                this.notes.NotifyPropChange(PropertyIds.Note);
            }

            public override void Clear()
            {
                this.notes.ClearHelper(false);
            }

            /// <summary>
            /// The as cast turns any non-Note value into null before it reaches AddNoteHelper.
            /// Unlike the other mutators here, no extra flag is passed.
            /// </summary>
            public override int Add(object value)
            {
                return this.notes.AddNoteHelper(value as Note);
            }

            #endregion	// Methods

            #region Properties

            /// <summary>
            /// Count, the indexer and GetEnumerator read the referenced collection directly, so
            /// they reflect changes made through Add, RemoveAt and Clear.
            /// </summary>
            public override int Count
            {
                get
                {
                    return this.notes.Count;
                }
            }

            #endregion	// Properties

            #region Indexer

            public override object this[int index]
            {
                get
                {
                    return this.notes[index];
                }
            }

            /// <summary>
            /// Looks up the note at the index first, because RemoveHelper takes the note itself.
            /// </summary>
            public override void RemoveAt(int index)
            {
                this.notes.RemoveHelper(this.notes[index], false);
            }

            #endregion Indexer

            #region Interface

            public override IEnumerator GetEnumerator()
            {
                return this.notes.GetEnumerator();
            }

            #endregion Interface

            #endregion // Base Class Overrides
        }

        #region Member Variables

        /// <summary>
        /// The format string and provider stay null until set and feed ConvertDateTimeHelper. The
        /// adapter is created in the constructor over the owner's Notes collection.
        /// </summary>
        string dateTimeFormatString = null;
        IFormatProvider dateTimeFormatInfo = null;
        NotesAdapter notesAdapter = null;
        /// <summary>
        /// These initial values must match the DefaultValue attributes, the comparisons in
        /// ShouldSerialize and the values Reset restores.
        /// </summary>
        private DateSerializationMode dateMembersSerializationMode = DateSerializationMode.SerializeDatesAsLocalTime;
        private DateSerializationMode allPropertiesMemberSerializationMode = DateSerializationMode.SerializeDatesAsUniversalTime;

        /// <summary>
        /// SetPropertyName indexes this array by (int)NotesDataBindingPropertyId, so its five
        /// entries must follow the enum's order. Adding a member without a matching entry would
        /// raise the wrong notification or throw an IndexOutOfRangeException.
        /// </summary>
        private static PropertyIds[] notificationMapping = new PropertyIds[]
        {
            PropertyIds.AllPropertiesMember,
            PropertyIds.DateMember,
            PropertyIds.DescriptionMember,
            PropertyIds.OwnerKeyMember,
            PropertyIds.DataKeyMember
        };

        #endregion Member Variables

        #region Constructor

        /// <summary>
        /// The base receives the name count of NotesDataBindingPropertyId minus four. The adapter
        /// is built after the base constructor, reading Notes through OwnerCalendarInfo.
        /// </summary>
        internal NotesDataBinding(UltraCalendarInfo ownerCalendarInfo) : base(ownerCalendarInfo,
            Enum.GetNames(typeof(NotesDataBindingPropertyId)).Length - 4)
        {
            this.notesAdapter = new NotesAdapter(this.OwnerCalendarInfo.Notes);
        }

        #endregion Constructor

        #region BaseClass Overrides

        internal override DataBoundItemsBase ItemList
        {
            get
            {
                return this.notesAdapter;
            }
        }

        /// <summary>
        /// Always throws with a localized message, so no item property descriptor is ever produced
        /// here.
        /// </summary>
        protected override System.ComponentModel.PropertyDescriptor ItemPropertyDescriptorCreator(System.Type type, string name)
        {
            throw new Exception(SR.GetString("LE_AppointmentsDataBinding_CannotBind"));
        }

        /// <summary>
        /// Each call creates a new Note holding the list index and the row object, and uses the
        /// result of DirtyItem(true) as isValidItem. The note is returned even when invalid.
        /// </summary>
        internal override IDataBoundItem DataBoundItemCreator(int listIndex, object listObject, out bool isValidItem)
        {
            Note note = new Note(this.OwnerCalendarInfo, listIndex, listObject);

            isValidItem = ((IDataBoundItem)note).DirtyItem(true);

            // Subscribed after validation, so the note's own OnThisObjectChanged handles its
            // SubObjectPropChanged events. Every created note gets its own subscription.
            note.SubObjectPropChanged += new SubObjectPropChangeEventHandler(note.OnThisObjectChanged);

            return note;
        }

        #endregion BaseClass Overrides

        #region ConvertDateTimeHelper

        /// <summary>
        /// Passes the invariant culture plus the current format string and provider to
        /// DataBindConvert, and ignores the invariant-format flag.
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
        /// The enum value is the index into PropertyNames and must lie within the count given to
        /// the base constructor.
        /// </summary>
        private string GetPropertyName(NotesDataBindingPropertyId currentPropertyId)
        {
            return this.PropertyNames[(int)currentPropertyId];
        }

        /// <summary>
        /// For example, if DescriptionMember holds "Notes" and the new name strips to "Text", the
        /// slot becomes "Text", descriptors are rebuilt, each note's description is dirtied, and
        /// the mapped notification is raised. If the slot was null or empty, only the rebuild and
        /// the notification happen. A name that strips to the stored value does nothing.
        /// </summary>
        private void SetPropertyName(string name, NotesDataBindingPropertyId currentPropertyId)
        {
            string newValue = DataBindingUtils.StripMember(name);

            if (newValue != this.PropertyNames[(int)currentPropertyId])
            {
                string oldValue = this.PropertyNames[(int)currentPropertyId];
                // Taken before the overwrite, because it decides whether existing notes must be
                // invalidated.
                bool oldValueNotNullOrEmpty = oldValue != null && oldValue.Length > 0;

                this.PropertyNames[(int)currentPropertyId] = newValue;

                this.InitializePropertyDescriptors();

                // If the binding is changing from one member to another invalidate the value of the 
                // associated property on all the notes.
                //
                if (oldValueNotNullOrEmpty && this.OwnerCalendarInfo != null)
                {
                    // Runs only when a member was bound before, and invalidates just the one field
                    // tied to currentPropertyId on each note.
                    NotesCollection appts = this.OwnerCalendarInfo.Notes;

                    for (int i = 0; i < appts.Count; i++)
                    {
                        Infragistics.Win.UltraWinSchedule.Note appt = appts[i];

                        appt.DirtyBoundPropertyValue(currentPropertyId);
                    }
                }

                // Raised for every real change, including a first binding.
                this.NotifyPropChange(notificationMapping[(int)currentPropertyId]);
            }
        }

        #endregion Private Helper Methods

        #region Properties

        /// <summary>
        /// Each member property stores a stripped member name via SetPropertyName and reads it via
        /// GetPropertyName. The Editor attribute offers the designer's data-member picker.
        /// </summary>
        [LocalizedCategory("LC_Data")]
        [DefaultValue(null)]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("NotesDataBinding_P_DateMember")]
        public string DateMember
        {
            get
            {
                return this.GetPropertyName(NotesDataBindingPropertyId.DateMember);
            }
            set
            {
                SetPropertyName(value, NotesDataBindingPropertyId.DateMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("NotesDataBinding_P_DescriptionMember")]
        [DefaultValue(null)]
        public string DescriptionMember
        {
            get
            {
                return this.GetPropertyName(NotesDataBindingPropertyId.DescriptionMember);
            }
            set
            {
                SetPropertyName(value, NotesDataBindingPropertyId.DescriptionMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [DefaultValue(null)]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [LocalizedDescription("NotesDataBinding_P_OwnerKeyMember")]
        public string OwnerKeyMember
        {
            get
            {
                return this.GetPropertyName(NotesDataBindingPropertyId.OwnerKeyMember);
            }
            set
            {
                SetPropertyName(value, NotesDataBindingPropertyId.OwnerKeyMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [DefaultValue(null)]
        [LocalizedDescription("NotesDataBinding_P_DataKeyMember")]
        public string DataKeyMember
        {
            get
            {
                return this.GetPropertyName(NotesDataBindingPropertyId.DataKeyMember);
            }
            set
            {
                SetPropertyName(value, NotesDataBindingPropertyId.DataKeyMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
        [DefaultValue(null)]
        [LocalizedDescription("NotesDataBinding_P_AllPropertiesMember")]
        public string AllPropertiesMember
        {
            get
            {
                return this.GetPropertyName(NotesDataBindingPropertyId.AllPropertiesMember);
            }
            set
            {
                SetPropertyName(value, NotesDataBindingPropertyId.AllPropertiesMember);
            }
        }

        [LocalizedCategory("LC_Data")]
        [DefaultValue(null)]
        [LocalizedDescription("NotesDataBinding_P_DateTimeFormatString")]
        public string DateTimeFormatString
        {
            get
            {
                return this.dateTimeFormatString;
            }
            set
            {
                // String value comparison, so an equal string raises no notification.
                if (value != this.dateTimeFormatString)
                {
                    this.dateTimeFormatString = value;
                    this.NotifyPropChange(PropertyIds.DateTimeFormatString);
                }
            }
        }

        /// <summary>
        /// The converter and editor let the property grid choose a provider. Persistence is
        /// governed by ShouldSerializeDateTimeFormatInfo.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LD_DataBinding_P_FormatProvider")]
        [
        TypeConverter(typeof(FormatProviderTypeConverter)),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Editor(typeof(FormatProviderEditor), typeof(UITypeEditor))
        ]
        public IFormatProvider DateTimeFormatInfo
        {
            get
            {
                return this.dateTimeFormatInfo;
            }
            set
            {
                // Interface != compares references, so any different provider object counts as a
                // change.
                if (value != this.dateTimeFormatInfo)
                {
                    this.dateTimeFormatInfo = value;
                    this.NotifyPropChange(PropertyIds.DateTimeFormatInfo);
                }
            }
        }

        /// <summary>
        /// Returns true only when a provider is set; the designer uses this to decide whether to
        /// persist it.
        /// </summary>
        protected bool ShouldSerializeDateTimeFormatInfo()
        {
            return this.dateTimeFormatInfo != null;
        }

        /// <summary>
        /// Uses the setter, so a notification is raised only if a provider was set.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetDateTimeFormatInfo()
        {
            this.DateTimeFormatInfo = null;
        }

        #endregion	// Properties

        #region Serialization Methods

        /// <summary>
        /// Returns true if any member name or the format string is non-null, either mode differs
        /// from its default, or the base has state to persist.
        /// </summary>
        public bool ShouldSerialize()
        {
            if (this.DateMember != null ||
                this.DescriptionMember != null ||
                this.OwnerKeyMember != null ||
                this.DataKeyMember != null ||
                this.AllPropertiesMember != null ||
                this.DateTimeFormatString != null ||
                this.allPropertiesMemberSerializationMode != DateSerializationMode.SerializeDatesAsUniversalTime ||
                this.dateMembersSerializationMode != DateSerializationMode.SerializeDatesAsLocalTime ||
                base.ShouldSerialize())
            {
                return true;
            }

            return false;
        }	

        /// <summary>
        /// Every assignment goes through its setter, so each member name that changes triggers a
        /// rebuild, possible dirtying and a notification. Both mode setters notify even when the
        /// value is unchanged. base.Reset runs last.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public override void Reset()
        {
            this.AllPropertiesMember = string.Empty;
            this.AllPropertiesMemberSerializationMode = DateSerializationMode.SerializeDatesAsUniversalTime;
            this.DataKeyMember = string.Empty;
            this.DateMembersSerializationMode = DateSerializationMode.SerializeDatesAsLocalTime;
            this.DateTimeFormatInfo = null;
            this.DateTimeFormatString = null;
            this.DescriptionMember = string.Empty;
            this.OwnerKeyMember = string.Empty;
            base.Reset();
        }

        #region DateTime Serialization Mode

        /// <summary>
        /// The setter has no equality check: every assignment, even of the current value, stores it
        /// and raises an AllPropertiesMember notification.
        /// </summary>
        [LocalizedDescription("NotesDataBinding_P_AllPropertiesMemberSerializationMode")]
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
                this.allPropertiesMemberSerializationMode = value;

                this.NotifyPropChange(PropertyIds.AllPropertiesMember);
            }
        }

        /// <summary>
        /// Like the all-properties mode, every assignment raises a DateMembersSerializationMode
        /// notification, whether or not the value changed.
        /// </summary>
        [LocalizedCategory("LC_Data")]
        [DefaultValue(DateSerializationMode.SerializeDatesAsLocalTime)]
        [LocalizedDescription("NotesDataBinding_P_DateMembersSerializationMode")]
        public DateSerializationMode DateMembersSerializationMode
        {
            get
            {
                return (DateSerializationMode)this.dateMembersSerializationMode;
            }

            set
            {
                this.dateMembersSerializationMode = value;

                this.NotifyPropChange(PropertyIds.DateMembersSerializationMode);
            }
        }

        #endregion DateTime Serialization Mode

        #endregion // Serialization Methods
    }
}
