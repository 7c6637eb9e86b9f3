/*
 * Each test builds an Infragistics Workbook in memory, saves it with
 * BIFF8Writer.WriteWorkbookToStreamEx, opens the saved bytes as a compound file with OpenMcdf and
 * reads out its "Workbook" stream. The tests then walk that stream as BIFF8 records, each a 2-byte
 * little-endian id and a 2-byte body length followed by the body. The first test walks the stream
 * inline; the others use WorkbookStream and FindRecord, and Runs turns the walked names into one
 * string for a single assertion.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Infragistics.Excel;
using OpenMcdf;
using Xunit;

namespace Controls.Tests
{
    public class ExcelWriterTests
    {
        // BIFF8 record ids.
        private static readonly Dictionary<int, string> RecordNames = new Dictionary<int, string>
        {
            { 0x0809, "BOF" }, { 0x000A, "EOF" }, { 0x0012, "PROTECT" }, { 0x003D, "WINDOW1" },
            { 0x0031, "FONT" }, { 0x041E, "FORMAT" }, { 0x00E0, "XF" }, { 0x0293, "STYLE" },
            { 0x0092, "PALETTE" }, { 0x0085, "BOUNDSHEET" }, { 0x00FC, "SST" }, { 0x00FF, "EXTSST" },
            { 0x020B, "INDEX" }, { 0x0080, "GUTS" }, { 0x0225, "DEFAULTROWHEIGHT" }, { 0x0055, "DEFCOLWIDTH" },
            { 0x0200, "DIMENSIONS" }, { 0x0208, "ROW" }, { 0x00FD, "LABELSST" }, { 0x027E, "RK" },
            { 0x0203, "NUMBER" }, { 0x00D7, "DBCELL" }, { 0x023E, "WINDOW2" }
        };

        [Fact]
        public void OneSheetWorkbookIsWrittenAsGlobalsThenTheSheet()
        {
            Workbook workbook = new Workbook();
            Worksheet sheet = workbook.Worksheets.Add("Rooms");
            sheet.Rows[0].Cells[0].Value = "Kitchen";
            sheet.Rows[0].Cells[1].Value = 4;
            sheet.Rows[1].Cells[1].Value = 40.25;

            MemoryStream file = new MemoryStream();
            // The writer produces a compound file, and the records live in its "Workbook" stream,
            // so the stream has to be taken out of the container before it can be walked.
            BIFF8Writer.WriteWorkbookToStreamEx(workbook, file);

            byte[] stream;
            using (RootStorage root = RootStorage.Open(new MemoryStream(file.ToArray()), StorageModeFlags.None))
            using (CfbStream workbookStream = root.OpenStream("Workbook"))
            {
                stream = new byte[workbookStream.Length];
                int read = 0;
                // Read may return fewer bytes than asked for, so the loop keeps reading until the
                // whole length is in the buffer.
                while (read < stream.Length)
                    read += workbookStream.Read(stream, read, stream.Length - read);
            }

            // Zero padding follows the last EOF.
            List<string> names = new List<string>();
            List<int> bofPositions = new List<int>();
            uint sheetPosition = 0;
            // Both id bytes are unsigned, so their sum is zero only when both are zero, which is
            // where the padding starts.
            for (int position = 0; position + 4 <= stream.Length && stream[position] + stream[position + 1] != 0; )
            {
                int id = BitConverter.ToUInt16(stream, position);
                // An id missing from the table shows as four hex digits, so an unexpected record
                // appears in the assertion's text instead of being dropped.
                names.Add(RecordNames.ContainsKey(id) ? RecordNames[id] : id.ToString("X4"));
                if (id == 0x0809)
                    bofPositions.Add(position);
                // A BOUNDSHEET body starts with the 4-byte stream position of its sheet's BOF.
                if (id == 0x0085)
                    sheetPosition = BitConverter.ToUInt32(stream, position + 4);
                // The next record starts after the 4 header bytes and the body; for example, a BOF
                // with a 16-byte body at position 0 moves the walk to 20.
                position += 4 + BitConverter.ToUInt16(stream, position + 2);
            }

            // The globals substream comes first and the sheet substream second. The two used rows
            // give ROW*2, and the cells appear as LABELSST (the text, which refers to the SST), RK
            // (the 4) and NUMBER (the 40.25), in that order.
            Assert.Equal(
                "BOF PROTECT WINDOW1 FONT*4 FORMAT*8 XF*21 STYLE*6 PALETTE BOUNDSHEET SST EXTSST EOF " +
                "BOF INDEX GUTS DEFAULTROWHEIGHT PROTECT DEFCOLWIDTH DIMENSIONS ROW*2 LABELSST RK NUMBER DBCELL WINDOW2 EOF",
                Runs(names));
            // The sheet position in BOUNDSHEET has to point at the second BOF, the one that opens
            // the sheet.
            Assert.Equal((uint)bofPositions[1], sheetPosition);
        }

        // A hidden column of the default width gets a COLINFO that says it is hidden.
        [Fact]
        public void AHiddenColumnOfTheDefaultWidthIsWrittenHidden()
        {
            Workbook workbook = new Workbook();
            Worksheet sheet = workbook.Worksheets.Add("Rooms");
            sheet.Rows[0].Cells[2].Value = "Kitchen";
            sheet.Columns[1].Hidden = true;

            byte[] stream = WorkbookStream(workbook);
            // 0x007D is COLINFO, which has no entry in RecordNames.
            int colinfo = FindRecord(stream, 0x007D);

            Assert.True(colinfo >= 0, "no COLINFO");
            // The first body field is the first column of the range; 1 is the hidden column B.
            Assert.Equal(1, BitConverter.ToUInt16(stream, colinfo + 4));
            // The options field is at body offset 8, that is 4 header bytes plus colFirst,
            // colLast, width and XF index; bit 0 of it is the hidden flag.
            Assert.Equal(1, BitConverter.ToUInt16(stream, colinfo + 12) & 0x0001);
        }

        // An enum value in the top-left cell of a merged region is written as its name, as in a cell
        // of its own.
        [Fact]
        public void AnEnumInAMergedRegionIsWrittenAsItsName()
        {
            Workbook workbook = new Workbook();
            Worksheet sheet = workbook.Worksheets.Add("Rooms");
            sheet.MergedCellsRegions.Add(new WorksheetMergedCellsRegion(sheet, 0, 0, 0, 1));
            sheet.Rows[0].Cells[0].Value = DayOfWeek.Monday;

            byte[] stream = WorkbookStream(workbook);

            Assert.True(FindRecord(stream, 0x00FD) >= 0, "no LABELSST");
            // The string is found as ASCII because BIFF8 keeps strings whose characters all fit in
            // one byte in compressed 8-bit form.
            Assert.Contains("Monday", System.Text.Encoding.ASCII.GetString(stream));
        }

        // A save that failed partway leaves no format numbers behind: the next save writes the XF
        // that its date cell refers to.
        [Fact]
        public void ASaveAfterAFailedOneWritesTheFormatOfItsDateCell()
        {
            Workbook workbook = new Workbook();
            Worksheet sheet = workbook.Worksheets.Add("Events");
            // A date cell needs a date number format, and so an XF of its own.
            sheet.Rows[0].Cells[0].Value = new DateTime(2025, 1, 16, 19, 30, 0);
            sheet.Rows[0].Cells[1].Value = Guid.Empty;
            // The test relies on this save throwing partway through, after the format of the date
            // cell has been set up.
            Assert.ThrowsAny<Exception>(() => WorkbookStream(workbook));
            sheet.Rows[0].Cells[1].Value = "Porch";

            byte[] stream = WorkbookStream(workbook);

            int xfs = 0;
            // This counts the run of XF records from the first one, since the XFs are written one
            // after another, as the first test's XF*21 shows.
            for (int position = FindRecord(stream, 0x00E0); BitConverter.ToUInt16(stream, position) == 0x00E0; position += 4 + BitConverter.ToUInt16(stream, position + 2))
                xfs++;
            // 22 is one more than the 21 XFs of the first test's workbook, which has no date cell;
            // the extra one is the date cell's format.
            Assert.Equal(22, xfs);
        }

        private static byte[] WorkbookStream(Workbook workbook)
        {
            MemoryStream file = new MemoryStream();
            BIFF8Writer.WriteWorkbookToStreamEx(workbook, file);
            using (RootStorage root = RootStorage.Open(new MemoryStream(file.ToArray()), StorageModeFlags.None))
            using (CfbStream workbookStream = root.OpenStream("Workbook"))
            {
                byte[] stream = new byte[workbookStream.Length];
                int read = 0;
                while (read < stream.Length)
                    read += workbookStream.Read(stream, read, stream.Length - read);
                return stream;
            }
        }

        // The position of the first record with the id, or -1.
        private static int FindRecord(byte[] stream, int id)
        {
            // This uses the same stop rule as the walk in the first test: the end of the data or
            // the zero padding.
            for (int position = 0; position + 4 <= stream.Length && stream[position] + stream[position + 1] != 0; )
            {
                if (BitConverter.ToUInt16(stream, position) == id)
                    return position;
                position += 4 + BitConverter.ToUInt16(stream, position + 2);
            }
            return -1;
        }

        // The names with a repeat count where a record follows itself: "FONT*4".
        private static string Runs(List<string> names)
        {
            List<string> runs = new List<string>();
            // Consecutive equal names are merged into one run; for example, XF, XF, STYLE gives
            // "XF*2 STYLE".
            for (int i = 0; i < names.Count; )
            {
                int n = 1;
                while (i + n < names.Count && names[i + n] == names[i])
                    n++;
                runs.Add(n == 1 ? names[i] : names[i] + "*" + n);
                i += n;
            }
            return string.Join(" ", runs);
        }
    }
}
