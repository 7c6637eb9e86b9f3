// Plain stand-in for part of the Infragistics.Win library, which can't be had: the base of a control's
// event manager, which keeps for each of its events (by number) whether it may be raised and how many
// times it is being raised at the moment.

namespace Infragistics.Win
{
    public abstract class EventManagerBase
    {
        private readonly bool[] disabled;
        private readonly int[] inProgress;
        private bool allEventsEnabled = true;

        protected EventManagerBase(int eventCount)
        {
            disabled = new bool[eventCount];
            inProgress = new int[eventCount];
        }

        // False stops every event, whatever each one's own setting.
        public bool AllEventsEnabled
        {
            get { return allEventsEnabled; }
            set { allEventsEnabled = value; }
        }

        protected bool InProgress(int eventIndex)
        {
            return inProgress[eventIndex] > 0;
        }

        protected bool IsEnabled(int eventIndex)
        {
            return allEventsEnabled && !disabled[eventIndex];
        }

        // True when every one of the events is enabled.
        protected bool IsEnabled(int[] eventIndexes)
        {
            foreach (int index in eventIndexes)
            {
                if (!IsEnabled(index))
                    return false;
            }
            return true;
        }

        protected void SetEnabled(int eventIndex, bool enabled)
        {
            disabled[eventIndex] = !enabled;
        }

        protected void SetEnabled(int[] eventIndexes, bool enabled)
        {
            foreach (int index in eventIndexes)
                SetEnabled(index, enabled);
        }

        protected void IncrementInProgress(int eventIndex)
        {
            inProgress[eventIndex]++;
        }

        protected void DecrementInProgress(int eventIndex)
        {
            if (inProgress[eventIndex] > 0)
                inProgress[eventIndex]--;
        }
    }
}
