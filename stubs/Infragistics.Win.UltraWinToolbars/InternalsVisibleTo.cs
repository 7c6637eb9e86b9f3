// Stand-in part of the Infragistics.Win.UltraWinToolbars library's assembly attributes: the toolbar
// example and the control tests may reach the part's internal tools and menu items (QuickCustomizeTool,
// ListToolMenuItem, LockToolbarsMenuItem).

using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Toolbars")]
[assembly: InternalsVisibleTo("Controls.Tests")]
