using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Xunit;

namespace Controls.Tests
{
    public class ToolbarsTests
    {
        // A toolbar's settings resolve from its own, then from the manager's, then from the defaults
        // (ToolbarSettingsResolved): the program sets them on the manager only.
        [Fact]
        public void ToolbarSettingsResolveFromTheToolbarThenTheManager()
        {
            UltraToolbarsManager manager = new UltraToolbarsManager();
            UltraToolbar toolbar = new UltraToolbar("DeviceToolBar");
            manager.Toolbars.AddRange(new[] { toolbar });
            manager.ToolbarSettings.ToolDisplayStyle = ToolDisplayStyle.TextOnlyAlways;
            manager.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;
            manager.ToolbarSettings.FillEntireRow = DefaultableBoolean.True;
            toolbar.Settings.FillEntireRow = DefaultableBoolean.False;

            Assert.Equal(ToolDisplayStyle.TextOnlyAlways, toolbar.SettingsResolved.ToolDisplayStyleResolved);
            Assert.False(toolbar.SettingsResolved.AllowCustomizeResolved);
            Assert.False(toolbar.SettingsResolved.FillEntireRowResolved);
            Assert.True(toolbar.SettingsResolved.AllowHidingResolved);
        }

        // A progress bar tool on a toolbar keeps its settings in the extra shared properties of the root
        // tool (a slot after the editor tool's own), so it shows the root tool's value, formatted as its text.
        [Fact]
        public void ProgressBarOnAToolbarShowsTheRootToolsValueAsText()
        {
            UltraToolbarsManager manager = new UltraToolbarsManager();
            ((ISupportInitialize)manager).BeginInit();
            UltraToolbar toolbar = new UltraToolbar("Status");
            toolbar.Tools.AddRange(new ToolBase[] { new ProgressBarTool("Level") });
            manager.Toolbars.AddRange(new[] { toolbar });
            ProgressBarTool level = new ProgressBarTool("Level");
            manager.Tools.AddRange(new ToolBase[] { level });
            ((ISupportInitialize)manager).EndInit();

            level.Maximum = 200;
            level.Value = 50;
            ProgressBarTool onToolbar = (ProgressBarTool)toolbar.Tools[0];

            Assert.Equal(50, onToolbar.Value);
            Assert.Equal(0.25.ToString("P0"), onToolbar.AccessibilityObject.Value);
        }
    }
}
