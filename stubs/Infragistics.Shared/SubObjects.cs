// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// disposable objects, sub-objects that tell their owner of property changes, keyed sub-objects, and
// the colours of the Office XP menu look. Written from the callers' use.

using System;
using System.ComponentModel;

namespace Infragistics.Shared
{
    // An object that can be disposed once; OnDispose is where a derived class lets go of what it holds.
    public abstract class DisposableObject : IDisposable
    {
        private bool disposed;

        [Browsable(false)]
        public bool Disposed
        {
            get { return disposed; }
        }

        public void Dispose()
        {
            if (disposed)
                return;
            disposed = true;
            OnDispose();
            GC.SuppressFinalize(this);
        }

        protected virtual void OnDispose()
        {
        }

        // Throws when the object has been disposed.
        public void VerifyNotDisposed()
        {
            if (disposed)
                throw new ObjectDisposedException(GetType().Name);
        }
    }

    public delegate void SubObjectPropChangeEventHandler(PropChangeInfo propChangeInfo);

    // What changed: the object, the property id, and the change further down that caused it (Trigger).
    public class PropChangeInfo
    {
        private readonly object source;
        private readonly object propId;
        private readonly PropChangeInfo trigger;

        public PropChangeInfo(object source, object propId, PropChangeInfo trigger)
        {
            this.source = source;
            this.propId = propId;
            this.trigger = trigger;
        }

        public object Source
        {
            get { return source; }
        }

        public object PropId
        {
            get { return propId; }
        }

        public PropChangeInfo Trigger
        {
            get { return trigger; }
        }

        // The first change in the chain (this one, then its triggers) whose property id equals propId; null if none.
        public PropChangeInfo FindPropId(object propId)
        {
            for (PropChangeInfo info = this; info != null; info = info.trigger)
            {
                if (Equals(info.propId, propId))
                    return info;
            }
            return null;
        }

        // The first source in the chain that is of the given type; null if none.
        public object FindSource(Type type)
        {
            for (PropChangeInfo info = this; info != null; info = info.trigger)
            {
                if (info.source != null && type.IsInstanceOfType(info.source))
                    return info.source;
            }
            return null;
        }
    }

    // An object owned by another, which it tells of its property changes through SubObjectPropChanged.
    public abstract partial class SubObjectBase : DisposableObject
    {
        private object tag;

        public event SubObjectPropChangeEventHandler SubObjectPropChanged;

        public virtual object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        public void ResetTag()
        {
            Tag = null;
        }

        protected virtual void NotifyPropChange(object propId, PropChangeInfo trigger)
        {
            SubObjectPropChangeEventHandler handler = SubObjectPropChanged;
            if (handler != null)
                handler(new PropChangeInfo(this, propId, trigger));
        }

        protected void NotifyPropChange(object propId)
        {
            NotifyPropChange(propId, null);
        }
    }

    // A sub-object with a key, unique within the collection that holds it.
    public abstract partial class KeyedSubObjectBase : SubObjectBase
    {
        private string key;

        protected KeyedSubObjectBase()
        {
        }

        protected KeyedSubObjectBase(string key)
        {
            this.key = key;
        }

        public virtual string Key
        {
            get { return key; }
            set { key = value; }
        }

        public virtual void ResetKey()
        {
            Key = null;
        }

        public override string ToString()
        {
            return key ?? string.Empty;
        }
    }
}

namespace Infragistics.Shared
{
    // The colours of the Office XP menu look.
    public static class XPItemColor
    {
        public static readonly System.Drawing.Color MenuDroppedBackColor = System.Drawing.Color.FromArgb(252, 252, 249);
        public static readonly System.Drawing.Color MenuDroppedBorder = System.Drawing.Color.FromArgb(102, 102, 102);
        public static readonly System.Drawing.Color HighlightMouseOver = System.Drawing.Color.FromArgb(182, 189, 210);
        public static readonly System.Drawing.Color HighlightBorder = System.Drawing.Color.FromArgb(10, 36, 106);
    }
}
