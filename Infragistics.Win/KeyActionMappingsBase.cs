using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win;
using System.Collections;

namespace Infragistics.Win
{
    /// <summary>
    /// Provides a base class for KeyActionMappings.
    /// </summary>
    public abstract class KeyActionMappingsBase : Infragistics.Shared.DisposableObjectCollectionBase
    {
        private ActionStateMappingsCollection actionStateMappingsCollection;
        private int initialCapacity;
        /// <summary>
        /// Once true, the defaults are never loaded again. Clear sets it so an emptied collection
        /// stays empty; Reset clears it so the defaults return on next access.
        /// </summary>
        private bool mappingsAlreadyLoaded;

        #region Constructors

        /// <summary>
        /// recommneded size of memberList
        /// </summary> 
        protected KeyActionMappingsBase(int initialCapacity)
        {
            this.initialCapacity = initialCapacity;
        }

        #endregion

        #region Properties

        #region Count
        /// <summary>
        /// Gets the count of key action mappings.
        /// </summary>
        public override int Count
        {
            get
            {
                // Reading Count may trigger loading of the default mappings.
                this.VerifyMappingsAreLoaded();

                return base.Count;
            }
        }
        #endregion

        #region InitialCapacity

        /// <summary>
        /// Returns value indicating the initial capacity of the collection.
        /// </summary>
        protected override int InitialCapacity
        {
            get
            {
                return this.initialCapacity;
            }
        }

        #endregion

        #region IsReadOnly
        /// <summary>
        /// Gets a read-only value indicating whether the collection is modifiable.
        /// </summary>
        /// 
        public override bool IsReadOnly
        {
            get
            {
                return false;
            }
        }
        #endregion

        #region ActionStateMappings

        protected ActionStateMappingsCollection ActionStateMappings
        {
            get
            {
                if (null == this.actionStateMappingsCollection)
                {
                    this.actionStateMappingsCollection = this.CreateActionStateMappingsCollection();
                }

                return this.actionStateMappingsCollection;
            }
        }

        #endregion

        #endregion

        #region Methods

        #region CreateActionStateMappingsCollection
        protected abstract ActionStateMappingsCollection CreateActionStateMappingsCollection();
        #endregion

        #region IsActionAllowed
        /// <summary>
        /// Determines if the action is allowed.
        /// </summary>
        public bool IsActionAllowed(System.Enum actionCode, long currentState)
        {
            // This can be null when the derived factory returns null.
            if (null == this.ActionStateMappings)
                return false;
            
            return this.ActionStateMappings.IsActionAllowed(actionCode, currentState);
        }
        #endregion

        #region Add
        /// <summary>
        /// Adds a KeyActionMapping to the collection.
        /// </summary>
        public int Add(KeyActionMappingBase mapping)
        {
            this.VerifyMappingsAreLoaded();

            // The defaults are loaded before the first user Add, so custom mappings are appended
            // after the built-in ones instead of replacing them.
            return List.Add(mapping);
        }
        #endregion

        #region Clear
        /// <summary>
        /// Clears the key action mappings.
        /// </summary>
        public void Clear()
        {
            this.List.Clear();

            this.mappingsAlreadyLoaded = true;
        }
        #endregion

        #region GetActionMappings
        /// <summary>
        /// Returns an array of keyactionmappings based on the provided parameters.
        /// </summary>
        public KeyActionMappingBase[] GetActionMappings(Keys keyCode, long state, SpecialKeys specialKeyState)
        {
            this.VerifyMappingsAreLoaded();

            if (this.Count < 1)
                return null;

            // Results keep collection order, which decides precedence, including where a bypass
            // stops the scan.
            System.Collections.ArrayList list = new System.Collections.ArrayList(3);

            foreach (KeyActionMappingBase keyActionMapping in this)
            {
                if (keyActionMapping.DoesMappingApply(
                    keyCode,
                    state,
                    specialKeyState))
                {
                    list.Add(keyActionMapping);

                    // bypass if indicated.
                    if (keyActionMapping.ByPassTrailingActions)
                        break;
                }
            }

            // Returns an empty array when nothing matches, but null when the collection is empty.
            return (KeyActionMappingBase[])list.ToArray(typeof(KeyActionMappingBase));
        }
        #endregion

        #region GetCurrentSpecialKeyState
        /// <summary>
        /// Get the current special key combination.
        /// </summary>
        /// <returns></returns>
        public static SpecialKeys GetCurrentSpecialKeyState()
        {
            // Reads the live keyboard state, not the state from any event.
            Keys keyModifierData = Control.ModifierKeys;
            SpecialKeys currentSpecialKeys = 0;

            if (0 != ((int)Keys.Shift & (int)keyModifierData))
                currentSpecialKeys |= SpecialKeys.Shift;

            if (0 != ((int)Keys.Control & (int)keyModifierData))
                currentSpecialKeys |= SpecialKeys.Ctrl;

            if (0 != ((int)Keys.Alt & (int)keyModifierData))
                currentSpecialKeys |= SpecialKeys.Alt;

            return currentSpecialKeys;
        }
        #endregion

        #region Insert
        /// <summary>
        /// Inserts a KeyActionMappingBase into the collection at the specified index.
        /// </summary>
        public void Insert(int index, KeyActionMappingBase mapping)
        {
            this.VerifyMappingsAreLoaded();

            List.Insert(index, mapping);
        }
        #endregion

        #region IsKeyMapped
        /// <summary>
        /// Returns true if the key has a mapping.
        /// </summary>
        public bool IsKeyMapped(Keys keyData, long state)
        {
            this.VerifyMappingsAreLoaded();

            if (this.Count < 1)
                return false;

            SpecialKeys currentSpecialKeys = 0;

            // Determine special keys and adjust the key data bits if necessary
            if (Keys.Control == (keyData & Keys.Control))
            {
                keyData &= ~Keys.Control;
                currentSpecialKeys |= SpecialKeys.Ctrl;
            }
            if (Keys.Shift == (keyData & Keys.Shift))
            {
                keyData &= (Keys)(~Keys.Shift);
                currentSpecialKeys |= SpecialKeys.Shift;
            }
            if (Keys.Alt == (keyData & Keys.Alt))
            {
                keyData &= ~Keys.Alt;
                currentSpecialKeys |= SpecialKeys.Alt;
            }

            foreach (KeyActionMappingBase keyActionMapping in this)
            {
                if (keyActionMapping.DoesMappingApply(keyData, state, currentSpecialKeys))
                    return true;
            }

            return false;
        }
        #endregion

        #region LoadDefaultMappings
        /// <summary>
        /// Loads the default mapping definitions.
        /// </summary>
        public abstract void LoadDefaultMappings();
        #endregion

        #region Remove
        /// <summary>
        /// Removes the key action mapping from the collection.
        /// </summary>
        public void Remove(KeyActionMappingBase mapping)
        {
            // This overload does not trigger default loading, unlike Remove(int).
            List.Remove(mapping);
        }

        /// <summary>
        /// Removes the key action mapping from the collection.
        /// </summary>
        public void Remove(int index)
        {
            this.VerifyMappingsAreLoaded();

            List.RemoveAt(index);
        }
        #endregion

        #region RemoveRange
        /// <summary>
        /// Removes the specified range items.
        /// </summary>
        public void RemoveRange(int index, int count)
        {
            this.VerifyMappingsAreLoaded();

            List.RemoveRange(index, count);
        }
        #endregion

        #region Reset
        /// <summary>
        /// Clears the contents of the collection and reloads the default.
        /// </summary>
        public void Reset()
        {
            // Clear sets the flag to true and the next line resets it, so the defaults reload
            // lazily on next access.
            this.Clear();
            this.mappingsAlreadyLoaded = false;
        }
        #endregion

        #region VerifyMappingsAreLoaded
        ///<summary>
        /// Determines if the mappings are loaded and if not reloads the default mappings.
        /// </summary>
        protected void VerifyMappingsAreLoaded()
        {
            // Make sure we have some mappings.
            if (this.mappingsAlreadyLoaded)
                return;

            // Defaults load only when the list is empty; the flag is set first so the Add calls
            // inside LoadDefaultMappings do not re-enter this load.
            if (base.Count < 1)
            {
                this.mappingsAlreadyLoaded = true;
                this.LoadDefaultMappings();
            }
        }
        #endregion
        #endregion

        #region ActionStateMapping class

        protected class ActionStateMapping
        {
            private System.Enum actionCode;
            private long stateDisallowed;
            private long stateRequired;

            public ActionStateMapping(System.Enum actionCode, long stateDisallowed, long stateRequired)
            {
                this.actionCode = actionCode;
                this.stateDisallowed = stateDisallowed;
                this.stateRequired = stateRequired;
            }

            public System.Enum ActionCode
            {
                get
                {
                    return this.actionCode;
                }
            }

            public long StateDisallowed
            {
                get
                {
                    return this.stateDisallowed;
                }
            }

            public long StateRequired
            {
                get
                {
                    return this.stateRequired;
                }
            }
        }

        #endregion //ActionStateMapping class

        #region ActionStateMappingsCollection class

        protected class ActionStateMappingsCollection : Infragistics.Shared.DisposableObjectCollectionBase
        {

            private int initialCapacity;
            /// <summary>
            /// A null array throws here.
            /// </summary>
            public ActionStateMappingsCollection(ActionStateMapping[] actionStateMappings)
            {
                this.initialCapacity = actionStateMappings.Length;

                List.AddRange(actionStateMappings);
            }

            public bool IsActionAllowed(System.Enum actionCode, long currentState)
            {
                ActionStateMapping actionState;
                // Returns true on the first entry for this action whose state conditions hold; an
                // action with no entry is disallowed.
                for (int i = 0; i < this.Count; ++i)
                {
                    actionState = (ActionStateMapping)List[i];

                    if (0 == actionState.ActionCode.CompareTo(actionCode))
                    {
                        // True when every required bit is already set in currentState.
                        if (currentState == (currentState | actionState.StateRequired))
                        {
                            if (0 == (currentState & actionState.StateDisallowed))
                                return true;
                        }
                    }
                }

                return false;
            }

            #region InitialCapacity

            /// <summary>
            /// Returns value indicating the initial capacity of the collection.
            /// </summary>
            protected override int InitialCapacity
            {
                get
                {
                    return this.initialCapacity;
                }
            }

            #endregion

            #region IsReadOnly
            /// <summary>
            /// Gets a read-only value indicating whether the collection is modifiable.
            /// </summary>
            /// 
            public override bool IsReadOnly
            {
                get
                {
                    return true;
                }
            }
            #endregion

        }

        #endregion //ActionStateMappingsCollection class
    }
}
