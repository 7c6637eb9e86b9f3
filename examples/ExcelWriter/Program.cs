// Example: builds a workbook with two worksheets of text and numbers and writes it as an
// Excel 97-2003 file with 003's BIFF8Writer. Usage: mono bin/Debug/ExcelWriter.exe [file.xls]

using System;
using System.IO;
using Infragistics.Excel;

internal static class Program
{
    private static int Main(string[] args)
    {
        string fileName = args.Length > 0 ? args[0] : "rooms.xls";

        Workbook workbook = new Workbook();
        Fill(workbook.Worksheets.Add("Rooms"), new object[][]
        {
            new object[] { "Room", "Floor", "Dimmers", "Level %" },
            new object[] { "Kitchen", 1, 4, 75.5 },
            new object[] { "Living room", 1, 6, 40.25 },
            new object[] { "Bedroom", 2, 3, 12.5 }
        });
        Fill(workbook.Worksheets.Add("Scenes"), new object[][]
        {
            new object[] { "Scene", "Fade (s)", "Offset" },
            new object[] { "Evening", 2.5, -3 },
            new object[] { "All off", 0, 1000000000 }
        });

        BIFF8Writer.WriteWorkbookToFile(workbook, fileName);

        Console.WriteLine("wrote {0} ({1} bytes)", fileName, new FileInfo(fileName).Length);
        foreach (Worksheet worksheet in workbook.Worksheets)
        {
            Console.WriteLine("sheet {0}:", worksheet.Name);
            for (int row = 0; row < worksheet.Rows.Count; row++)
            {
                WorksheetCellCollection cells = worksheet.Rows[row].Cells;
                string[] values = new string[cells.Count];
                for (int column = 0; column < cells.Count; column++)
                    values[column] = Convert.ToString(cells[column].Value, System.Globalization.CultureInfo.InvariantCulture);
                Console.WriteLine("  " + string.Join(",", values));
            }
        }
        return 0;
    }

    private static void Fill(Worksheet worksheet, object[][] rows)
    {
        for (int row = 0; row < rows.Length; row++)
        {
            for (int column = 0; column < rows[row].Length; column++)
                worksheet.Rows[row].Cells[column].Value = rows[row][column];
        }
    }
}
