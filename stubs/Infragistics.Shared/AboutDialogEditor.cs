// Plain stand-in for part of the shared library that the control pieces build on, which can't be had:
// the property-grid editor of a control's About entry. There is no about box here, so it edits nothing.

using System.ComponentModel;
using System.Drawing.Design;

namespace Infragistics.Shared
{
    public class AboutDialogEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.None;
        }
    }
}
