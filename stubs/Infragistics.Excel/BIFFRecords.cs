// Plain stand-in for part of a spreadsheet library that can't be had: the BIFF8 records that the
// writer makes, and the record set that holds them. Each record writes its id, its length and its
// fields as the BIFF8 file format lays them out; the record set fills in the stream positions that
// INDEX, DBCELL, BOUNDSHEET and EXTSST point at. Written from the writer's use and the format's
// public description.

using System;
using System.Collections.Generic;
using System.IO;

namespace Infragistics.Excel
{
    public class BIFFRecordset
    {
        private readonly List<BaseRecord> records = new List<BaseRecord>();

        public void Add(BaseRecord record)
        {
            this.records.Add(record);
        }

        public void AddRecordset(BIFFRecordset recordset)
        {
            this.records.AddRange(recordset.records);
        }

        // Links each pointer record to the records it points at, then gives every record its
        // position in the stream.
        public void FixInternalFilePointers()
        {
            List<BOF> sheets = new List<BOF>();
            List<BOUNDSHEET> boundSheets = new List<BOUNDSHEET>();
            SST sst = null;
            INDEX index = null;
            List<ROW> rows = new List<ROW>();
            List<CellRecord> cells = new List<CellRecord>();

            foreach (BaseRecord record in this.records)
            {
                if (record is BOF && ((BOF)record).Substream != BOF.SubstreamType.WorkbookGlobals)
                    sheets.Add((BOF)record);
                else if (record is BOUNDSHEET)
                    boundSheets.Add((BOUNDSHEET)record);
                else if (record is SST)
                    sst = (SST)record;
                else if (record is EXTSST)
                    ((EXTSST)record).Sst = sst;
                else if (record is INDEX)
                {
                    index = (INDEX)record;
                    index.DbCells.Clear();
                }
                else if (record is DEFCOLWIDTH && index != null)
                    index.DefColWidth = (DEFCOLWIDTH)record;
                else if (record is ROW)
                    rows.Add((ROW)record);
                else if (record is CellRecord)
                    cells.Add((CellRecord)record);
                else if (record is DBCELL)
                {
                    ((DBCELL)record).Rows = rows;
                    ((DBCELL)record).Cells = cells;
                    rows = new List<ROW>();
                    cells = new List<CellRecord>();
                    if (index != null)
                        index.DbCells.Add((DBCELL)record);
                }
            }

            for (int i = 0; i < boundSheets.Count && i < sheets.Count; i++)
                boundSheets[i].Sheet = sheets[i];

            long position = 0;
            foreach (BaseRecord record in this.records)
            {
                record.Position = position;
                position += record.Size;
            }
        }

        public void Write(BinaryWriter bw)
        {
            foreach (BaseRecord record in this.records)
                record.Write(bw);
        }
    }

    public abstract class BaseRecord
    {
        public enum BIFFType : ushort
        {
            EOF = 0x000A,
            PROTECT = 0x0012,
            FONT = 0x0031,
            CONTINUE = 0x003C,
            WINDOW1 = 0x003D,
            DEFCOLWIDTH = 0x0055,
            COLINFO = 0x007D,
            GUTS = 0x0080,
            WSBOOL = 0x0081,
            BOUNDSHEET = 0x0085,
            PALETTE = 0x0092,
            DBCELL = 0x00D7,
            XF = 0x00E0,
            MERGEDCELLS = 0x00E5,
            SST = 0x00FC,
            LABELSST = 0x00FD,
            EXTSST = 0x00FF,
            DIMENSIONS = 0x0200,
            BLANK = 0x0201,
            NUMBER = 0x0203,
            ROW = 0x0208,
            INDEX = 0x020B,
            DEFAULTROWHEIGHT = 0x0225,
            WINDOW2 = 0x023E,
            RK = 0x027E,
            STYLE = 0x0293,
            FORMAT = 0x041E,
            BOF = 0x0809
        }

        // The record's offset from the start of the stream, set by FixInternalFilePointers.
        internal long Position;

        public abstract BIFFType Type { get; }

        // The record's fields, without id and length.
        protected virtual void WriteData(BinaryWriter data)
        {
        }

        public virtual void Write(BinaryWriter bw)
        {
            MemoryStream data = new MemoryStream();
            this.WriteData(new BinaryWriter(data));
            bw.Write((ushort)this.Type);
            bw.Write((ushort)data.Length);
            bw.Write(data.ToArray());
        }

        // Bytes in the stream, headers included.
        internal long Size
        {
            get
            {
                MemoryStream ms = new MemoryStream();
                this.Write(new BinaryWriter(ms));
                return ms.Length;
            }
        }
    }

    // A record given as its id, length and data bytes in hexadecimal.
    public class GenericRecord : BaseRecord
    {
        private readonly BIFFType type;
        private readonly ushort length;
        private readonly byte[] data;

        public GenericRecord(BIFFType type, ushort length, string hexData)
        {
            this.type = type;
            this.length = length;
            this.data = new byte[hexData.Length / 2];
            for (int i = 0; i < this.data.Length; i++)
                this.data[i] = Convert.ToByte(hexData.Substring(2 * i, 2), 16);
        }

        public override BIFFType Type { get { return this.type; } }

        public override void Write(BinaryWriter bw)
        {
            bw.Write((ushort)this.type);
            bw.Write(this.length);
            bw.Write(this.data);
        }
    }

    // A string as BIFF8 writes it: its character count (one byte for a short string, else two), an
    // option byte, and the characters, one byte each where all fit in one, else two.
    public class UnicodeString
    {
        private readonly string text;
        private readonly bool shortLength;

        public UnicodeString(string text, bool shortLength)
        {
            this.text = text;
            this.shortLength = shortLength;
        }

        internal string Text { get { return this.text; } }

        internal bool IsCompressed
        {
            get
            {
                foreach (char c in this.text)
                {
                    if (c > 0xFF)
                        return false;
                }
                return true;
            }
        }

        internal void Write(BinaryWriter data)
        {
            if (this.shortLength)
                data.Write((byte)this.text.Length);
            else
                data.Write((ushort)this.text.Length);
            bool compressed = this.IsCompressed;
            data.Write((byte)(compressed ? 0 : 1));
            foreach (char c in this.text)
            {
                if (compressed)
                    data.Write((byte)c);
                else
                    data.Write((ushort)c);
            }
        }
    }

    public class BOF : BaseRecord
    {
        public enum SubstreamType : ushort
        {
            WorkbookGlobals = 0x0005,
            WorksheetOrDialogSheet = 0x0010
        }

        private readonly SubstreamType substream;

        public BOF(SubstreamType substream)
        {
            this.substream = substream;
        }

        internal SubstreamType Substream { get { return this.substream; } }

        public override BIFFType Type { get { return BIFFType.BOF; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)0x0600);     // BIFF8
            data.Write((ushort)this.substream);
            data.Write((ushort)0x0DBB);     // build
            data.Write((ushort)0x07CC);     // year
            data.Write(0u);                 // file history
            data.Write(6u);                 // lowest version that reads the file
        }
    }

    public class EOF : BaseRecord
    {
        public override BIFFType Type { get { return BIFFType.EOF; } }
    }

    public class PROTECT : BaseRecord
    {
        private readonly bool locked;

        public PROTECT(bool locked)
        {
            this.locked = locked;
        }

        public override BIFFType Type { get { return BIFFType.PROTECT; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)(this.locked ? 1 : 0));
        }
    }

    public class WINDOW1 : BaseRecord
    {
        [Flags]
        public enum WindowOptions : ushort
        {
            DspHScroll = 0x0008,
            DspVScroll = 0x0010,
            BotAdornment = 0x0020
        }

        private readonly ushort[] fields;

        public WINDOW1(ushort x, ushort y, ushort width, ushort height, WindowOptions options,
            ushort activeSheet, ushort firstTab, ushort selectedTabs, ushort tabRatio)
        {
            this.fields = new ushort[] { x, y, width, height, (ushort)options, activeSheet, firstTab, selectedTabs, tabRatio };
        }

        public override BIFFType Type { get { return BIFFType.WINDOW1; } }

        protected override void WriteData(BinaryWriter data)
        {
            foreach (ushort field in this.fields)
                data.Write(field);
        }
    }

    public class FONT : BaseRecord
    {
        private readonly WorkbookFontData font;

        public FONT(WorkbookFontData font)
        {
            this.font = font;
        }

        public override BIFFType Type { get { return BIFFType.FONT; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)this.font.Height);   // in twips
            data.Write((ushort)0);                  // not italic, not struck out
            data.Write((ushort)0x7FFF);             // automatic colour
            data.Write((ushort)400);                // normal weight
            data.Write((ushort)0);                  // no super- or subscript
            data.Write((byte)0);                    // no underline
            data.Write((byte)0);                    // family
            data.Write((byte)0);                    // character set
            data.Write((byte)0);
            new UnicodeString(this.font.Name, true).Write(data);
        }
    }

    public class FORMAT : BaseRecord
    {
        private readonly ushort index;
        private readonly string format;

        public FORMAT(ushort index, string format)
        {
            this.index = index;
            this.format = format;
        }

        public override BIFFType Type { get { return BIFFType.FORMAT; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(this.index);
            new UnicodeString(this.format, false).Write(data);
        }
    }

    // A cell XF: font 0, the format's number format, the parent style XF 0 and no borders or fill.
    public class XF : BaseRecord
    {
        private readonly WorksheetCellFormatData format;

        public XF(WorksheetCellFormatData format)
        {
            this.format = format;
        }

        public override BIFFType Type { get { return BIFFType.XF; } }

        protected override void WriteData(BinaryWriter data)
        {
            int numberFormat = this.format.FormatString == null ? 0 : this.format.Workbook.Formats.GetIndex(this.format.FormatString);
            data.Write((ushort)0);                  // font
            data.Write((ushort)numberFormat);
            data.Write((ushort)0x0001);             // locked cell XF
            data.Write((byte)0x20);                 // bottom aligned
            data.Write((byte)0);                    // rotation
            data.Write((byte)0);                    // indent
            data.Write((byte)(numberFormat == 0 ? 0 : 0x04));   // own number format
            data.Write(0u);                         // borders
            data.Write(0u);
            data.Write((ushort)0x20C0);             // automatic pattern colours
        }
    }

    public class STYLE : BaseRecord
    {
        private readonly ushort xfIndex;
        private readonly WorkbookStyle style;

        // The default XFs of the built-in styles, as the writer's DefaultExtendedFormats lays them out.
        public STYLE(WorkbookBuiltInStyle style)
        {
            this.style = style;
            switch (style.Type)
            {
                case BuiltInStyleType.Comma: this.xfIndex = 16; break;
                case BuiltInStyleType.Comma0: this.xfIndex = 17; break;
                case BuiltInStyleType.Currency: this.xfIndex = 18; break;
                case BuiltInStyleType.Currency0: this.xfIndex = 19; break;
                case BuiltInStyleType.Percent: this.xfIndex = 20; break;
            }
        }

        // The XF that the writer numbered for the style's format, or the Normal style's.
        public STYLE(WorkbookUserDefinedStyle style)
        {
            this.style = style;
            object tag = style.StyleFormat.Target.Tag;
            this.xfIndex = tag == null ? (ushort)0 : (ushort)tag;
        }

        public override BIFFType Type { get { return BIFFType.STYLE; } }

        protected override void WriteData(BinaryWriter data)
        {
            WorkbookBuiltInStyle builtIn = this.style as WorkbookBuiltInStyle;
            if (builtIn != null)
            {
                data.Write((ushort)(0x8000 | this.xfIndex));
                data.Write((byte)builtIn.Type);
                data.Write((byte)0xFF);
            }
            else
            {
                data.Write(this.xfIndex);
                new UnicodeString(this.style.Name, false).Write(data);
            }
        }
    }

    public class PALETTE : BaseRecord
    {
        private readonly WorkbookPalette palette;

        public PALETTE(WorkbookPalette palette)
        {
            this.palette = palette;
        }

        public override BIFFType Type { get { return BIFFType.PALETTE; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)this.palette.Count);
            for (int i = 0; i < this.palette.Count; i++)
            {
                data.Write(this.palette[i].R);
                data.Write(this.palette[i].G);
                data.Write(this.palette[i].B);
                data.Write((byte)0);
            }
        }
    }

    public class BOUNDSHEET : BaseRecord
    {
        public enum SheetType : byte
        {
            WorksheetOrDialogSheet = 0
        }

        public enum HiddenState : byte
        {
            Visible = 0
        }

        private readonly SheetType sheetType;
        private readonly HiddenState hiddenState;
        private readonly string name;

        public BOUNDSHEET(SheetType sheetType, HiddenState hiddenState, string name)
        {
            this.sheetType = sheetType;
            this.hiddenState = hiddenState;
            this.name = name;
        }

        // The BOF that starts the sheet's records.
        internal BOF Sheet;

        public override BIFFType Type { get { return BIFFType.BOUNDSHEET; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((uint)(this.Sheet == null ? 0 : this.Sheet.Position));
            data.Write((byte)this.hiddenState);
            data.Write((byte)this.sheetType);
            new UnicodeString(this.name, true).Write(data);
        }
    }

    // The shared-string table. Strings go into the SST record and, past its 8224 data bytes, into
    // CONTINUE records. A string's count and option byte stay in one record; characters that go on
    // in the next record are preceded by the option byte again.
    public class SST : BaseRecord
    {
        private const int MaxDataLength = 8224;
        private readonly List<UnicodeString> strings = new List<UnicodeString>();
        private readonly Dictionary<string, int> indexes = new Dictionary<string, int>();
        private uint referenceCount;

        public override BIFFType Type { get { return BIFFType.SST; } }

        internal int UniqueCount { get { return this.strings.Count; } }

        public int AddStringGetIndex(UnicodeString text)
        {
            this.referenceCount++;
            int index;
            if (!this.indexes.TryGetValue(text.Text, out index))
            {
                index = this.strings.Count;
                this.indexes.Add(text.Text, index);
                this.strings.Add(text);
            }
            return index;
        }

        public override void Write(BinaryWriter bw)
        {
            BIFFType type = BIFFType.SST;
            foreach (byte[] data in this.Split(1, null))
            {
                bw.Write((ushort)type);
                bw.Write((ushort)data.Length);
                bw.Write(data);
                type = BIFFType.CONTINUE;
            }
        }

        // Where every bucketSize-th string starts: its offset from the start of this record, and its
        // offset inside the SST or CONTINUE record that holds it.
        internal List<long[]> GetBucketStarts(int bucketSize)
        {
            List<long[]> starts = new List<long[]>();
            this.Split(bucketSize, starts);
            return starts;
        }

        private List<byte[]> Split(int bucketSize, List<long[]> starts)
        {
            List<byte[]> records = new List<byte[]>();
            long before = 0;    // bytes of the records already done, headers included
            MemoryStream current = new MemoryStream();
            BinaryWriter data = new BinaryWriter(current);

            Action next = () =>
            {
                records.Add(current.ToArray());
                before += 4 + current.Length;
                current = new MemoryStream();
                data = new BinaryWriter(current);
            };

            data.Write(this.referenceCount);
            data.Write((uint)this.strings.Count);
            for (int i = 0; i < this.strings.Count; i++)
            {
                string text = this.strings[i].Text;
                bool compressed = this.strings[i].IsCompressed;
                int charSize = compressed ? 1 : 2;

                if (MaxDataLength - current.Length < 3 + (text.Length > 0 ? charSize : 0))
                    next();
                if (starts != null && i % bucketSize == 0)
                    starts.Add(new long[] { before + 4 + current.Length, 4 + current.Length });

                data.Write((ushort)text.Length);
                data.Write((byte)(compressed ? 0 : 1));
                foreach (char c in text)
                {
                    if (MaxDataLength - current.Length < charSize)
                    {
                        next();
                        data.Write((byte)(compressed ? 0 : 1));
                    }
                    if (compressed)
                        data.Write((byte)c);
                    else
                        data.Write((ushort)c);
                }
            }
            next();
            return records;
        }
    }

    // The index into the shared-string table: for the first string of each bucket, where it starts.
    public class EXTSST : BaseRecord
    {
        public ushort NumOfStrInBucket { get; set; }

        internal SST Sst;

        public override BIFFType Type { get { return BIFFType.EXTSST; } }

        protected override void WriteData(BinaryWriter data)
        {
            // At most 128 buckets, so the record stays small.
            int bucketSize = Math.Max(this.NumOfStrInBucket, (this.Sst.UniqueCount + 127) / 128);
            data.Write((ushort)bucketSize);
            foreach (long[] start in this.Sst.GetBucketStarts(bucketSize))
            {
                data.Write((uint)(this.Sst.Position + start[0]));
                data.Write((ushort)start[1]);
                data.Write((ushort)0);
            }
        }
    }

    // The sheet's used rows and the stream positions of its DBCELL records.
    public class INDEX : BaseRecord
    {
        internal readonly List<DBCELL> DbCells = new List<DBCELL>();
        internal DEFCOLWIDTH DefColWidth;

        public INDEX(uint firstRow, uint lastRow)
        {
            this.FirstRow = firstRow;
            this.LastRow = lastRow;
        }

        public uint FirstRow { get; set; }

        // One past the last used row.
        public uint LastRow { get; set; }

        public override BIFFType Type { get { return BIFFType.INDEX; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(0u);
            data.Write(this.FirstRow);
            data.Write(this.LastRow);
            data.Write((uint)(this.DefColWidth == null ? 0 : this.DefColWidth.Position));
            foreach (DBCELL dbCell in this.DbCells)
                data.Write((uint)dbCell.Position);
        }
    }

    public class GUTS : BaseRecord
    {
        private readonly ushort rowGutterWidth;
        private readonly ushort columnGutterHeight;
        private readonly ushort rowLevels;
        private readonly ushort columnLevels;

        public GUTS(ushort rowGutterWidth, ushort columnGutterHeight, ushort rowLevels, ushort columnLevels)
        {
            this.rowGutterWidth = rowGutterWidth;
            this.columnGutterHeight = columnGutterHeight;
            this.rowLevels = rowLevels;
            this.columnLevels = columnLevels;
        }

        public override BIFFType Type { get { return BIFFType.GUTS; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(this.rowGutterWidth);
            data.Write(this.columnGutterHeight);
            data.Write(this.rowLevels);
            data.Write(this.columnLevels);
        }
    }

    public class DEFAULTROWHEIGHT : BaseRecord
    {
        private readonly ushort height;

        public DEFAULTROWHEIGHT(ushort height)
        {
            this.height = height;
        }

        public override BIFFType Type { get { return BIFFType.DEFAULTROWHEIGHT; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)0);
            data.Write(this.height);
        }
    }

    public class WSBOOL : BaseRecord
    {
        [Flags]
        public enum Options : ushort
        {
            None = 0,
            RowGroupAbove = 0x0040,     // summary rows below their detail
            ColGroupLeft = 0x0080,      // summary columns right of their detail
            DspGuts = 0x0400
        }

        private readonly Options options;

        public WSBOOL(Options options)
        {
            this.options = options;
        }

        public override BIFFType Type { get { return BIFFType.WSBOOL; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)this.options);
        }
    }

    public class DEFCOLWIDTH : BaseRecord
    {
        private readonly ushort width;

        public DEFCOLWIDTH(ushort width)
        {
            this.width = width;
        }

        public override BIFFType Type { get { return BIFFType.DEFCOLWIDTH; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(this.width);
        }
    }

    public class COLINFO : BaseRecord
    {
        [Flags]
        public enum ColumnOptionsEnum : ushort
        {
            Default = 0,
            Hidden = 0x0001,
            Collapsed = 0x1000
        }

        private readonly ushort firstColumn;
        private readonly ushort lastColumn;
        private readonly ushort width;
        private readonly ColumnOptionsEnum options;
        private readonly ushort outlineLevel;
        private readonly ushort xfIndex;

        public COLINFO(ushort firstColumn, ushort lastColumn, ushort width, ColumnOptionsEnum options, ushort outlineLevel, ushort xfIndex)
        {
            this.firstColumn = firstColumn;
            this.lastColumn = lastColumn;
            this.width = width;
            this.options = options;
            this.outlineLevel = outlineLevel;
            this.xfIndex = xfIndex;
        }

        public override BIFFType Type { get { return BIFFType.COLINFO; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(this.firstColumn);
            data.Write(this.lastColumn);
            data.Write(this.width);
            data.Write(this.xfIndex);
            data.Write((ushort)((ushort)this.options | (this.outlineLevel & 7) << 8));
            data.Write((ushort)0);
        }
    }

    public class DIMENSIONS : BaseRecord
    {
        public DIMENSIONS(uint rwMic, uint rwMac, ushort colMic, ushort colMac)
        {
            this.RwMic = rwMic;
            this.RwMac = rwMac;
            this.ColMic = colMic;
            this.ColMac = colMac;
        }

        public uint RwMic { get; set; }

        public uint RwMac { get; set; }

        public ushort ColMic { get; set; }

        public ushort ColMac { get; set; }

        public override BIFFType Type { get { return BIFFType.DIMENSIONS; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(this.RwMic);
            data.Write(this.RwMac);
            data.Write(this.ColMic);
            data.Write(this.ColMac);
            data.Write((ushort)0);
        }
    }

    public class ROW : BaseRecord
    {
        [Flags]
        public enum RowOptions : ushort
        {
            Default = 0x0100,       // always set
            Collapsed = 0x0010,
            DyZero = 0x0020,
            Unsynced = 0x0040,
            GhostDirty = 0x0080
        }

        private readonly ushort row;
        private readonly ushort firstColumn;
        private readonly ushort lastColumn;
        private readonly ushort height;
        private readonly RowOptions options;
        private readonly ushort outlineLevel;
        private readonly ushort xfIndex;

        public ROW(ushort row, ushort firstColumn, ushort lastColumn, ushort height, RowOptions options, ushort outlineLevel, ushort xfIndex)
        {
            this.row = row;
            this.firstColumn = firstColumn;
            this.lastColumn = lastColumn;
            this.height = height;
            this.options = options;
            this.outlineLevel = outlineLevel;
            this.xfIndex = xfIndex;
        }

        internal ushort RowIndex { get { return this.row; } }

        public override BIFFType Type { get { return BIFFType.ROW; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(this.row);
            data.Write(this.firstColumn);
            data.Write(this.lastColumn);       // one past the last
            data.Write(this.height);
            data.Write((ushort)0);
            data.Write((ushort)0);
            data.Write((ushort)((ushort)this.options | (this.outlineLevel & 7)));
            data.Write((ushort)(this.xfIndex & 0x0FFF));
        }
    }

    // Ends a block of rows: where the block's first ROW record is, and where each row's first cell is.
    public class DBCELL : BaseRecord
    {
        internal List<ROW> Rows = new List<ROW>();
        internal List<CellRecord> Cells = new List<CellRecord>();

        public override BIFFType Type { get { return BIFFType.DBCELL; } }

        protected override void WriteData(BinaryWriter data)
        {
            if (this.Rows.Count == 0)
            {
                data.Write(0u);
                return;
            }

            data.Write((uint)(this.Position - this.Rows[0].Position));
            // The first offset counts from the second ROW record, each next one from the
            // previous row's first cell.
            long previous = this.Rows[0].Position + this.Rows[0].Size;
            foreach (ROW row in this.Rows)
            {
                CellRecord first = this.Cells.Find(cell => cell.Row == row.RowIndex);
                if (first == null)
                {
                    data.Write((ushort)0);
                    continue;
                }
                data.Write((ushort)(first.Position - previous));
                previous = first.Position;
            }
        }
    }

    public class WINDOW2 : BaseRecord
    {
        [Flags]
        public enum OptionsEnum : ushort
        {
            DspGrid = 0x0002,
            DspRwCol = 0x0004,
            DspZeros = 0x0010,
            AutoGridColors = 0x0020,
            DspOutlines = 0x0080,
            Selected = 0x0200,
            Visible = 0x0400
        }

        private readonly OptionsEnum options;
        private readonly ushort topRow;
        private readonly ushort leftColumn;
        private readonly uint gridColor;
        private readonly ushort pageBreakZoom;
        private readonly ushort normalZoom;

        public WINDOW2(OptionsEnum options, ushort topRow, ushort leftColumn, uint gridColor, ushort pageBreakZoom, ushort normalZoom)
        {
            this.options = options;
            this.topRow = topRow;
            this.leftColumn = leftColumn;
            this.gridColor = gridColor;
            this.pageBreakZoom = pageBreakZoom;
            this.normalZoom = normalZoom;
        }

        public override BIFFType Type { get { return BIFFType.WINDOW2; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)this.options);
            data.Write(this.topRow);
            data.Write(this.leftColumn);
            data.Write(this.gridColor);
            data.Write(this.pageBreakZoom);
            data.Write(this.normalZoom);
            data.Write(0u);
        }
    }

    public class MERGEDCELLS : BaseRecord
    {
        private readonly List<WorksheetMergedCellsRegion> regions = new List<WorksheetMergedCellsRegion>();

        public MERGEDCELLS(WorksheetMergedCellsRegionCollection regions, int start, int count)
        {
            for (int i = start; i < start + count; i++)
                this.regions.Add(regions[i]);
        }

        public override BIFFType Type { get { return BIFFType.MERGEDCELLS; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write((ushort)this.regions.Count);
            foreach (WorksheetMergedCellsRegion region in this.regions)
            {
                data.Write((ushort)region.FirstRow);
                data.Write((ushort)region.LastRow);
                data.Write((ushort)region.FirstColumn);
                data.Write((ushort)region.LastColumn);
            }
        }
    }

    // A record of one cell: row, column, XF index, then the value.
    public abstract class CellRecord : BaseRecord
    {
        private readonly ushort row;
        private readonly ushort column;
        private readonly ushort xfIndex;

        protected CellRecord(ushort row, ushort column, ushort xfIndex)
        {
            this.row = row;
            this.column = column;
            this.xfIndex = xfIndex;
        }

        internal ushort Row { get { return this.row; } }

        protected override void WriteData(BinaryWriter data)
        {
            data.Write(this.row);
            data.Write(this.column);
            data.Write(this.xfIndex);
            this.WriteValue(data);
        }

        protected virtual void WriteValue(BinaryWriter data)
        {
        }
    }

    public class BLANK : CellRecord
    {
        public BLANK(ushort row, ushort column, ushort xfIndex)
            : base(row, column, xfIndex)
        {
        }

        public override BIFFType Type { get { return BIFFType.BLANK; } }
    }

    public class NUMBER : CellRecord
    {
        private readonly double value;

        public NUMBER(ushort row, ushort column, ushort xfIndex, double value)
            : base(row, column, xfIndex)
        {
            this.value = value;
        }

        public override BIFFType Type { get { return BIFFType.NUMBER; } }

        protected override void WriteValue(BinaryWriter data)
        {
            data.Write(this.value);
        }
    }

    public class LABELSST : CellRecord
    {
        private readonly uint stringIndex;

        public LABELSST(ushort row, ushort column, ushort xfIndex, uint stringIndex)
            : base(row, column, xfIndex)
        {
            this.stringIndex = stringIndex;
        }

        public override BIFFType Type { get { return BIFFType.LABELSST; } }

        protected override void WriteValue(BinaryWriter data)
        {
            data.Write(this.stringIndex);
        }
    }

    public class RK : CellRecord
    {
        private readonly RKNumber number;

        public RK(ushort row, ushort column, ushort xfIndex, RKNumber number)
            : base(row, column, xfIndex)
        {
            this.number = number;
        }

        public override BIFFType Type { get { return BIFFType.RK; } }

        protected override void WriteValue(BinaryWriter data)
        {
            data.Write(this.number.Value);
        }
    }

    // A whole number in the 30-bit integer form of an RK value; divideBy100 marks a value that
    // Excel is to divide by 100.
    public class RKNumber
    {
        private readonly uint value;

        public RKNumber(bool divideBy100, object number)
        {
            this.value = (uint)(System.Convert.ToInt32(number) << 2) | 0x02u | (divideBy100 ? 0x01u : 0u);
        }

        internal uint Value { get { return this.value; } }
    }
}
