/*
 * Supplies the default keyboard bindings of the formatted link editor and the table of editor
 * states each action needs. The base collection loads the defaults when it is first used while
 * empty. GetActionMappings then returns every entry matching a key, editor state and modifier set,
 * in list order. IsActionAllowed checks a chosen action against the table built by
 * CreateActionStateMappingsCollection, which the base class creates once and keeps.
 */
using System;
using System.Windows.Forms;

namespace Infragistics.Win.FormattedLinkLabel
{
    /// <summary>
    /// A collection of <see cref="KeyActionMapping"/> instances.
    /// </summary>
    /// <seealso cref="KeyActionMapping"/>
    public class KeyActionMappings : KeyActionMappingsBase
    {
        #region Constructors

        /// <summary>
        /// Creates a new collection.
        /// </summary>
        public KeyActionMappings()
            : base(10)
        {
        }

        #endregion //Constructors

        #region LoadDefaultMappings
        /// <summary>
        /// Loads the default mapping definitions.
        /// </summary>
        public override void LoadDefaultMappings()
        {
            // With DoesMappingApply, each modifier must be either required, disallowed or left
            // free. Left disallows only AltCtrl, so Shift+Left still maps to Left. WordLeft
            // requires Ctrl and disallows only Alt, so Ctrl+Shift+Left maps to WordLeft. Delete
            // disallows All, so Shift+Delete skips it and matches the Cut entry, which requires
            // Shift and a selection. Insert is Copy with Ctrl and Paste with Shift. All entries
            // use the six-argument constructor, so ByPassTrailingActions is false and every match
            // is returned.
            foreach (KeyActionMapping actionMapping in new KeyActionMapping[]
				{
					new KeyActionMapping(Keys.Left, FormattedLinkEditorAction.Left, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.AltCtrl,		SpecialKeys.None),
					new KeyActionMapping(Keys.Right, FormattedLinkEditorAction.Right, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.AltCtrl,		SpecialKeys.None),
					new KeyActionMapping(Keys.Left, FormattedLinkEditorAction.WordLeft, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.Alt,		SpecialKeys.Ctrl),
					new KeyActionMapping(Keys.Right, FormattedLinkEditorAction.WordRight, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.Alt,		SpecialKeys.Ctrl),
					new KeyActionMapping(Keys.Up, FormattedLinkEditorAction.Up, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.AltCtrl,		SpecialKeys.None),
					new KeyActionMapping(Keys.Down, FormattedLinkEditorAction.Down, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.AltCtrl,		SpecialKeys.None),
					new KeyActionMapping(Keys.Home, FormattedLinkEditorAction.LineBegin, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.AltCtrl,		SpecialKeys.None),
					new KeyActionMapping(Keys.End, FormattedLinkEditorAction.LineEnd, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.AltCtrl,		SpecialKeys.None),
                    new KeyActionMapping(Keys.Delete, FormattedLinkEditorAction.Delete, FormattedLinkEditorState.None,  FormattedLinkEditorState.None, SpecialKeys.All, SpecialKeys.None ),
                    new KeyActionMapping(Keys.Back, FormattedLinkEditorAction.Backspace, FormattedLinkEditorState.None, FormattedLinkEditorState.None, SpecialKeys.All, SpecialKeys.None ),
                    new KeyActionMapping(Keys.Enter, FormattedLinkEditorAction.InsertLineBreak, FormattedLinkEditorState.None, FormattedLinkEditorState.None, SpecialKeys.All, SpecialKeys.None ),
                        
                    new KeyActionMapping(Keys.C, FormattedLinkEditorAction.Copy, FormattedLinkEditorState.None, FormattedLinkEditorState.Selected, SpecialKeys.None, SpecialKeys.Ctrl ),
                    new KeyActionMapping(Keys.X, FormattedLinkEditorAction.Cut, FormattedLinkEditorState.None, FormattedLinkEditorState.Selected, SpecialKeys.None, SpecialKeys.Ctrl ),
                    new KeyActionMapping(Keys.V, FormattedLinkEditorAction.Paste, FormattedLinkEditorState.None, FormattedLinkEditorState.None, SpecialKeys.None, SpecialKeys.Ctrl ),
                        
                    new KeyActionMapping(Keys.Insert, FormattedLinkEditorAction.Copy, FormattedLinkEditorState.None, FormattedLinkEditorState.Selected, SpecialKeys.Shift, SpecialKeys.Ctrl ),
                    new KeyActionMapping(Keys.Insert, FormattedLinkEditorAction.Paste, FormattedLinkEditorState.None, FormattedLinkEditorState.None, SpecialKeys.Ctrl, SpecialKeys.Shift ),
                    new KeyActionMapping(Keys.Delete, FormattedLinkEditorAction.Cut, FormattedLinkEditorState.None, FormattedLinkEditorState.Selected, SpecialKeys.Ctrl, SpecialKeys.Shift ),

                    new KeyActionMapping(Keys.B, FormattedLinkEditorAction.ToggleBold, FormattedLinkEditorState.None, FormattedLinkEditorState.None, SpecialKeys.AltShift, SpecialKeys.Ctrl ),
                    new KeyActionMapping(Keys.I, FormattedLinkEditorAction.ToggleItalics, FormattedLinkEditorState.None, FormattedLinkEditorState.None, SpecialKeys.AltShift, SpecialKeys.Ctrl ),
                    new KeyActionMapping(Keys.U, FormattedLinkEditorAction.ToggleUnderline, FormattedLinkEditorState.None, FormattedLinkEditorState.None, SpecialKeys.AltShift, SpecialKeys.Ctrl ),
 				}
                )
            {
                // Add checks that the defaults are loaded, but VerifyMappingsAreLoaded sets its
                // loaded flag before calling this method, so these nested Adds do not start a
                // second load.
                this.Add(actionMapping);
            }
        }
        #endregion

        #region this[int] Property

        /// <summary>
        /// Gets the <see cref="KeyActionMapping"/> at the specified index.
        /// </summary>
        public new KeyActionMapping this[int index]
        {
            get
            {
                return (KeyActionMapping)this.GetItem(index);
            }

            set
            {
                // Writes straight to the underlying list and does not load the defaults first,
                // unlike Add and Insert.
                this.List[index] = value;
            }
        }

        #endregion //this[int] Property

        #region CopyTo
        /// <summary>
        /// Copies the contents of this collection to an array.
        /// </summary>
        /// <param name="array">The destination array</param>
        /// <param name="arrayIndex">Index for the first item in the target array.</param>
        public void CopyTo(KeyActionMapping[] array, int arrayIndex)
        {
            base.CopyTo(array, arrayIndex);
        }
        #endregion

        #region CreateActionStateMappingsCollection
        /// <summary>
        /// Method for creating the action state mappings collection.
        /// </summary>
        protected override ActionStateMappingsCollection CreateActionStateMappingsCollection()
        {
            // IsActionAllowed allows an action only when the current state holds every
            // StateRequired bit and none of the StateDisallowed bits. All disallowed masks here
            // are zero. An action missing from this table is never allowed: Paste, ToggleBold,
            // LineBegin and InsertLineBreak have no entry, so IsActionAllowed returns false for
            // them. Backspace, for example, needs NotEmpty in the state.
            foreach (KeyActionMappingsBase.ActionStateMapping[] actionStateMappings
                in new ActionStateMapping[][]{
				new ActionStateMapping[]{
						new ActionStateMapping(FormattedLinkEditorAction.Backspace, 0, (int)FormattedLinkEditorState.NotEmpty),
						new ActionStateMapping(FormattedLinkEditorAction.Copy, 0, (int)FormattedLinkEditorState.Selected ),
						new ActionStateMapping(FormattedLinkEditorAction.Cut, 0, (int)FormattedLinkEditorState.Selected ),
						new ActionStateMapping(FormattedLinkEditorAction.Delete, 0, (int)FormattedLinkEditorState.NotAtEnd),
						new ActionStateMapping(FormattedLinkEditorAction.DocumentBegin, 0, (int)FormattedLinkEditorState.NotEmpty ),
						new ActionStateMapping(FormattedLinkEditorAction.DocumentEnd, 0, (int)FormattedLinkEditorState.NotAtEnd ),
						new ActionStateMapping(FormattedLinkEditorAction.Down, 0, (int)FormattedLinkEditorState.NotAtLastLine ),
						new ActionStateMapping(FormattedLinkEditorAction.Left, 0, (int)FormattedLinkEditorState.NotEmpty ),
						new ActionStateMapping(FormattedLinkEditorAction.Right, 0, (int)FormattedLinkEditorState.NotAtEnd ),
						new ActionStateMapping(FormattedLinkEditorAction.Up, 0, (int)FormattedLinkEditorState.NotAtFirstLine ),
						new ActionStateMapping(FormattedLinkEditorAction.WordLeft, 0, (int)FormattedLinkEditorState.NotEmpty ),
						new ActionStateMapping(FormattedLinkEditorAction.WordRight, 0, (int)FormattedLinkEditorState.NotAtEnd )				
 					}
		})
            {
                // The outer array has a single element, so the first pass returns a collection
                // built from that table.
                return new ActionStateMappingsCollection(actionStateMappings);
            }

            return null;
        }
        #endregion //CreateActionStateMappingsCollection
    }
}
