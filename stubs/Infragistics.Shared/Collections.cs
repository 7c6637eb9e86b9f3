// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// the base collections (a list with a capacity and a read-only flag, and a list of keyed sub-objects)
// and the property-grid converter that shows a collection as expandable. Written from the callers' use.

using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;

namespace Infragistics.Shared
{
    public abstract class DisposableObjectCollectionBase : DisposableObject, ICollection
    {
        private ArrayList list;

        protected abstract int InitialCapacity { get; }

        public abstract bool IsReadOnly { get; }

        // The items; created with InitialCapacity on first use.
        protected ArrayList List
        {
            get
            {
                if (list == null)
                    list = new ArrayList(Math.Max(0, InitialCapacity));
                return list;
            }
        }

        public virtual int Count
        {
            get { return list == null ? 0 : list.Count; }
        }

        protected object GetItem(int index)
        {
            return List[index];
        }

        public bool Contains(object item)
        {
            return list != null && list.Contains(item);
        }

        public int IndexOf(object item)
        {
            return list == null ? -1 : list.IndexOf(item);
        }

        public IEnumerator GetEnumerator()
        {
            return List.GetEnumerator();
        }

        public void CopyTo(Array array, int index)
        {
            List.CopyTo(array, index);
        }

        bool ICollection.IsSynchronized
        {
            get { return false; }
        }

        object ICollection.SyncRoot
        {
            get { return List.SyncRoot; }
        }

        protected override void OnDispose()
        {
            if (list != null)
                list.Clear();
        }
    }

    // A list of keyed sub-objects, found by index or by key (keys compare without regard to case).
    public abstract class KeyedSubObjectsCollectionBase : DisposableObjectCollectionBase
    {
        public virtual bool AllowEmptyKeys
        {
            get { return true; }
        }

        protected new KeyedSubObjectBase GetItem(int index)
        {
            return (KeyedSubObjectBase)List[index];
        }

        protected KeyedSubObjectBase GetItem(string key)
        {
            int index = IndexOf(key);
            return index < 0 ? null : GetItem(index);
        }

        public int IndexOf(string key)
        {
            if (key == null)
                return -1;
            for (int i = 0; i < Count; i++)
            {
                if (string.Equals(GetItem(i).Key, key, StringComparison.OrdinalIgnoreCase))
                    return i;
            }
            return -1;
        }

        public bool Exists(string key)
        {
            return IndexOf(key) >= 0;
        }

        // Throws when the key is empty (and empty keys are not allowed) or already in the collection.
        protected void ValidateKeyDoesNotExist(string key)
        {
            if (string.IsNullOrEmpty(key))
            {
                if (!AllowEmptyKeys)
                    throw new ArgumentException("An empty key is not allowed.", "key");
                return;
            }
            if (IndexOf(key) >= 0)
                throw new ArgumentException("Key already exists: " + key, "key");
        }

        protected int InternalAdd(KeyedSubObjectBase item)
        {
            ValidateKeyDoesNotExist(item.Key);
            return List.Add(item);
        }

        protected void InternalRemoveAt(int index)
        {
            List.RemoveAt(index);
        }
    }

    // Shows a collection in a property grid as an expandable entry, one child property per item.
    public class ExpandableCollectionConverter : ExpandableObjectConverter
    {
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is ICollection)
                return SR.GetString("CollectionCount", ((ICollection)value).Count);
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
}
