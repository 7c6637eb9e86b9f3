using System;
using System.Windows.Forms;

namespace Infragistics.Win.FormattedLinkLabel
{
    /// <summary>
    /// KeyActionMapping class
    /// </summary>
    public class KeyActionMapping : KeyActionMappingBase
    {
        #region Constructors

        /// <summary>
        /// Single key maps to an action based on a combination of special keys and editor state. If you do not want to take special keys into account use SpecialKeys.None.  If you do not want to check current editor state use FormattedLinkEditorState.None.
        /// </summary>
        public KeyActionMapping(System.Windows.Forms.Keys keyCode, 
            FormattedLinkEditorAction actionCode,
            FormattedLinkEditorState stateDisallowed,
            FormattedLinkEditorState stateRequired, 
            SpecialKeys specialKeysDisallowed,
            SpecialKeys specialKeysRequired)
            : base(
            keyCode,
            actionCode,
            (long)stateDisallowed,
            (long)stateRequired,
            specialKeysDisallowed,
            specialKeysRequired)
        { }

        #endregion

        #region ActionCode Property

        /// <summary>
        /// Get or set the FormattedLinkEditorAction for the mapping.
        /// </summary>
        public new FormattedLinkEditorAction ActionCode
        {
            get
            {
                return
                    (FormattedLinkEditorAction)base.ActionCode;
            }

            set
            {
                base.ActionCode = value;
            }
        }

        #endregion //ActionCode Property

        #region StateDisallowed Property

        /// <summary>
        /// Gets or sets the editor states that must not be present for the action to occur.
        /// </summary>
        public new FormattedLinkEditorState StateDisallowed
        {
            get
            {
                return
                    (FormattedLinkEditorState)base.StateDisallowed;
            }

            set
            {
                // The cast to int truncates state values that do not fit in 32 bits.
                base.StateDisallowed = (int)value;
            }
        }

        #endregion //StateDisallowed Property

        #region StateRequired Property

        /// <summary>
        /// Gets or sets the editor states that must be present for the action to occur.
        /// </summary>
        public new FormattedLinkEditorState StateRequired
        {
            get
            {
                return
                    (FormattedLinkEditorState)base.StateRequired;
            }

            set
            {
                // Goes through an int cast just like StateDisallowed.
                base.StateRequired = (int)value;
            }
        }

        #endregion //StateRequired Property
    }
}
