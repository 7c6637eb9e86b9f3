// Plain stand-in for part of a spreadsheet library that can't be had: the workbook model that the
// BIFF8 writer reads (worksheets, cell formats, fonts, number formats, styles and the colour palette).
// Written from the writer's use; only the members it and the example call.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;

namespace Infragistics.Excel
{
    public class Workbook
    {
        private readonly WorksheetCollection worksheets;
        private readonly GenericCachedCollection<WorksheetCellFormatData> cellFormats;
        private readonly GenericCachedCollection<WorkbookFontData> fonts = new GenericCachedCollection<WorkbookFontData>(null);
        private readonly WorkbookFormatCollection formats = new WorkbookFormatCollection();
        private readonly WorkbookStyleCollection styles = new WorkbookStyleCollection();
        private readonly WorkbookPalette palette = new WorkbookPalette();

        public Workbook()
        {
            this.worksheets = new WorksheetCollection(this);
            this.cellFormats = new GenericCachedCollection<WorksheetCellFormatData>(new WorksheetCellFormatData(this));
        }

        public WorksheetCollection Worksheets { get { return this.worksheets; } }

        public GenericCachedCollection<WorksheetCellFormatData> CellFormats { get { return this.cellFormats; } }

        public GenericCachedCollection<WorkbookFontData> Fonts { get { return this.fonts; } }

        public WorkbookFormatCollection Formats { get { return this.formats; } }

        public WorkbookStyleCollection Styles { get { return this.styles; } }

        public WorkbookPalette Palette { get { return this.palette; } }

        public bool Protected { get; set; }

        // The sheet shown when the file is opened: the first one.
        public Worksheet ActiveWorksheet
        {
            get { return this.worksheets.Count > 0 ? this.worksheets[0] : null; }
        }
    }

    public class WorksheetCollection : IEnumerable
    {
        private readonly Workbook workbook;
        private readonly List<Worksheet> list = new List<Worksheet>();

        internal WorksheetCollection(Workbook workbook)
        {
            this.workbook = workbook;
        }

        public int Count { get { return this.list.Count; } }

        public Worksheet this[int index] { get { return this.list[index]; } }

        public Worksheet Add(string name)
        {
            Worksheet worksheet = new Worksheet(this.workbook, name);
            this.list.Add(worksheet);
            return worksheet;
        }

        internal int IndexOf(Worksheet worksheet)
        {
            return this.list.IndexOf(worksheet);
        }

        public IEnumerator GetEnumerator()
        {
            return this.list.GetEnumerator();
        }
    }

    // The workbook's distinct formats and fonts: equal items share one cached instance. The default
    // element stands for "nothing set" and is not among the values.
    public class GenericCachedCollection<T> where T : class
    {
        private readonly T defaultElement;
        private readonly List<T> values = new List<T>();

        internal GenericCachedCollection(T defaultElement)
        {
            this.defaultElement = defaultElement;
        }

        public T DefaultElement { get { return this.defaultElement; } }

        public ICollection<T> Values { get { return this.values; } }

        internal T FindOrAdd(T item)
        {
            int index = this.values.IndexOf(item);
            if (index >= 0)
                return this.values[index];
            this.values.Add(item);
            return item;
        }
    }

    // The formats a cell format can have; a null FormatString is the General format.
    public class WorksheetCellFormatData : ICloneable
    {
        private readonly Workbook workbook;
        private string formatString;

        internal WorksheetCellFormatData(Workbook workbook)
        {
            this.workbook = workbook;
        }

        internal Workbook Workbook { get { return this.workbook; } }

        // Set by the writer while it numbers the XF records of one save.
        public object Tag { get; set; }

        public string FormatString
        {
            get { return this.formatString; }
            set
            {
                this.formatString = value;
                if (value != null)
                    this.workbook.Formats.GetIndex(value);
            }
        }

        // Whatever the high-priority data leaves unset comes from the low-priority data.
        public static WorksheetCellFormatData Combine(WorksheetCellFormatData highPriority, WorksheetCellFormatData lowPriority)
        {
            WorksheetCellFormatData result = (WorksheetCellFormatData)highPriority.Clone();
            if (result.FormatString == null)
                result.FormatString = lowPriority.FormatString;
            return result;
        }

        public object Clone()
        {
            WorksheetCellFormatData clone = new WorksheetCellFormatData(this.workbook);
            clone.formatString = this.formatString;
            return clone;
        }

        public WorksheetCellFormatData FindExistingOrAddToCache()
        {
            return this.workbook.CellFormats.FindOrAdd(this);
        }

        // Nothing is inherited from elsewhere: the data is already complete.
        public WorksheetCellFormatData ResolvedCellFormatData()
        {
            return this;
        }

        public override bool Equals(object obj)
        {
            WorksheetCellFormatData other = obj as WorksheetCellFormatData;
            return other != null && other.formatString == this.formatString;
        }

        public override int GetHashCode()
        {
            return this.formatString == null ? 0 : this.formatString.GetHashCode();
        }
    }

    // The cell format of a cell, row, column or merged region; it shares the workbook's default data
    // until it has its own.
    public class WorksheetCellFormatProxy
    {
        public WorksheetCellFormatProxy(WorksheetCellFormatData target)
        {
            this.Target = target;
        }

        public WorksheetCellFormatData Target { get; private set; }

        public bool HasDefaultValue { get { return this.Target.FormatString == null; } }
    }

    public class WorkbookFontData
    {
        private readonly GenericCachedCollection<WorkbookFontData> fonts;

        public WorkbookFontData(GenericCachedCollection<WorkbookFontData> fonts)
        {
            this.fonts = fonts;
        }

        public object Tag { get; set; }

        // Null or -1 where the workbook default applies.
        public string Name { get; set; }

        public int Height { get; set; } = -1;

        // The workbook default font is 10 point Arial.
        public WorkbookFontData ResolvedFontData()
        {
            WorkbookFontData resolved = new WorkbookFontData(this.fonts);
            resolved.Name = this.Name ?? "Arial";
            resolved.Height = this.Height == -1 ? 200 : this.Height;
            return resolved;
        }
    }

    // User number formats, numbered from 164 like the FORMAT records the writer makes of them.
    public class WorkbookFormatCollection
    {
        private const int FirstIndex = 164;
        private readonly List<string> list = new List<string>();

        public int Count { get { return this.list.Count; } }

        public string this[int formatIndex] { get { return this.list[formatIndex - FirstIndex]; } }

        internal int GetIndex(string format)
        {
            int index = this.list.IndexOf(format);
            if (index < 0)
            {
                index = this.list.Count;
                this.list.Add(format);
            }
            return index + FirstIndex;
        }
    }

    public abstract class WorkbookStyle
    {
        public string Name { get; set; }
    }

    public enum BuiltInStyleType : byte
    {
        Normal = 0,
        Comma = 3,
        Currency = 4,
        Percent = 5,
        Comma0 = 6,
        Currency0 = 7
    }

    public class WorkbookBuiltInStyle : WorkbookStyle
    {
        public BuiltInStyleType Type { get; set; }
    }

    public class WorkbookUserDefinedStyle : WorkbookStyle
    {
        public WorksheetCellFormatProxy StyleFormat { get; private set; }
    }

    public class WorkbookStyleCollection : Collection<WorkbookStyle>
    {
    }

    // The 56 colours of the colour indexes 8 to 63, starting with the standard palette.
    public class WorkbookPalette
    {
        private static readonly int[] DefaultColors =
        {
            0x000000, 0xFFFFFF, 0xFF0000, 0x00FF00, 0x0000FF, 0xFFFF00, 0xFF00FF, 0x00FFFF,
            0x800000, 0x008000, 0x000080, 0x808000, 0x800080, 0x008080, 0xC0C0C0, 0x808080,
            0x9999FF, 0x993366, 0xFFFFCC, 0xCCFFFF, 0x660066, 0xFF8080, 0x0066CC, 0xCCCCFF,
            0x000080, 0xFF00FF, 0xFFFF00, 0x00FFFF, 0x800080, 0x800000, 0x008080, 0x0000FF,
            0x00CCFF, 0xCCFFFF, 0xCCFFCC, 0xFFFF99, 0x99CCFF, 0xFF99CC, 0xCC99FF, 0xFFCC99,
            0x3366FF, 0x33CCCC, 0x99CC00, 0xFFCC00, 0xFF9900, 0xFF6600, 0x666699, 0x969696,
            0x003366, 0x339966, 0x003300, 0x333300, 0x993300, 0x993366, 0x333399, 0x333333
        };

        private readonly Color[] colors = Array.ConvertAll(DefaultColors, Color.FromArgb);

        public int Count { get { return this.colors.Length; } }

        public Color this[int index] { get { return this.colors[index]; } }
    }
}
