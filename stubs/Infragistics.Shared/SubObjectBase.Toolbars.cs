// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// a sub-object's handler for the changes of the sub-objects it owns. Written from the callers' use.

namespace Infragistics.Shared
{
    public abstract partial class SubObjectBase
    {
        private SubObjectPropChangeEventHandler subObjectPropChangeHandler;

        // The one handler (made on first use) that a sub-object hooks to the SubObjectPropChanged of what it owns,
        // so that a later -= finds it.
        protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
        {
            get
            {
                if (subObjectPropChangeHandler == null)
                    subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(OnSubObjectPropChanged);
                return subObjectPropChangeHandler;
            }
        }

        // A change in an owned sub-object; by default passed on to this object's listeners with the same id.
        protected virtual void OnSubObjectPropChanged(PropChangeInfo propChange)
        {
            NotifyPropChange(propChange.PropId, propChange);
        }
    }
}
