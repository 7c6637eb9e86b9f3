// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// base of the calendar's data bindings. A binding names, for each field of an appointment (or note,
// or owner), the member of the data source's rows it comes from. SetDataBinding takes a data source
// (a DataTable, a DataSet with a member, or any list); each row becomes an item (DataBoundItemCreator),
// the valid items are put in the calendar's collection (ItemList), and the list's changes fill it again.

using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
    // The calendar collection a binding fills, as a list of items.
    internal abstract class DataBoundItemsBase : IEnumerable
    {
        public abstract int Count { get; }

        public abstract object this[int index] { get; }

        public abstract int Add(object value);

        public abstract void RemoveAt(int index);

        public abstract void Clear();

        // Tells the calendar the list has changed; with dirtyEveryItem each item reads its row again.
        public abstract void DirtyList(bool dirtyEveryItem);

        public abstract IEnumerator GetEnumerator();
    }

    public abstract class DataBindingsBase : SubObjectBase
    {
        private readonly UltraCalendarInfo ownerCalendarInfo;
        private readonly string[] propertyNames;
        private readonly PropertyDescriptor[] propertyDescriptors;
        private object dataSource;
        private string dataMember = string.Empty;
        private IList boundList;
        private Control bindingContextControl;

        protected DataBindingsBase(UltraCalendarInfo ownerCalendarInfo, int propertyCount)
        {
            this.ownerCalendarInfo = ownerCalendarInfo;
            propertyNames = new string[propertyCount];
            propertyDescriptors = new PropertyDescriptor[propertyCount];
        }

        public UltraCalendarInfo OwnerCalendarInfo
        {
            get { return ownerCalendarInfo; }
        }

        // The member names, one for each bound field.
        protected internal string[] PropertyNames
        {
            get { return propertyNames; }
        }

        internal abstract DataBoundItemsBase ItemList { get; }

        // A descriptor for a bound member that the rows' own properties do not have.
        protected abstract PropertyDescriptor ItemPropertyDescriptorCreator(Type type, string name);

        // The item of the row listObject at listIndex; isValidItem is false when the row gives none.
        internal abstract IDataBoundItem DataBoundItemCreator(int listIndex, object listObject, out bool isValidItem);

        // The control whose binding context finds the list of a data source and member.
        public Control BindingContextControl
        {
            get { return bindingContextControl; }
            set { bindingContextControl = value; }
        }

        // Binds to the list of the data source and member, and fills the calendar's collection from it.
        public void SetDataBinding(object dataSource, string dataMember)
        {
            IBindingList oldBindingList = boundList as IBindingList;
            if (oldBindingList != null)
                oldBindingList.ListChanged -= OnListChanged;
            this.dataSource = dataSource;
            this.dataMember = dataMember ?? string.Empty;
            boundList = dataSource == null ? null : ListBindingHelper.GetList(dataSource, this.dataMember) as IList;
            IBindingList bindingList = boundList as IBindingList;
            if (bindingList != null)
                bindingList.ListChanged += OnListChanged;
            InitializePropertyDescriptors();
            Refill();
            NotifyPropChange(PropertyIds.DataSource);
        }

        // Finds, for each member name, its property among the rows' properties.
        protected void InitializePropertyDescriptors()
        {
            PropertyDescriptorCollection properties = boundList == null ? null : ListBindingHelper.GetListItemProperties(boundList);
            for (int i = 0; i < propertyNames.Length; i++)
            {
                string name = propertyNames[i];
                if (string.IsNullOrEmpty(name) || properties == null)
                    propertyDescriptors[i] = null;
                else
                    propertyDescriptors[i] = properties.Find(name, true) ?? ItemPropertyDescriptorCreator(typeof(object), name);
            }
        }

        // The value of the row's field that the member at fieldIndex is bound to; null when none is bound or it is DBNull.
        internal object GetBoundValue(int fieldIndex, object listObject)
        {
            PropertyDescriptor property = propertyDescriptors[fieldIndex];
            if (property == null || listObject == null)
                return null;
            object value = property.GetValue(listObject);
            return value is DBNull ? null : value;
        }

        private void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted
                || e.ListChangedType == ListChangedType.PropertyDescriptorChanged)
                InitializePropertyDescriptors();
            Refill();
        }

        // Empties the calendar's collection and adds an item for each valid row.
        private void Refill()
        {
            DataBoundItemsBase items = ItemList;
            items.Clear();
            if (boundList != null)
            {
                for (int i = 0; i < boundList.Count; i++)
                {
                    bool isValidItem;
                    IDataBoundItem item = DataBoundItemCreator(i, boundList[i], out isValidItem);
                    if (isValidItem)
                        items.Add(item);
                }
            }
            items.DirtyList(false);
        }

        public bool ShouldSerialize()
        {
            return dataSource != null || !string.IsNullOrEmpty(dataMember);
        }

        public virtual void Reset()
        {
            SetDataBinding(null, string.Empty);
        }
    }

    // The binding of the calendar's owners: the members their key and name come from.
    public class OwnersDataBinding : DataBindingsBase
    {
        private readonly OwnersAdapter adapter;

        internal OwnersDataBinding(UltraCalendarInfo ownerCalendarInfo) : base(ownerCalendarInfo, 2)
        {
            adapter = new OwnersAdapter(ownerCalendarInfo.Owners);
        }

        internal override DataBoundItemsBase ItemList
        {
            get { return adapter; }
        }

        protected override PropertyDescriptor ItemPropertyDescriptorCreator(Type type, string name)
        {
            return null;
        }

        // Adds the row's owner when its key is new; the owner is added here, so the list adds nothing.
        internal override IDataBoundItem DataBoundItemCreator(int listIndex, object listObject, out bool isValidItem)
        {
            object key = GetBoundValue(0, listObject);
            isValidItem = key != null && OwnerCalendarInfo.Owners[Convert.ToString(key)] == null;
            if (isValidItem)
                OwnerCalendarInfo.Owners.Add(Convert.ToString(key), Convert.ToString(GetBoundValue(1, listObject)));
            return null;
        }

        private class OwnersAdapter : DataBoundItemsBase
        {
            private readonly OwnersCollection owners;

            public OwnersAdapter(OwnersCollection owners)
            {
                this.owners = owners;
            }

            public override int Count { get { return owners.Count; } }
            public override object this[int index] { get { return owners[index]; } }
            public override int Add(object value) { return owners.Count - 1; }
            public override void RemoveAt(int index) { owners.RemoveHelper(owners[index], true); }
            public override void Clear() { owners.ClearHelper(true); }
            public override void DirtyList(bool dirtyEveryItem) { owners.NotifyPropChange(PropertyIds.Owners); }
            public override IEnumerator GetEnumerator() { return owners.GetEnumerator(); }
        }
    }

    /// <summary>A data source's values converted to the types of the calendar's fields.</summary>
    internal static class DataBindingUtils
    {
        // "Member" and "Table.Member" name the same member: the part after the last dot.
        public static string StripMember(string name)
        {
            if (string.IsNullOrEmpty(name))
                return name;
            int dot = name.LastIndexOf('.');
            return dot >= 0 ? name.Substring(dot + 1) : name;
        }

        // The value as destinationType; a string date is read with the format string (when given) and
        // the format provider (else the culture). formatInfoIsInvariant says whether no provider was given.
        public static object DataBindConvert(object source, Type destinationType, System.Globalization.CultureInfo culture,
            string formatString, IFormatProvider formatInfo, out bool formatInfoIsInvariant)
        {
            formatInfoIsInvariant = formatInfo == null;
            IFormatProvider provider = formatInfo ?? culture;
            if (source == null || destinationType.IsInstanceOfType(source))
                return source;
            string text = source as string;
            if (text != null && destinationType == typeof(DateTime))
            {
                if (!string.IsNullOrEmpty(formatString))
                    return DateTime.ParseExact(text, formatString, provider);
                return DateTime.Parse(text, provider);
            }
            return Convert.ChangeType(source, destinationType, provider);
        }
    }
}
