// Plain stand-in for part of the Infragistics.Win library, which can't be had: the holder of an
// appearance property (the appearance itself, or one of the component's shared appearances, found by
// key in its Appearances collection once the holder knows it), and that collection. The holder passes
// the changes of its appearance on to its own listeners. Written from the callers' use.

using System;
using Infragistics.Shared;

namespace Infragistics.Win
{
    [Serializable]
    public class AppearanceHolder : SubObjectBase
    {
        private AppearanceBase appearance;
        private string appearanceKey;
        private AppearancesCollection collection;

        // The component's shared appearances; a holder that names one by key takes it from here.
        public AppearancesCollection Collection
        {
            get { return collection; }
            set
            {
                collection = value;
                if (appearance == null && appearanceKey != null && collection != null && collection.Exists(appearanceKey))
                    Hook(collection[appearanceKey]);
            }
        }

        // The appearance held; a new one is made on first use.
        public AppearanceBase Appearance
        {
            get
            {
                if (appearance == null)
                    Hook(new Appearance());
                return appearance;
            }
            set
            {
                if (value == appearance)
                    return;
                appearanceKey = value != null && collection != null && collection.Contains(value) ? value.Key : null;
                Hook(value);
                NotifyPropChange(AppearancePropIds.Appearance);
            }
        }

        public bool HasAppearance
        {
            get { return appearance != null; }
        }

        // The appearance whose changes come through this holder (the one held).
        public AppearanceBase RootAppearance
        {
            get { return appearance; }
        }

        public bool ShouldSerialize()
        {
            return appearance != null && (appearanceKey != null || appearance.ShouldSerialize());
        }

        public void Reset()
        {
            if (appearance != null && appearanceKey == null)
                appearance.Reset();
            else
                Hook(null);
            appearanceKey = null;
        }

        // A holder of a copy of the appearance, or of the same shared appearance.
        public AppearanceHolder Clone()
        {
            AppearanceHolder clone = new AppearanceHolder();
            clone.collection = collection;
            clone.appearanceKey = appearanceKey;
            if (appearanceKey != null)
                clone.Hook(appearance);
            else if (appearance is Appearance)
            {
                Appearance copy = new Appearance();
                copy.ApplyData(((Appearance)appearance).ToData(), true);
                clone.Hook(copy);
            }
            return clone;
        }

        private void Hook(AppearanceBase newAppearance)
        {
            if (appearance != null)
                appearance.SubObjectPropChanged -= SubObjectPropChangeHandler;
            appearance = newAppearance;
            if (appearance != null)
                appearance.SubObjectPropChanged += SubObjectPropChangeHandler;
        }
    }

    // The shared appearances of a component, found by index or by key.
    public class AppearancesCollection : KeyedSubObjectsCollectionBase
    {
        protected override int InitialCapacity
        {
            get { return 4; }
        }

        public override bool IsReadOnly
        {
            get { return false; }
        }

        public AppearanceBase this[string key]
        {
            get { return (AppearanceBase)GetItem(key); }
        }
    }
}
