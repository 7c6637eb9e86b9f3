// Plain stand-in for part of the Infragistics.Win.UltraWinListView library, which can't be had: what an
// item's embeddable editor asks of the list while it edits (the editor manager and the key mappings).
// The Windows Forms list handles the keys itself here, so no key is mapped by default.
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
    /// <summary>Keeps what the list needs of the editor of the item being edited.</summary>
    internal class UltraListViewEditorManager
    {
        private readonly UltraListView listView;

        internal UltraListViewEditorManager(UltraListView listView)
        {
            this.listView = listView;
        }

        /// <summary>True once a press on the active item means that the release starts editing it.</summary>
        internal bool CanEnterEditModeOnNextMouseUp { get; set; }

        /// <summary>Follows (hook) or stops following the editor's value changes, which the list shows anew.</summary>
        internal void HookEditorEvents(EmbeddableEditorBase editor, bool hook)
        {
            editor.ValueChanged -= this.OnEditorValueChanged;
            if (hook)
                editor.ValueChanged += this.OnEditorValueChanged;
        }

        private void OnEditorValueChanged(object sender, EventArgs e)
        {
            this.listView.Invalidate(true);
        }
    }

    /// <summary>The list view's key mappings; there are no default ones.</summary>
    public class KeyActionMappingCollection : KeyActionMappingsBase
    {
        public KeyActionMappingCollection() : base(0)
        {
        }

        protected override ActionStateMappingsCollection CreateActionStateMappingsCollection()
        {
            return new ActionStateMappingsCollection(new ActionStateMapping[0]);
        }

        public override void LoadDefaultMappings()
        {
        }
    }
}
