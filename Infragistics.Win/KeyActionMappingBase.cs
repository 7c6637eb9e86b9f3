#region Using directives

using System;
using System.Windows.Forms;

#endregion Using directives


namespace Infragistics.Win
{
    /// <summary>
    /// Defines when an action should be performed.
    /// </summary>
    public abstract class KeyActionMappingBase : Infragistics.Shared.DisposableObject
    {
        /// <summary>
        /// Matching is exact: a mapping on Keys.A never fires for Ctrl+A encoded in keyCode;
        /// modifiers are checked through the special-key fields.
        /// </summary>
        private System.Windows.Forms.Keys keyCode;
        private System.Enum actionCode;
        /// <summary>
        /// Editor state bit masks: every required bit must be present and no disallowed bit may be
        /// set.
        /// </summary>
        private long stateDisallowed;
        private long stateRequired;
        private SpecialKeys specialKeysDisallowed;
        private SpecialKeys specialKeysRequired;
        /// <summary>
        /// When set, GetActionMappings stops scanning after this mapping matches.
        /// </summary>
        private bool byPassTrailingActions;
        #region Constructors

        /// <summary>
        /// Single key maps to a specified action for when certain editor states are and/or are not present.
        /// </summary>
        /// <param name="keyCode"></param>
        /// <param name="actionCode"></param>
        /// <param name="stateDisallowed"></param>
        /// <param name="stateRequired"></param>
        /// <param name="specialKeysDisallowed"></param>
        /// <param name="specialKeysRequired"></param>
        /// <param name="byPassTrailingActions">ByPass trailing key action mappings.</param>
        protected KeyActionMappingBase(
            System.Windows.Forms.Keys keyCode,
            System.Enum actionCode,
            long stateDisallowed,
            long stateRequired,
            SpecialKeys specialKeysDisallowed,
            SpecialKeys specialKeysRequired,
            bool byPassTrailingActions)
        {
            Initialize(keyCode, actionCode, stateDisallowed, stateRequired, specialKeysDisallowed, specialKeysRequired, byPassTrailingActions);
        }

        /// <summary>
        /// Single key maps to a specified action for when certain editor states are and/or are not present.
        /// </summary>
        /// <param name="keyCode"></param>
        /// <param name="actionCode"></param>
        /// <param name="stateDisallowed"></param>
        /// <param name="stateRequired"></param>
        /// <param name="specialKeysDisallowed"></param>
        /// <param name="specialKeysRequired"></param>
        protected KeyActionMappingBase(
            System.Windows.Forms.Keys keyCode,
            System.Enum actionCode,
            long stateDisallowed,
            long stateRequired,
            SpecialKeys specialKeysDisallowed,
            SpecialKeys specialKeysRequired)
        {
            Initialize(keyCode, actionCode, stateDisallowed, stateRequired, specialKeysDisallowed, specialKeysRequired, false);
        }

        private void Initialize(System.Windows.Forms.Keys keyCode,
            System.Enum actionCode,
            long stateDisallowed,
            long stateRequired,
            SpecialKeys specialKeysDisallowed,
            SpecialKeys specialKeysRequired,
            bool byPassTrailingActions)
        {
            this.keyCode = keyCode;
            this.actionCode = actionCode;
            this.stateDisallowed = stateDisallowed;
            this.stateRequired = stateRequired;
            this.specialKeysDisallowed = specialKeysDisallowed;
            this.specialKeysRequired = specialKeysRequired;
            this.byPassTrailingActions = byPassTrailingActions;
        }

        #endregion

        #region ByPassTrailingActions

        /// <summary>
        /// Indicates if the key action should by pass trailing key action mappings.
        /// </summary>
        public bool ByPassTrailingActions
        {
            get
            {
                return this.byPassTrailingActions;
            }
            set
            {
                this.byPassTrailingActions = value;
            }
        }

        #endregion

        #region OnDispose

        /// <summary>
        /// OnDispose Method
        /// </summary>
        protected override void OnDispose()
        {
        }

        #endregion //OnDispose
        #region KeyCode_Property

        /// <summary>
        /// Gets or sets the keycode that is mapped to the action.
        /// </summary>
        public virtual System.Windows.Forms.Keys KeyCode
        {
            get { return this.keyCode; }
            set { this.keyCode = value; }
        }

        #endregion //KeyCode_Property

        #region ActionCode_Property

        /// <summary>
        /// Gets the action that occurs when the key is pressed.
        /// </summary>
        public System.Enum ActionCode
        {
            get { return this.actionCode; }
            set { this.actionCode = value; }
        }

        #endregion //ActionCode_Property

        #region StateDisallowed_Property

        /// <summary>
        /// Gets the editor states that must not be present for the action to occur.
        /// </summary>
        public long StateDisallowed
        {
            get { return this.stateDisallowed; }
            set { this.stateDisallowed = value; }
        }

        #endregion //StateDisallowed_Property

        #region StateRequired_Property

        /// <summary>
        /// Gets the editor states that must be present for the action to occur.
        /// </summary>
        public long StateRequired
        {
            get { return this.stateRequired; }
            set { this.stateRequired = value; }
        }

        #endregion //StateRequired_Property

        #region SpecialKeysDisallowed_Property

        /// <summary>
        /// Gets the special keys the must not be present for the action to occur.
        /// </summary>
        public SpecialKeys SpecialKeysDisallowed
        {
            get { return this.specialKeysDisallowed; }
            set 
            {
                // Only 0 to 7 are accepted, meaning combinations of three modifier bits. The
                // constructors bypass this check.
                if (0 > (int)value || 7 < (int)value)
                    throw new ArgumentException();

                this.specialKeysDisallowed = value; 
            }
        }

        #endregion //SpecialKeysDisallowed_Property

        #region SpecialKeysRequired_Property

        /// <summary>
        /// Gets the special keys that must be present for the action to occur.
        /// </summary>
        public SpecialKeys SpecialKeysRequired
        {
            get { return this.specialKeysRequired; }
            set 
            {
                if (0 > (int)value || 7 < (int)value)
                    throw new ArgumentException();

                this.specialKeysRequired = value; 
            }
        }

        #endregion //SpecialKeysRequired_Property

        #region DoesMappingApply

        /// <summary>
        /// Determines if the key action mapping applies.
        /// </summary>
        /// <param name="keyCode"></param>
        /// <param name="state"></param>
        /// <param name="specialKeys"></param>
        /// <returns></returns>
        public bool DoesMappingApply(Keys keyCode,
            long state,
            SpecialKeys specialKeys)
        {
            if (keyCode != this.keyCode)
                return false;

            // Required is a subset test; 0 required always passes.
            if ((state & this.stateRequired) != this.stateRequired)
                return false;

            // Any overlap with disallowed rejects. For example, Left with AltCtrl disallowed fails
            // for Ctrl+Left, so WordLeft can take it.
            if (0 != ((this.stateDisallowed) & (state)))
                return false;

            if ((specialKeys & this.specialKeysRequired) != this.specialKeysRequired)
                return false;

            if (0 != ((int)specialKeys & (int)this.specialKeysDisallowed))
                return false;

            return true;
        }

        #endregion //DoesMappingApply
    }
}
