// Plain stand-in for part of a spreadsheet library that can't be had: the worksheet model that the
// BIFF8 writer reads (rows, columns, cells and merged regions). Written from the writer's use; only
// the members it and the example call. Rows, columns and cells are made when first asked for.

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace Infragistics.Excel
{
    public class Worksheet
    {
        private readonly Workbook workbook;
        private readonly string name;
        private readonly WorksheetRowCollection rows;
        private readonly WorksheetColumnCollection columns;
        private readonly WorksheetMergedCellsRegionCollection mergedCellsRegions = new WorksheetMergedCellsRegionCollection();

        internal Worksheet(Workbook workbook, string name)
        {
            this.workbook = workbook;
            this.name = name;
            this.rows = new WorksheetRowCollection(this);
            this.columns = new WorksheetColumnCollection(this);
        }

        public Workbook Workbook { get { return this.workbook; } }

        public string Name { get { return this.name; } }

        public int Index { get { return this.workbook.Worksheets.IndexOf(this); } }

        public WorksheetRowCollection Rows { get { return this.rows; } }

        public WorksheetColumnCollection Columns { get { return this.columns; } }

        public WorksheetMergedCellsRegionCollection MergedCellsRegions { get { return this.mergedCellsRegions; } }

        // In twips (12.75 points).
        public int DefaultRowHeight { get; set; } = 255;

        // In 1/256 of a character width (8 characters).
        public int DefaultColumnWidth { get; set; } = 2048;

        public bool Protected { get; set; }

        internal WorksheetCellFormatProxy NewCellFormat()
        {
            return new WorksheetCellFormatProxy(this.workbook.CellFormats.DefaultElement);
        }
    }

    // A list that grows to the index asked for.
    public abstract class WorksheetElementCollection<T>
    {
        private readonly List<T> list = new List<T>();

        public int Count { get { return this.list.Count; } }

        public T this[int index]
        {
            get
            {
                while (this.list.Count <= index)
                    this.list.Add(this.CreateElement(this.list.Count));
                return this.list[index];
            }
        }

        protected IEnumerable<T> Items { get { return this.list; } }

        protected abstract T CreateElement(int index);
    }

    public class WorksheetRowCollection : WorksheetElementCollection<WorksheetRow>
    {
        private readonly Worksheet worksheet;

        internal WorksheetRowCollection(Worksheet worksheet)
        {
            this.worksheet = worksheet;
        }

        public int MaxOutlineLevel
        {
            get
            {
                int max = 0;
                foreach (WorksheetRow row in this.Items)
                    max = Math.Max(max, row.OutlineLevel);
                return max;
            }
        }

        protected override WorksheetRow CreateElement(int index)
        {
            return new WorksheetRow(this.worksheet, index);
        }
    }

    public class WorksheetColumnCollection : WorksheetElementCollection<WorksheetColumn>
    {
        private readonly Worksheet worksheet;

        internal WorksheetColumnCollection(Worksheet worksheet)
        {
            this.worksheet = worksheet;
        }

        public int MaxOutlineLevel
        {
            get
            {
                int max = 0;
                foreach (WorksheetColumn column in this.Items)
                    max = Math.Max(max, column.OutlineLevel);
                return max;
            }
        }

        protected override WorksheetColumn CreateElement(int index)
        {
            return new WorksheetColumn(this.worksheet);
        }
    }

    public class WorksheetCellCollection : WorksheetElementCollection<WorksheetCell>
    {
        private readonly WorksheetRow row;

        internal WorksheetCellCollection(WorksheetRow row)
        {
            this.row = row;
        }

        protected override WorksheetCell CreateElement(int index)
        {
            return new WorksheetCell(this.row, index);
        }
    }

    public class WorksheetRow
    {
        private readonly Worksheet worksheet;
        private readonly int index;
        private readonly WorksheetCellCollection cells;
        private readonly WorksheetCellFormatProxy cellFormat;

        internal WorksheetRow(Worksheet worksheet, int index)
        {
            this.worksheet = worksheet;
            this.index = index;
            this.cells = new WorksheetCellCollection(this);
            this.cellFormat = worksheet.NewCellFormat();
        }

        internal Worksheet Worksheet { get { return this.worksheet; } }

        internal int Index { get { return this.index; } }

        public WorksheetCellCollection Cells { get { return this.cells; } }

        public WorksheetCellFormatProxy CellFormat { get { return this.cellFormat; } }

        // In twips; -1 is the sheet's default height.
        public int Height { get; set; } = -1;

        public bool Expanded { get; set; } = true;

        public int OutlineLevel { get; set; }
    }

    public class WorksheetColumn
    {
        private readonly WorksheetCellFormatProxy cellFormat;

        internal WorksheetColumn(Worksheet worksheet)
        {
            this.cellFormat = worksheet.NewCellFormat();
        }

        public WorksheetCellFormatProxy CellFormat { get { return this.cellFormat; } }

        // In 1/256 of a character width; -1 is the sheet's default width.
        public int Width { get; set; } = -1;

        public bool Expanded { get; set; } = true;

        public bool Hidden { get; set; }

        public int OutlineLevel { get; set; }
    }

    public class WorksheetCell
    {
        private readonly WorksheetRow row;
        private readonly int columnIndex;
        private readonly WorksheetCellFormatProxy cellFormat;

        internal WorksheetCell(WorksheetRow row, int columnIndex)
        {
            this.row = row;
            this.columnIndex = columnIndex;
            this.cellFormat = row.Worksheet.NewCellFormat();
        }

        public object Value { get; set; }

        public WorksheetCellFormatProxy CellFormat { get { return this.cellFormat; } }

        public WorksheetMergedCellsRegion AssociatedMergedCellsRegion
        {
            get
            {
                foreach (WorksheetMergedCellsRegion region in this.row.Worksheet.MergedCellsRegions)
                {
                    if (region.FirstRow <= this.row.Index && this.row.Index <= region.LastRow &&
                        region.FirstColumn <= this.columnIndex && this.columnIndex <= region.LastColumn)
                        return region;
                }
                return null;
            }
        }
    }

    public class WorksheetMergedCellsRegion
    {
        private readonly Worksheet worksheet;
        private readonly WorksheetCellFormatProxy cellFormat;

        public WorksheetMergedCellsRegion(Worksheet worksheet, int firstRow, int firstColumn, int lastRow, int lastColumn)
        {
            this.worksheet = worksheet;
            this.FirstRow = firstRow;
            this.FirstColumn = firstColumn;
            this.LastRow = lastRow;
            this.LastColumn = lastColumn;
            this.cellFormat = worksheet.NewCellFormat();
        }

        public int FirstRow { get; private set; }

        public int FirstColumn { get; private set; }

        public int LastRow { get; private set; }

        public int LastColumn { get; private set; }

        // The region's own format, then the row's, then the column's.
        public WorksheetCellFormatData ResolvedCellFormat(int row, int column)
        {
            WorksheetCellFormatData rowColumn = WorksheetCellFormatData.Combine(
                this.worksheet.Rows[row].CellFormat.Target, this.worksheet.Columns[column].CellFormat.Target);
            return WorksheetCellFormatData.Combine(this.cellFormat.Target, rowColumn);
        }
    }

    /// <summary>
    /// Regions are taken here with no check, so overlapping ones are all kept, and a cell's
    /// AssociatedMergedCellsRegion is then the first region in list order that holds it. The
    /// library's Add instead throws when a new region overlaps one already in the collection.
    /// </summary>
    public class WorksheetMergedCellsRegionCollection : Collection<WorksheetMergedCellsRegion>
    {
    }
}
