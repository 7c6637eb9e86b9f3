// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// month view's key action mappings. Each mapping ties a key (with the modifier keys it needs) to an
// action, and to the states the control must be in (every required bit set, no disallowed bit set).
// An action is allowed in a state when one of its mappings fits the state.

using System;
using System.Collections;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule
{
    public class KeyActionMapping
    {
        private readonly Keys keyCode;
        private readonly UltraMonthViewSingleAction actionCode;
        private readonly long disallowedState;
        private readonly long requiredState;
        private readonly SpecialKeys disallowedSpecialKeys;
        private readonly SpecialKeys requiredSpecialKeys;

        public KeyActionMapping(Keys keyCode, UltraMonthViewSingleAction actionCode, UltraMonthViewSingleState disallowedState,
            UltraMonthViewSingleState requiredState, SpecialKeys disallowedSpecialKeys, SpecialKeys requiredSpecialKeys)
        {
            this.keyCode = keyCode;
            this.actionCode = actionCode;
            this.disallowedState = (long)disallowedState;
            this.requiredState = (long)requiredState;
            this.disallowedSpecialKeys = disallowedSpecialKeys;
            this.requiredSpecialKeys = requiredSpecialKeys;
        }

        public UltraMonthViewSingleAction ActionCode { get { return actionCode; } }

        // True when the control's state has every required bit and no disallowed one.
        public bool FitsState(long state)
        {
            return (state & requiredState) == requiredState && (state & disallowedState) == 0;
        }

        // True when the key data (key and modifiers) is this mapping's key with the modifiers it allows.
        public bool FitsKey(Keys keyData)
        {
            if ((keyData & Keys.KeyCode) != keyCode)
                return false;
            SpecialKeys held = SpecialKeys.None;
            if ((keyData & Keys.Shift) != 0) held |= SpecialKeys.Shift;
            if ((keyData & Keys.Control) != 0) held |= SpecialKeys.Ctrl;
            if ((keyData & Keys.Alt) != 0) held |= SpecialKeys.Alt;
            return (held & requiredSpecialKeys) == requiredSpecialKeys && (held & disallowedSpecialKeys) == 0;
        }
    }

    public class KeyActionMappings : IEnumerable
    {
        private readonly ArrayList mappings = new ArrayList();

        public KeyActionMappings()
        {
            const UltraMonthViewSingleState none = 0;
            UltraMonthViewSingleState editing = UltraMonthViewSingleState.InEditMode;
            // Moving the active day: not while an activity is edited.
            Add(Keys.Right, UltraMonthViewSingleAction.NextDay, editing, UltraMonthViewSingleState.HasActiveDay | UltraMonthViewSingleState.NextDayIsInMinMaxRange, SpecialKeys.Alt, SpecialKeys.None);
            Add(Keys.Left, UltraMonthViewSingleAction.PreviousDay, editing, UltraMonthViewSingleState.HasActiveDay | UltraMonthViewSingleState.PreviousDayIsInMinMaxRange, SpecialKeys.Alt, SpecialKeys.None);
            Add(Keys.Down, UltraMonthViewSingleAction.SameDayOfWeekInNextWeek, editing, UltraMonthViewSingleState.HasActiveDay, SpecialKeys.Alt, SpecialKeys.None);
            Add(Keys.Up, UltraMonthViewSingleAction.SameDayOfWeekInPreviousWeek, editing, UltraMonthViewSingleState.HasActiveDay, SpecialKeys.Alt, SpecialKeys.None);
            Add(Keys.Home, UltraMonthViewSingleAction.FirstDayInWeek, editing | UltraMonthViewSingleState.IsFirstVisibleDayInWeek, UltraMonthViewSingleState.HasActiveDay, SpecialKeys.Alt, SpecialKeys.None);
            Add(Keys.End, UltraMonthViewSingleAction.LastDayInWeek, editing, UltraMonthViewSingleState.HasActiveDay, SpecialKeys.Alt, SpecialKeys.None);
            Add(Keys.Space, UltraMonthViewSingleAction.ToggleDaySelection, editing, UltraMonthViewSingleState.HasActiveDay, SpecialKeys.Alt, SpecialKeys.Ctrl);
            Add(Keys.PageDown, UltraMonthViewSingleAction.ScrollDownByLargeChange, none, none, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.PageUp, UltraMonthViewSingleAction.ScrollUpByLargeChange, none, none, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.Tab, UltraMonthViewSingleAction.NextActivityByTab, none, none, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.Tab, UltraMonthViewSingleAction.PreviousActivityByTab, none, none, SpecialKeys.AltCtrl, SpecialKeys.Shift);
            // Editing an activity: F2 starts, Enter keeps the text, Escape puts the old one back.
            Add(Keys.F2, UltraMonthViewSingleAction.EnterEditMode, editing | UltraMonthViewSingleState.HasLockedActivitySelected, UltraMonthViewSingleState.ActivitySelected, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.Enter, UltraMonthViewSingleAction.ExitEditModeAndSaveChanges, none, editing, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.Escape, UltraMonthViewSingleAction.ExitEditModeAndCancelChanges, none, editing, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.Delete, UltraMonthViewSingleAction.RemoveSelectedActivities, editing | UltraMonthViewSingleState.HasLockedActivitySelected, UltraMonthViewSingleState.ActivitySelected, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.Enter, UltraMonthViewSingleAction.DisplayAppointmentDialog, editing, UltraMonthViewSingleState.AppointmentSelected | UltraMonthViewSingleState.AutoAppointmentDialog, SpecialKeys.All, SpecialKeys.None);
            Add(Keys.N, UltraMonthViewSingleAction.AddNewAppointment, editing, UltraMonthViewSingleState.DaySelected, SpecialKeys.AltShift, SpecialKeys.Ctrl);
        }

        private void Add(Keys key, UltraMonthViewSingleAction action, UltraMonthViewSingleState disallowed, UltraMonthViewSingleState required,
            SpecialKeys disallowedSpecialKeys, SpecialKeys requiredSpecialKeys)
        {
            mappings.Add(new KeyActionMapping(key, action, disallowed, required, disallowedSpecialKeys, requiredSpecialKeys));
        }

        public IEnumerator GetEnumerator()
        {
            return mappings.GetEnumerator();
        }

        // True when one of the action's mappings fits the state (an action without mappings is not restricted).
        public bool IsActionAllowed(Enum action, long state)
        {
            bool mapped = false;
            foreach (KeyActionMapping mapping in mappings)
            {
                if (!Equals(mapping.ActionCode, action))
                    continue;
                mapped = true;
                if (mapping.FitsState(state))
                    return true;
            }
            return !mapped;
        }

        // True when a mapping of the key fits the state.
        public bool IsKeyMapped(Keys keyData, long state)
        {
            foreach (KeyActionMapping mapping in mappings)
            {
                if (mapping.FitsKey(keyData) && mapping.FitsState(state))
                    return true;
            }
            return false;
        }

        // The actions the key maps to in the state, in the mappings' order.
        public UltraMonthViewSingleAction[] GetActions(Keys keyData, long state)
        {
            ArrayList actions = new ArrayList();
            foreach (KeyActionMapping mapping in mappings)
            {
                if (mapping.FitsKey(keyData) && mapping.FitsState(state))
                    actions.Add(mapping.ActionCode);
            }
            return (UltraMonthViewSingleAction[])actions.ToArray(typeof(UltraMonthViewSingleAction));
        }
    }
}
