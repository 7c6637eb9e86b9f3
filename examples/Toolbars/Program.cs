// Example: puts the tools of 007 that the program doesn't place on a toolbar of an UltraToolbarsManager
// (a progress bar tool, a text box tool, a masked-edit tool, a list tool, the quick-customize button,
// and the Lock Toolbars and list-tool menu items) and prints what their own code computes: the
// progress bar's value and text, the editor tools' values after editing, the mask, the menu items'
// texts and what clicking them does.
// Usage (needs a display, e.g. under Xvfb): mono bin/Debug/Toolbars.exe

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;

/// <summary>
/// Every tool exists twice under one key: on the Room toolbar and in manager.Tools. Properties are
/// set on one instance and read from the other, so each printed line shows what one instance took
/// over from the other.
/// </summary>
internal static class Program
{
    // A masked-edit tool for a room number: three digits unless another mask is given.
    private class RoomNumberTool : MaskedEditToolBase
    {
        public RoomNumberTool(string key) : base(key)
        {
        }

        /// <summary>
        /// The mask used while MaskInput is unset; the first "mask:" line reads it before any
        /// MaskInput is given.
        /// </summary>
        protected internal override string DefaultMask
        {
            get { return "###"; }
        }
    }

    [STAThread]
    private static int Main()
    {
        using (Form form = new Form())
        {
            form.Text = "Toolbar tools";
            form.StartPosition = FormStartPosition.Manual;
            form.Bounds = new Rectangle(40, 40, 640, 200);

            UltraToolbarsManager manager = new UltraToolbarsManager();
            ((ISupportInitialize)manager).BeginInit();
            manager.DockWithinContainer = form;
            manager.ShowQuickCustomizeButton = true;
            manager.ToolbarSettings.ToolDisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            UltraToolbarsDockArea top = new UltraToolbarsDockArea();
            top.DockedPosition = DockedPosition.Top;
            top.ToolbarsManager = manager;
            form.Controls.Add(top);

            UltraToolbar toolbar = new UltraToolbar("Room");
            toolbar.Text = "Room";
            // This order fixes the indexes used below: 0 Level, 1 Name, 2 Number, 3 Scenes.
            toolbar.Tools.AddRange(new ToolBase[] { new ProgressBarTool("Level"), new TextBoxTool("Name"), new RoomNumberTool("Number"), new ListTool("Scenes") });
            manager.Toolbars.AddRange(new UltraToolbar[] { toolbar });

            ProgressBarTool level = new ProgressBarTool("Level");
            level.SharedProps.Caption = "Level";
            TextBoxTool name = new TextBoxTool("Name");
            name.SharedProps.Caption = "Name";
            RoomNumberTool number = new RoomNumberTool("Number");
            number.SharedProps.Caption = "Number";
            ListTool scenes = new ListTool("Scenes");
            scenes.SharedProps.Caption = "Scenes";
            manager.Tools.AddRange(new ToolBase[] { level, name, number, scenes });
            ((ISupportInitialize)manager).EndInit();

            // Both handlers print as events occur, so their lines appear between the section lines
            // below.
            manager.ToolClick += (sender, e) => Console.WriteLine("ToolClick: " + e.Tool.Key);
            manager.ToolValueChanged += (sender, e) => Console.WriteLine("ToolValueChanged: " + e.Tool.Key);
            form.Show();
            Application.DoEvents();

            Console.WriteLine("== Progress bar tool");
            ProgressBarTool levelOnToolbar = (ProgressBarTool)toolbar.Tools[0];
            // Set on the manager's tool but read from the toolbar's instance, together with a
            // Minimum that nothing here sets.
            level.Maximum = 200;
            level.Value = 50;
            Console.WriteLine("value on the toolbar: " + levelOnToolbar.Value + " of " + levelOnToolbar.Minimum + ".." + levelOnToolbar.Maximum);
            Console.WriteLine("text: " + levelOnToolbar.AccessibilityObject.Value);
            // Text and format are set before Value, so the next text reflects all three. P1 is the
            // percent format with one decimal.
            level.ProgressText = "Level [Formatted]";
            level.ProgressFormat = "P1";
            level.Value = 150;
            Console.WriteLine("text: " + levelOnToolbar.AccessibilityObject.Value);

            Console.WriteLine("== Text box tool");
            TextBoxTool nameOnToolbar = (TextBoxTool)toolbar.Tools[1];
            name.CharacterCasing = CharacterCasing.Upper;
            name.MaxLength = 7;
            // Edit mode is entered on the toolbar's instance. "kitchen lights" is 14 lower-case
            // characters, set against the upper-case, 7-character limit on the manager's tool, and
            // the result is read after edit mode ends.
            nameOnToolbar.IsInEditMode = true;
            Console.WriteLine("in edit mode: " + nameOnToolbar.IsInEditMode);
            nameOnToolbar.Editor.Value = "kitchen lights";
            nameOnToolbar.IsInEditMode = false;
            Console.WriteLine("value: " + nameOnToolbar.Text + ", shown as: " + nameOnToolbar.AccessibilityObject.Value + ", minimum size: " + nameOnToolbar.MinimumSize);

            Console.WriteLine("== Masked-edit tool");
            RoomNumberTool numberOnToolbar = (RoomNumberTool)toolbar.Tools[2];
            Console.WriteLine("mask: " + numberOnToolbar.MaskInputResolved);
            number.MaskInput = "##-##";
            number.PromptChar = '\0';
            Console.WriteLine("mask: " + numberOnToolbar.MaskInputResolved + ", prompt: '" + numberOnToolbar.PromptChar + "'");
            // Only an ArgumentException is caught, and the message line appears only if setting
            // '\n' throws.
            try
            {
                number.PromptChar = '\n';
            }
            catch (ArgumentException ex)
            {
                Console.WriteLine("prompt '\\n' refused: " + ex.Message);
            }
            // Here the direction is reversed: the value goes onto the toolbar's instance and is
            // read back from the manager's tool.
            numberOnToolbar.Value = "12-04";
            Console.WriteLine("value: " + number.Value);

            Console.WriteLine("== List tool menu items");
            scenes.ListToolItems.Add("Evening", "Evening");
            // Items go to the manager's tool; Away is disabled through the item that Add returns.
            scenes.ListToolItems.Add("Away", "Away").Enabled = false;
            scenes.DisplayCheckmark = true;
            for (int i = 0; i < scenes.ListToolItems.Count; i++)
            {
                // Each menu item wraps the toolbar's Scenes instance and an item index. After its
                // click, the manager's SelectedItem is printed, so the disabled Away shows whether
                // a click on it changes the selection.
                ListToolMenuItem item = new ListToolMenuItem(toolbar.Tools[3], i);
                Console.WriteLine("item " + i + ": " + item.Text + ", enabled: " + item.Enabled);
                item.OnClick();
                Console.WriteLine("  clicked: selected " + (scenes.SelectedItem != null ? scenes.SelectedItem.Text : "none") + ", checked: " + item.DrawAsPressed);
            }

            Console.WriteLine("== Quick-customize button and Lock Toolbars");
            QuickCustomizeTool quickCustomize = new QuickCustomizeTool(toolbar);
            Console.WriteLine("toolbars customizable: " + quickCustomize.AreAnyToolbarsCustomizable + ", size: " + quickCustomize.CalculateLogicalSizeOfToolInstance());
            foreach (MenuItemBase item in quickCustomize.MenuAgent.MenuItems)
                Console.WriteLine("menu: " + item.Text);
            // The check state and LockToolbars are printed before and after OnClick, so the pair
            // of lines shows whether clicking toggles the setting.
            LockToolbarsMenuItem lockItem = new LockToolbarsMenuItem(manager.ToolbarListMenuAgent, true);
            Console.WriteLine("menu: " + lockItem.Text + ", checked: " + lockItem.IsCheckedAsVisible);
            lockItem.OnClick();
            Console.WriteLine("clicked: LockToolbars " + manager.LockToolbars + ", checked: " + lockItem.IsCheckedAsVisible);
        }
        return 0;
    }
}
