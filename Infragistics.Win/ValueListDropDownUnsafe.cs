using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win
{
    [ToolboxItem(false)]
    internal class ValueListDropDownUnsafe : ValueListDropDown
    {
        private const int WM_MOUSEACTIVATE = 0x21;
        private const int MA_NOACTIVATE = 3;

        public ValueListDropDownUnsafe(ValueList valueList) : base(valueList)
        {
        }

        // Intercept the WM_MOUSEACTIVATE message and return MA_NOACTIVATE
        // in order for the drop down window to not activate when the user
        // clicks on it.
        //
        protected override void WndProc(ref Message message)
        {
            if (message.Msg == WM_MOUSEACTIVATE)
            {
                // Answering here, without calling the base, keeps focus in the owner's edit field
                // while the list is clicked.
                message.Result = new IntPtr(MA_NOACTIVATE);
                return;
            }

            base.WndProc(ref message);
        }
    }
}
