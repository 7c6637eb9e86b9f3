// Stand-in part of the Infragistics.Win library's assembly attributes: the control tests may reach the
// piece's internal parser and node tree.

using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Controls.Tests")]
