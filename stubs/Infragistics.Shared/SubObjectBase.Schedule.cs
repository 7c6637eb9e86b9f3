// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// a sub-object's Tag in serialization info (kept when it can be serialized), and a keyed sub-object's
// test of whether its key needs saving.

using System.Runtime.Serialization;

namespace Infragistics.Shared
{
    public abstract partial class SubObjectBase
    {
        // Adds the Tag under "Tag" when it is set and serializable.
        protected void SerializeTag(SerializationInfo info)
        {
            object tag = Tag;
            if (tag != null && tag.GetType().IsSerializable)
                info.AddValue("Tag", tag);
        }

        protected void DeserializeTag(SerializationEntry entry)
        {
            Tag = entry.Value;
        }
    }

    public abstract partial class KeyedSubObjectBase
    {
        protected bool ShouldSerializeKey()
        {
            return !string.IsNullOrEmpty(Key);
        }
    }
}
