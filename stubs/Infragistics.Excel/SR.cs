// Plain stand-in for part of a spreadsheet library that can't be had: its string resources
// (base name in AssemblyRef.BaseResourceName), which are not here, so a lookup returns its key;
// and its shared namespace, which the writer imports but calls nothing from.

namespace Infragistics.Excel
{
    internal static class SR
    {
        public static string GetString(string name)
        {
            return name;
        }
    }
}

namespace Infragistics.Shared
{
}
