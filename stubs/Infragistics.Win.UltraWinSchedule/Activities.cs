// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// objects a calendar information component keeps: appointments, notes, holidays and owners, with their
// collections. Appointments and notes can also come from a data source (see DataBindingsBase): then
// each keeps its row and reads its fields from it through the binding's members.

using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
    // An appointment or note that the controls can put an editor on.
    public interface IEditableActivity
    {
        /// <summary>
        /// Models appointments, notes, holidays and owners and the lists that hold them;
        /// appointments, notes and holidays keep a back reference to their UltraCalendarInfo, which
        /// the appointment and note collections set when an item is added. Most appointment setters
        /// report a change both on the item and to the calendar, note setters report it only on the
        /// item, and holiday setters report nothing. An owner is found lazily: while none is
        /// cached, a stored key is looked up in the calendar's Owners when Owner is read. A bound
        /// item's DirtyItem rereads its row through the calendar's binding and returns false for a
        /// missing start or date, an end before its start, or a format, cast or overflow error; any
        /// other exception is rethrown. Selection goes through the calendar's selected collections,
        /// which skip duplicates and absent items and notify only when their contents change.
        /// </summary>
        string Subject { get; set; }
        bool LockedResolved { get; }
    }

    // An object made from a row of a bound data source.
    public interface IDataBoundItem
    {
        // Reads the bound fields from the row again; false when the row gives no valid item.
        bool DirtyItem(bool dirtyAll);
    }

    /// <summary>An entry from a start to an end time with a subject.</summary>
    public class Appointment : SubObjectBase, ISelectableItem, IEditableActivity, IDataBoundItem
    {
        private UltraCalendarInfo calendarInfo;
        private DateTime startDateTime;
        private DateTime endDateTime;
        private string subject = string.Empty;
        private string location = string.Empty;
        private bool allDayEvent;
        private bool locked;
        private bool visible = true;
        private Owner owner;
        private string ownerKey;
        private Appearance appearance;
        private readonly object listObject;

        public Appointment(DateTime startDateTime, DateTime endDateTime, string subject)
        {
            this.startDateTime = startDateTime;
            this.endDateTime = endDateTime;
            this.subject = subject ?? string.Empty;
        }

        // An appointment made from the row listObject (at listIndex) of the bound data source.
        public Appointment(UltraCalendarInfo calendarInfo, int listIndex, object listObject)
        {
            this.calendarInfo = calendarInfo;
            this.listObject = listObject;
        }

        internal UltraCalendarInfo CalendarInfo
        {
            get { return calendarInfo; }
            set { calendarInfo = value; }
        }

        public DateTime StartDateTime
        {
            get { return startDateTime; }
            set
            {
                startDateTime = value;
                if (endDateTime < startDateTime)
                    endDateTime = startDateTime;
                Changed(PropertyIds.Appointment);
            }
        }

        public DateTime EndDateTime
        {
            get { return endDateTime; }
            set
            {
                endDateTime = value < startDateTime ? startDateTime : value;
                Changed(PropertyIds.Appointment);
            }
        }

        public string Subject
        {
            get { return subject; }
            set { subject = value ?? string.Empty; Changed(PropertyIds.Appointment); }
        }

        public string Location
        {
            get { return location; }
            set { location = value ?? string.Empty; Changed(PropertyIds.Appointment); }
        }

        public bool AllDayEvent
        {
            get { return allDayEvent; }
            set { allDayEvent = value; Changed(PropertyIds.Appointment); }
        }

        /// <summary>True when the user may not change the appointment.</summary>
        public bool Locked
        {
            get { return locked; }
            set { locked = value; }
        }

        public bool LockedResolved
        {
            get { return locked; }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; Changed(PropertyIds.Visible); }
        }

        // Shown when visible itself and its owner (if any) is visible.
        public bool VisibleResolved
        {
            get { return visible && (Owner == null || Owner.Visible); }
        }

        public Owner Owner
        {
            get
            {
                if (owner == null && ownerKey != null && calendarInfo != null)
                    owner = calendarInfo.Owners[ownerKey];
                return owner;
            }
            set { owner = value; ownerKey = value != null ? value.Key : null; Changed(PropertyIds.Appointment); }
        }

        // True when it ends on a later day than it starts (an all-day event's end at midnight is its last day's end).
        public bool IsMultiDay
        {
            get
            {
                DateTime lastDay = allDayEvent && endDateTime > startDateTime && endDateTime.TimeOfDay == TimeSpan.Zero
                    ? endDateTime.AddDays(-1) : endDateTime;
                return lastDay.Date > startDateTime.Date;
            }
        }

        // An appointment of no owner belongs to the unassigned owner.
        public bool IsAssociatedWithOwner(Owner owner)
        {
            if (owner == null)
                return true;
            Owner own = Owner;
            return own == owner || (own == null && owner.IsUnassigned);
        }

        public bool Selected
        {
            get { return calendarInfo != null && calendarInfo.SelectedAppointments.Contains(this); }
            set
            {
                if (calendarInfo == null)
                    return;
                if (value)
                    calendarInfo.SelectedAppointments.Add(this);
                else
                    calendarInfo.SelectedAppointments.Remove(this);
            }
        }

        public bool IsSelected
        {
            get { return Selected; }
        }

        public bool IsSelectable
        {
            get { return VisibleResolved; }
        }

        public bool HasAppearance
        {
            get { return appearance != null; }
        }

        public Appearance Appearance
        {
            get
            {
                if (appearance == null)
                    appearance = new Appearance();
                return appearance;
            }
        }

        // Copies the appearance's settings that are still requested.
        public void ResolveAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (appearance != null)
                appearance.MergeData(ref appData, ref requestedProps);
        }

        // True when the appointment takes part of start..end (one of no length, when it is in it).
        internal bool Overlaps(DateTime start, DateTime end)
        {
            if (endDateTime == startDateTime)
                return startDateTime >= start && startDateTime < end;
            return startDateTime < end && endDateTime > start;
        }

        private void Changed(PropertyIds id)
        {
            NotifyPropChange(id);
            if (calendarInfo != null)
                calendarInfo.NotifyPropChange(PropertyIds.Appointments, this);
        }

        bool IDataBoundItem.DirtyItem(bool dirtyAll)
        {
            if (calendarInfo == null || listObject == null)
                return false;
            AppointmentsDataBinding binding = calendarInfo.DataBindingsForAppointments;
            try
            {
                object start = binding.GetBoundValue((int)AppointmentsDataBindingPropertyId.StartDateTimeMember, listObject);
                object end = binding.GetBoundValue((int)AppointmentsDataBindingPropertyId.EndDateTimeMember, listObject);
                if (start == null || end == null)
                    return false;
                startDateTime = (DateTime)binding.ConvertDateTimeHelper(start, typeof(DateTime));
                endDateTime = (DateTime)binding.ConvertDateTimeHelper(end, typeof(DateTime));
                if (endDateTime < startDateTime)
                    return false;
                subject = Convert.ToString(binding.GetBoundValue((int)AppointmentsDataBindingPropertyId.SubjectMember, listObject)) ?? string.Empty;
                object allDay = binding.GetBoundValue((int)AppointmentsDataBindingPropertyId.AllDayEventMember, listObject);
                allDayEvent = allDay != null && Convert.ToBoolean(allDay);
                object key = binding.GetBoundValue((int)AppointmentsDataBindingPropertyId.OwnerKeyMember, listObject);
                ownerKey = key != null ? Convert.ToString(key) : null;
                owner = null;
                return true;
            }
            catch (Exception e)
            {
                if (e is FormatException || e is InvalidCastException || e is OverflowException)
                    return false;
                throw;
            }
        }

        // Reads the fields from the row again, after the member of the id was bound to another field.
        internal void DirtyBoundPropertyValue(AppointmentsDataBindingPropertyId id)
        {
            ((IDataBoundItem)this).DirtyItem(false);
        }

        public override string ToString()
        {
            return subject;
        }

        // An accessible object for the appointment, as the child at index of the parent's.
        public class AppointmentAccessibleObject : AccessibleObjectWrapper
        {
            private readonly Appointment appointment;
            private readonly Control control;
            private readonly AccessibleObject parent;

            public AppointmentAccessibleObject(Appointment appointment, Control control, AccessibleObject parent, int index)
            {
                this.appointment = appointment;
                this.control = control;
                this.parent = parent;
            }

            public override string Name
            {
                get { return "Appointment: " + appointment.Subject; }
                set { }
            }

            public override AccessibleObject Parent
            {
                get { return parent; }
            }

            public override AccessibleRole Role
            {
                get { return AccessibleRole.ListItem; }
            }

            protected override Control GetMarshallingControl()
            {
                return control;
            }
        }
    }

    /// <summary>A text kept for a date.</summary>
    public class Note : SubObjectBase, ISelectableItem, IEditableActivity, IDataBoundItem
    {
        // The least size of a note's element while it is edited.
        public const int EDIT_MODE_RECT_WIDTH = 100;
        public const int EDIT_MODE_RECT_HEIGHT = 50;

        private UltraCalendarInfo calendarInfo;
        private DateTime date;
        private string description = string.Empty;
        private bool locked;
        private bool visible = true;
        private Owner owner;
        private string ownerKey;
        private readonly object listObject;

        public Note(DateTime date, string description)
        {
            this.date = date;
            this.description = description ?? string.Empty;
        }

        // A note made from the row listObject (at listIndex) of the bound data source.
        public Note(UltraCalendarInfo calendarInfo, int listIndex, object listObject)
        {
            this.calendarInfo = calendarInfo;
            this.listObject = listObject;
        }

        internal UltraCalendarInfo CalendarInfo
        {
            get { return calendarInfo; }
            set { calendarInfo = value; }
        }

        public DateTime Date
        {
            get { return date; }
            set { date = value; NotifyPropChange(PropertyIds.Date); }
        }

        public string Description
        {
            get { return description; }
            set { description = value ?? string.Empty; NotifyPropChange(PropertyIds.DescriptionMember); }
        }

        string IEditableActivity.Subject
        {
            get { return Description; }
            set { Description = value; }
        }

        /// <summary>True when the user may not change the note.</summary>
        public bool Locked
        {
            get { return locked; }
            set { locked = value; }
        }

        public bool LockedResolved
        {
            get { return locked; }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; NotifyPropChange(PropertyIds.Visible); }
        }

        public bool VisibleResolved
        {
            get { return visible && (Owner == null || Owner.Visible); }
        }

        public Owner Owner
        {
            get
            {
                if (owner == null && ownerKey != null && calendarInfo != null)
                    owner = calendarInfo.Owners[ownerKey];
                return owner;
            }
            set { owner = value; ownerKey = value != null ? value.Key : null; }
        }

        public bool IsAssociatedWithOwner(Owner owner)
        {
            if (owner == null)
                return true;
            Owner own = Owner;
            return own == owner || (own == null && owner.IsUnassigned);
        }

        public bool Selected
        {
            get { return calendarInfo != null && calendarInfo.SelectedNotes.Contains(this); }
            set
            {
                if (calendarInfo == null)
                    return;
                if (value)
                    calendarInfo.SelectedNotes.Add(this);
                else
                    calendarInfo.SelectedNotes.Remove(this);
            }
        }

        public bool IsSelected
        {
            get { return Selected; }
        }

        public bool IsSelectable
        {
            get { return VisibleResolved; }
        }

        // A change of the note itself: the calendar's controls are told.
        internal void OnThisObjectChanged(PropChangeInfo propChange)
        {
            if (calendarInfo != null)
                calendarInfo.NotifyPropChange(PropertyIds.Notes, this);
        }

        bool IDataBoundItem.DirtyItem(bool dirtyAll)
        {
            if (calendarInfo == null || listObject == null)
                return false;
            NotesDataBinding binding = calendarInfo.DataBindingsForNotes;
            try
            {
                object value = binding.GetBoundValue((int)NotesDataBindingPropertyId.DateMember, listObject);
                if (value == null)
                    return false;
                date = (DateTime)binding.ConvertDateTimeHelper(value, typeof(DateTime));
                description = Convert.ToString(binding.GetBoundValue((int)NotesDataBindingPropertyId.DescriptionMember, listObject)) ?? string.Empty;
                object key = binding.GetBoundValue((int)NotesDataBindingPropertyId.OwnerKeyMember, listObject);
                ownerKey = key != null ? Convert.ToString(key) : null;
                owner = null;
                return true;
            }
            catch (Exception e)
            {
                if (e is FormatException || e is InvalidCastException || e is OverflowException)
                    return false;
                throw;
            }
        }

        internal void DirtyBoundPropertyValue(NotesDataBindingPropertyId id)
        {
            ((IDataBoundItem)this).DirtyItem(false);
        }

        public override string ToString()
        {
            return description;
        }

        public class NoteAccessibleObject : AccessibleObjectWrapper
        {
            private readonly Note note;
            private readonly Control control;
            private readonly AccessibleObject parent;

            public NoteAccessibleObject(Note note, Control control, AccessibleObject parent, int index)
            {
                this.note = note;
                this.control = control;
                this.parent = parent;
            }

            public override string Name
            {
                get { return "Note: " + note.Description; }
                set { }
            }

            public override AccessibleObject Parent
            {
                get { return parent; }
            }

            protected override Control GetMarshallingControl()
            {
                return control;
            }
        }
    }

    /// <summary>A named day or run of days off.</summary>
    public class Holiday : SubObjectBase, ISelectableItem
    {
        private UltraCalendarInfo calendarInfo;
        private readonly DateTime startDate;
        private readonly DateTime endDate;
        private string subject;
        private bool visible = true;
        private Appearance appearance;

        public Holiday(DateTime startDate, DateTime endDate, string subject)
        {
            this.startDate = startDate.Date;
            this.endDate = endDate.Date < startDate.Date ? startDate.Date : endDate.Date;
            this.subject = subject ?? string.Empty;
        }

        internal UltraCalendarInfo CalendarInfo
        {
            get { return calendarInfo; }
            set { calendarInfo = value; }
        }

        public DateTime StartDate
        {
            get { return startDate; }
        }

        public DateTime EndDate
        {
            get { return endDate; }
        }

        public string Subject
        {
            get { return subject; }
            set { subject = value ?? string.Empty; }
        }

        public int NumberOfDays
        {
            get { return (endDate - startDate).Days + 1; }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; }
        }

        public bool Selected
        {
            get { return calendarInfo != null && calendarInfo.SelectedHolidays.Contains(this); }
            set
            {
                if (calendarInfo == null)
                    return;
                if (value)
                    calendarInfo.SelectedHolidays.Add(this);
                else
                    calendarInfo.SelectedHolidays.Remove(this);
            }
        }

        public bool IsSelected
        {
            get { return Selected; }
        }

        public bool IsSelectable
        {
            get { return visible; }
        }

        public bool HasAppearance
        {
            get { return appearance != null; }
        }

        public Appearance Appearance
        {
            get
            {
                if (appearance == null)
                    appearance = new Appearance();
                return appearance;
            }
        }

        public class HolidayAccessibleObject : AccessibleObjectWrapper
        {
            private readonly Holiday holiday;
            private readonly Control control;
            private readonly AccessibleObject parent;

            public HolidayAccessibleObject(Holiday holiday, Control control, AccessibleObject parent, int index)
            {
                this.holiday = holiday;
                this.control = control;
                this.parent = parent;
            }

            public override string Name
            {
                get { return "Holiday: " + holiday.Subject; }
                set { }
            }

            public override AccessibleObject Parent
            {
                get { return parent; }
            }

            protected override Control GetMarshallingControl()
            {
                return control;
            }
        }
    }

    /// <summary>A person or resource whose activities a control can show apart.</summary>
    public class Owner : KeyedSubObjectBase
    {
        private string name;
        private bool visible = true;
        private readonly bool isUnassigned;

        internal Owner(string key, string name, bool isUnassigned) : base(key)
        {
            this.name = name;
            this.isUnassigned = isUnassigned;
        }

        public string Name
        {
            get { return name ?? Key ?? string.Empty; }
            set { name = value; }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; }
        }

        // The owner of the activities that have none.
        public bool IsUnassigned
        {
            get { return isUnassigned; }
        }
    }

    /// <summary>A list of the calendar's objects that tells the calendar when it changes.</summary>
    public abstract class CalendarCollectionBase : IEnumerable
    {
        private readonly UltraCalendarInfo calendarInfo;
        private readonly PropertyIds changeId;
        private readonly ArrayList list = new ArrayList();
        private int version;

        internal CalendarCollectionBase(UltraCalendarInfo calendarInfo, PropertyIds changeId)
        {
            this.calendarInfo = calendarInfo;
            this.changeId = changeId;
        }

        internal UltraCalendarInfo CalendarInfo
        {
            get { return calendarInfo; }
        }

        internal ArrayList List
        {
            get { return list; }
        }

        public int Count
        {
            get { return list.Count; }
        }

        public IEnumerator GetEnumerator()
        {
            return ((ArrayList)list.Clone()).GetEnumerator();
        }

        internal void BumpVersionNumber()
        {
            version++;
        }

        internal void CollectionChanged()
        {
            BumpVersionNumber();
        }

        // Tells the calendar's controls of a change of the collection.
        internal void NotifyPropChange(PropertyIds id)
        {
            if (calendarInfo != null)
                calendarInfo.NotifyPropChange(changeId, this);
        }

        internal int AddHelper(object item, bool notify)
        {
            if (item == null)
                return -1;
            int index = list.Add(item);
            BumpVersionNumber();
            if (notify)
                NotifyPropChange(changeId);
            return index;
        }

        internal void RemoveHelper(object item, bool notify)
        {
            list.Remove(item);
            BumpVersionNumber();
            if (notify)
                NotifyPropChange(changeId);
        }

        internal void ClearHelper(bool notify)
        {
            list.Clear();
            BumpVersionNumber();
            if (notify)
                NotifyPropChange(changeId);
        }

        public void Clear()
        {
            ClearHelper(true);
        }
    }

    /// <summary>The appointments of an UltraCalendarInfo, in the order they were added.</summary>
    public class AppointmentsCollection : CalendarCollectionBase
    {
        internal AppointmentsCollection(UltraCalendarInfo calendarInfo) : base(calendarInfo, PropertyIds.Appointments)
        {
        }

        public Appointment this[int index]
        {
            get { return (Appointment)List[index]; }
        }

        public Appointment Add(DateTime startDateTime, DateTime endDateTime, string subject)
        {
            Appointment appointment = new Appointment(startDateTime, endDateTime, subject);
            Add(appointment);
            return appointment;
        }

        public int Add(Appointment appointment)
        {
            return AddAppointmentHelper(appointment, true);
        }

        public void Remove(Appointment appointment)
        {
            RemoveHelper(appointment, true);
        }

        internal int AddAppointmentHelper(Appointment appointment, bool notify)
        {
            if (appointment != null)
                appointment.CalendarInfo = CalendarInfo;
            return AddHelper(appointment, notify);
        }

        // Reads every bound appointment's fields from its row again.
        internal void DirtyAllAppointments(bool notify)
        {
            foreach (Appointment appointment in List)
                ((IDataBoundItem)appointment).DirtyItem(true);
            if (notify)
                NotifyPropChange(PropertyIds.Appointments);
        }
    }

    /// <summary>The notes of an UltraCalendarInfo, in the order they were added.</summary>
    public class NotesCollection : CalendarCollectionBase
    {
        internal NotesCollection(UltraCalendarInfo calendarInfo) : base(calendarInfo, PropertyIds.Notes)
        {
        }

        public Note this[int index]
        {
            get { return (Note)List[index]; }
        }

        public Note Add(DateTime date, string description)
        {
            Note note = new Note(date, description);
            AddNoteHelper(note);
            NotifyPropChange(PropertyIds.Notes);
            return note;
        }

        public void Remove(Note note)
        {
            RemoveHelper(note, true);
        }

        internal int AddNoteHelper(Note note)
        {
            if (note != null)
                note.CalendarInfo = CalendarInfo;
            return AddHelper(note, false);
        }

        internal void DirtyAllNotes()
        {
            foreach (Note note in List)
                ((IDataBoundItem)note).DirtyItem(true);
        }
    }

    public class HolidaysCollection : CalendarCollectionBase
    {
        internal HolidaysCollection(UltraCalendarInfo calendarInfo) : base(calendarInfo, PropertyIds.Holidays)
        {
        }

        public Holiday this[int index]
        {
            get { return (Holiday)List[index]; }
        }
    }

    public class OwnersCollection : CalendarCollectionBase
    {
        private readonly Owner unassignedOwner;

        internal OwnersCollection(UltraCalendarInfo calendarInfo) : base(calendarInfo, PropertyIds.Owners)
        {
            unassignedOwner = new Owner(string.Empty, "(Unassigned)", true);
        }

        public Owner UnassignedOwner
        {
            get { return unassignedOwner; }
        }

        public Owner this[int index]
        {
            get { return (Owner)List[index]; }
        }

        // The owner of the key (keys compare without regard to case); null when none has it.
        public Owner this[string key]
        {
            get
            {
                foreach (Owner owner in List)
                {
                    if (string.Equals(owner.Key, key, StringComparison.OrdinalIgnoreCase))
                        return owner;
                }
                return null;
            }
        }

        public Owner Add(string key, string name)
        {
            if (this[key] != null)
                throw new ArgumentException("Key already exists: " + key, "key");
            Owner owner = new Owner(key, name, false);
            AddHelper(owner, true);
            return owner;
        }
    }

    // The owners the controls show: the unassigned owner when it is visible, then the visible owners.
    public class VisibleOwnersCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();

        internal VisibleOwnersCollection(OwnersCollection owners)
        {
            if (owners.UnassignedOwner.Visible)
                list.Add(owners.UnassignedOwner);
            foreach (Owner owner in owners)
            {
                if (owner.Visible)
                    list.Add(owner);
            }
        }

        public int Count
        {
            get { return list.Count; }
        }

        public Owner this[int index]
        {
            get { return (Owner)list[index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    /// <summary>A read-only selection of the calendar's objects (those of a day or a range).</summary>
    public abstract class SubsetCollectionBase : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();

        internal ArrayList List
        {
            get { return list; }
        }

        public int Count
        {
            get { return list.Count; }
        }

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }

        internal void Add(object item)
        {
            list.Add(item);
        }
    }

    public class AppointmentsSubsetCollection : SubsetCollectionBase
    {
        public Appointment this[int index]
        {
            get { return (Appointment)List[index]; }
        }
    }

    public class NotesSubsetCollection : SubsetCollectionBase
    {
        public Note this[int index]
        {
            get { return (Note)List[index]; }
        }
    }

    public class HolidaysSubsetCollection : SubsetCollectionBase
    {
        public Holiday this[int index]
        {
            get { return (Holiday)List[index]; }
        }
    }

    /// <summary>The selected objects of one kind; adding or removing one tells the calendar.</summary>
    public abstract class SelectedCollectionBase : IEnumerable
    {
        private readonly UltraCalendarInfo calendarInfo;
        private readonly PropertyIds changeId;
        private readonly ArrayList list = new ArrayList();

        internal SelectedCollectionBase(UltraCalendarInfo calendarInfo, PropertyIds changeId)
        {
            this.calendarInfo = calendarInfo;
            this.changeId = changeId;
        }

        public int Count
        {
            get { return list.Count; }
        }

        public bool Contains(object item)
        {
            return list.Contains(item);
        }

        public IEnumerator GetEnumerator()
        {
            return ((ArrayList)list.Clone()).GetEnumerator();
        }

        internal void Add(object item)
        {
            if (item == null || list.Contains(item))
                return;
            list.Add(item);
            calendarInfo.NotifyPropChange(changeId, item);
        }

        internal void Remove(object item)
        {
            if (!list.Contains(item))
                return;
            list.Remove(item);
            calendarInfo.NotifyPropChange(changeId, item);
        }

        public void Clear()
        {
            if (list.Count == 0)
                return;
            list.Clear();
            calendarInfo.NotifyPropChange(changeId, null);
        }
    }

    public class SelectedAppointmentsCollection : SelectedCollectionBase
    {
        internal SelectedAppointmentsCollection(UltraCalendarInfo calendarInfo) : base(calendarInfo, PropertyIds.SelectedAppointments)
        {
        }
    }

    public class SelectedNotesCollection : SelectedCollectionBase
    {
        internal SelectedNotesCollection(UltraCalendarInfo calendarInfo) : base(calendarInfo, PropertyIds.SelectedNotes)
        {
        }
    }

    public class SelectedHolidaysCollection : SelectedCollectionBase
    {
        internal SelectedHolidaysCollection(UltraCalendarInfo calendarInfo) : base(calendarInfo, PropertyIds.SelectedHolidays)
        {
        }
    }
}
