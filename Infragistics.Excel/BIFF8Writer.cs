using System;
using System.Collections;
using System.IO;
using System.IO.IsolatedStorage;
using System.Security;
using System.Threading;
using System.Text;

using System.Globalization;

using Infragistics.Shared;

namespace Infragistics.Excel
{
	/// <summary>
	/// facilitates the writing of data into the Excel BIFF8 workbook format
	/// </summary>
	/// <remarks>
	/// <p class="body">
	/// Use the <b>BIFF8Writer</b> class to write a <see cref="Workbook"/> to an Excel .xls file using the BIFF (Binary Interchange File Format). 
	/// </p>
	/// </remarks>
	/// <seealso cref="Infragistics.Excel.Workbook"/>
	/// <example language="c#">
	/// <para class="body">The following example populates a workbook with data, then writes the 
	/// workbook to the specified file in Excel .xls format.</para>
	/// <code>
	/// private void Button1_Click(object sender, System.EventArgs e)
	/// {
	///    Workbook wb = new Workbook();
	///    PopuplateWorkbook(wb);
	///    BIFF8Writer.WriteWorkbookToFile(wb, "test2.xls");
	/// }
	/// </code>
	/// </example>
    public class BIFF8Writer
    {
		private class TemporaryWriterData
		{
			public Workbook Workbook;
			public BIFFRecordset MainBIFFStream;
			public ArrayList ExtraCellFormats; // holds WorksheetCellFormatProxy objects
			public ushort CurrentCellFormatExcelIndex;
			public SST SSTRecord;	// mainly here to avoid passing it to ResolveCellDataAndWrite

			public TemporaryWriterData(Workbook wb)
			{
				this.Workbook = wb;
				this.MainBIFFStream = new BIFFRecordset();
				this.ExtraCellFormats = new ArrayList();
				// Index 21 is the first free XF slot: DefaultExtendedFormats always writes 21
				// records (15 style, 1 cell, 5 built-in style), numbered 0 to 20.
				this.CurrentCellFormatExcelIndex = 21;
				this.SSTRecord = new SST();
			}
		}

		private BIFF8Writer()
		{
			// no instance for you
		}

		private static byte[] GetWorkbookDataBuffer(Workbook workbook, out bool oversized)
		{
			TemporaryWriterData wd = new TemporaryWriterData(workbook);

			WorkbookToBIFF(wd);
			wd.MainBIFFStream.FixInternalFilePointers();
    
			using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
			using (System.IO.BinaryWriter bw = new System.IO.BinaryWriter(ms, new System.Text.UnicodeEncoding()))
			{
				// write the BIFF stream to memory
				wd.MainBIFFStream.Write(bw);

				// set the memory stream's capacity to at least 4k, and a multiple of 512 bytes
				int bufferSize = (int)Math.Max((ms.Length + 512 - 1) / 512
					* 512, 4096L);
				// Raising Capacity zero-fills the new tail, so GetBuffer returns the data padded
				// to the sector size.
				ms.Capacity = bufferSize;

				bw.Close();

				ms.Close();
                                               
				// Format and font Tags are written onto workbook objects during the build and must
				// be cleared, or a second save would reuse stale indexes.
				EraseTemporaryData(wd);

				// 7143424 bytes is the largest buffer the managed storage provider is used for;
				// anything bigger is flagged so the caller can choose another path.
				oversized = bufferSize > 7143424;

				// GetBuffer still works after Close and returns the whole padded buffer rather
				// than just Length bytes.
				return ms.GetBuffer();
			}

		}

		private static OLE2StructuredStorage CreateOle2StorageProvider(bool isUnmanaged)
		{
            OLE2StructuredStorage implementation;
			if(!isUnmanaged)
				implementation = OLE2StructuredStorage.GetImplementation(OLE2StructuredStorage.StorageProviderType.Managed);
			else
				implementation = OLE2StructuredStorage.GetImplementation(OLE2StructuredStorage.StorageProviderType.Ole2);
			return implementation;
		}

		internal static void WriteWorkbookToIsolatedStream(Workbook workbook, FileStream fileStream)
		{
			bool oversized;
			byte[] bf = GetWorkbookDataBuffer(workbook, out oversized);
			// Isolated storage only goes through the managed provider, so an oversized workbook
			// cannot be written here.
			if ( oversized )
				throw new NotSupportedException("Workbook too big.");

			// write it to file
			OLE2StructuredStorage implementation = CreateOle2StorageProvider(false);

			implementation.CreateFileWithStream(fileStream, "Workbook", bf);

		}

		/// <summary>
		/// Saves a workbook to a file fileName
		/// </summary>
		/// <param name="workbook">The workbook.</param>
		/// <param name="fileName">The file name to save the workbook to.</param>
		public static void WriteWorkbookToFile( Workbook workbook, string fileName )
		{
			bool oversized;
			byte[] bf = GetWorkbookDataBuffer(workbook, out oversized);

			// write it to file
			OLE2StructuredStorage implementation = CreateOle2StorageProvider(oversized);

			implementation.CreateFileWithStream(fileName, "Workbook", bf);
        }

		/// <summary>
		/// Builds the user name shown in the temp-folder privilege error; every failure yields "?".
		/// </summary>
		private static string GetUserIdentity()
		{
			string name = "?";

			try
			{
                name = Thread.CurrentPrincipal.Identity.Name;

                // Environment.UserName is only used when the principal has an empty name; any
                // other name is reported as "?".
                if (name.Length == 0)
                    name = Environment.UserName;
                else
                    name = "?";
			}
			catch(Exception) {}

			return name;
		}

		/// <summary>
		/// Returns the TMP variable for the error message, which can be null if it is not set.
		/// </summary>
		private static string GetTempPath()
		{
			string path = "?";
				
			try
			{
				path = Environment.GetEnvironmentVariable("TMP");
			}
			catch(Exception) {}

			return path;
		}

		/// <summary>
		/// Builds the file on disk (temp folder, or isolated storage when the temp folder raises a
		/// SecurityException) and then copies it into outStream.
		/// </summary>
		public static void WriteWorkbookToStream(Workbook workbook, Stream outStream)
		{
			string tempFilename = null;
			IsolatedStorageFile isf = null;
			IsolatedStorageFileStream isof = null;
			string isoFileName = null;

			try
			{
				tempFilename = System.IO.Path.GetTempFileName();
			}
			catch(IOException ioex)
			{
				IOException realEx = new IOException(string.Format(SR.GetString("LER_Exception_InsufficientPrivilegesOnTempDir"), GetTempPath(), GetUserIdentity()), ioex);
				throw realEx;
			}
			catch (System.UnauthorizedAccessException ouaex)
			{
                IOException realEx = new IOException(string.Format(SR.GetString("LER_Exception_InsufficientPrivilegesOnTempDir"), GetTempPath(), GetUserIdentity()), ouaex);
				throw realEx;
			}
			catch(SecurityException secEx)
			{                
				// A SecurityException means the temp folder is off limits, so the file goes to the
				// assembly's isolated store instead, and tempFilename stays null.
				isf = IsolatedStorageFile.GetUserStoreForAssembly();

				// An eight-character GUID prefix keeps names unique enough for FileMode.CreateNew,
				// which fails if the file already exists.
				isoFileName = Guid.NewGuid().ToString().Substring(0, 8) + ".xls";

				isof = new IsolatedStorageFileStream(isoFileName, System.IO.FileMode.CreateNew, FileAccess.ReadWrite, isf);

				if ( isof == null )
				{
					throw new InvalidOperationException(string.Format("Insufficient security. Please grant permissions: {0}.",
						secEx.Demanded.ToString()));
				}
			}

			FileStream fs;

			try
			{
				// A null tempFilename always means the isolated storage branch ran and isof is
				// open.
				if (tempFilename == null)
				{
					//write to isolated storage 
					BIFF8Writer.WriteWorkbookToIsolatedStream(workbook, isof);
				}
				else
				{                    
					BIFF8Writer.WriteWorkbookToFile(workbook, tempFilename);
				}
				
				if (isof == null)
					fs = new FileStream(tempFilename, System.IO.FileMode.Open);
				else				
				{					
					// The writer is expected to close the stream it was given, so the file is
					// opened again here for reading.
					isof = new IsolatedStorageFileStream(isoFileName, System.IO.FileMode.Open, FileAccess.Read, isf);
					fs = isof;
				}
			}
			catch(System.UnauthorizedAccessException uaex)
			{
                IOException realEx = new IOException(string.Format(SR.GetString("LER_Exception_InsufficientPrivilegesOnTempDir"), GetTempPath(), GetUserIdentity()), uaex);
				throw realEx;
			}
			
			int c;
			
			// Copies one byte at a time; outStream stays open and at its new position.
			while ((c=fs.ReadByte()) != -1)
			{
				outStream.WriteByte((byte)c);
			}			

			// The file has to be closed before it can be deleted below.
			fs.Close();

			try
			{
				if (tempFilename != null)
				{
					File.Delete(tempFilename);
				}
				else
				{
					isf.DeleteFile(isoFileName);
				}
			}
			catch(System.UnauthorizedAccessException )
			{
				//ignore the exception
			}
			finally
			{
				//close the store
                if (isf != null)
                    isf.Close();
			}
		}

		/// <summary>
		/// Writes the workbook to a stream, building the workbook data in memory first.
		/// </summary>
		/// <param name="workbook">The workbook.</param>
		/// <param name="outStream">The out stream.</param>
		public static void WriteWorkbookToStreamEx(Workbook workbook, Stream outStream)
		{
			// Same build as GetWorkbookDataBuffer, but always uses the managed provider and
			// performs no size check.
			TemporaryWriterData wd = new TemporaryWriterData(workbook);

			WorkbookToBIFF(wd);
			wd.MainBIFFStream.FixInternalFilePointers();

			MemoryStream ms = new MemoryStream();
			BinaryWriter bw = new BinaryWriter(ms, new UnicodeEncoding());
			
			// write the BIFF stream to memory
			wd.MainBIFFStream.Write(bw);
    
			// set the memory stream's capacity to a multiple of 512 bytes
			ms.Capacity = (int)(ms.Length + 512 - 1) / 512 * 512;

			bw.Close();

			ms.Close();

			//erase data
			EraseTemporaryData(wd);

			byte[] bf = ms.GetBuffer();

			OLE2StructuredStorage implementation = OLE2StructuredStorage.GetImplementation(OLE2StructuredStorage.StorageProviderType.Managed);

			implementation.CreateFileWithStream(outStream, "Workbook", bf);				
		}

		/// <summary>
		/// Sheets are built first because building their cells adds strings to the SST and XFs to
		/// ExtraCellFormats, which the globals must then contain.
		/// </summary>
		private static void WorkbookToBIFF(TemporaryWriterData wd)
		{
			// Tags left by an earlier build that failed partway are cleared, so this one numbers
			// its formats and fonts from the start.
			EraseTemporaryData(wd);

			// The worksheets come in two parts: the globals first, then each sheet's records.

			BIFFRecordset[] worksheetInternals = new BIFFRecordset[wd.Workbook.Worksheets.Count];

			// Each sheet is kept in its own recordset so it can be placed after the globals even
			// though it is built before them.
			for (int i = 0; i < wd.Workbook.Worksheets.Count; i++)
			{
				worksheetInternals[i] = new BIFFRecordset();
				WriteWorksheet(wd, wd.Workbook.Worksheets[i], worksheetInternals[i]);
			}

			// start the globals
			wd.MainBIFFStream.Add(new BOF(BOF.SubstreamType.WorkbookGlobals));
			WriteWorkbookGlobals(wd); // write output to wd.MainBIFFStream
			wd.MainBIFFStream.Add(new EOF());

			// write out the worksheet internals to a memory chunk
			for (int i = 0; i < wd.Workbook.Worksheets.Count; i++)
			{
				wd.MainBIFFStream.Add(new BOF(BOF.SubstreamType.WorksheetOrDialogSheet));

				wd.MainBIFFStream.AddRecordset(worksheetInternals[i]);

				wd.MainBIFFStream.Add(new EOF());                    
			}
		}

		/// <summary>
		/// Writes a sheet's records: INDEX, GUTS and settings, COLINFO, DIMENSIONS, rows and cells
		/// in blocks, WINDOW2 and MERGEDCELLS.
		/// </summary>
		private static void WriteWorksheet(TemporaryWriterData writerData, Worksheet ws, BIFFRecordset brs)
		{
			// first find the max column that has data (or nonstandard format)
			int maxColWithData = 0;
			int emptyRowRecordCount = 0;
			// Scans from the right, so the first non-default column found is the highest one.
			for (int i = ws.Columns.Count - 1; i >= 0; i--)
			{
				WorksheetCellFormatProxy fmt = (WorksheetCellFormatProxy) ws.Columns[i].CellFormat;

				if (!fmt.HasDefaultValue)
				{
					maxColWithData = i;
					break;
				}
			}

			ushort minUsedRow = 0;
			ushort maxUsedRow = 0;
			ushort minUsedColumn = ushort.MaxValue;
			ushort maxUsedColumn = 0;
			bool haveSetFirstRow = false;
			ArrayList rowRecords = new ArrayList();

			// INDEX and DIMENSIONS go in now with zero values and are filled in after the row
			// loop, once the used range is known.
			INDEX indexRecord = new INDEX((uint)0, (uint)0);
			DIMENSIONS dimensionsRecord = new DIMENSIONS((uint)0, (uint)0, 0, 0);
			brs.Add(indexRecord);

			// Write GUTS
			ushort maxRowOutlineLevel = (ushort) (ws.Rows.MaxOutlineLevel + 1);
			ushort maxColumnOutlineLevel = (ushort) (ws.Columns.MaxOutlineLevel + 1);
			brs.Add(new GUTS(29, 29, maxRowOutlineLevel, maxColumnOutlineLevel));

			// Write DEFAULTROWHEIGHT
			brs.Add(new DEFAULTROWHEIGHT((ushort)ws.DefaultRowHeight));

			// Write WSBOOL
			WSBOOL.Options wsbOptions = WSBOOL.Options.None;
			if (maxRowOutlineLevel>1)
				wsbOptions = wsbOptions | WSBOOL.Options.RowGroupAbove;
			if (maxColumnOutlineLevel>1)
				wsbOptions = wsbOptions | WSBOOL.Options.ColGroupLeft;
			if (wsbOptions != WSBOOL.Options.None)
				brs.Add(new WSBOOL(WSBOOL.Options.DspGuts | wsbOptions));

			// Write PROTECT
			brs.Add(new PROTECT((bool) ws.Protected));

			// Write DEFCOLWIDTH
			brs.Add(new DEFCOLWIDTH((ushort)(ws.DefaultColumnWidth / 256)));

			WriteColumnInfo(writerData, ws, brs);

			// Reserve space for DIMENSIONS
			brs.Add(dimensionsRecord);

			int iRow;

			for (iRow = 0; iRow < ws.Rows.Count; iRow++)
			{
				// flush the buffered cell records every 32 rows
				if (haveSetFirstRow && (((iRow - minUsedRow) % 32 == 0)))
				{
					CreateDBCELLRecord(brs, rowRecords);
					emptyRowRecordCount = 0;
				}

				bool firstUsedColumnSet = true;
				ushort firstUsedColumn = 0;
				ushort lastUsedColumn = 0;
				int thisRowLastColumn = ws.Rows[iRow].Cells.Count;  // this is inexact, but for writing out, cells beyond ws.Rows[iRow].Cells.Count can be ignored; do not go out of range testing for them

				// Also checks columns past the row's own cells up to maxColWithData, since a row
				// and column format can together make a cell that has to be written.
				for (ushort j = 0; j < thisRowLastColumn || j <= maxColWithData; j++)
				{
					WorksheetCell cell;
					bool shouldWrite = ShouldWriteCell(ws, iRow, j, thisRowLastColumn, out cell);

					if (shouldWrite)
					{
						if (firstUsedColumnSet)
						{
							firstUsedColumnSet = false;
							firstUsedColumn = j;
						}

						lastUsedColumn = j;
						rowRecords.Add(CreateCellRecord(writerData, ws, (ushort) iRow, j, cell));
					}
				}

				// firstUsedColumnSet is cleared once any cell in the row is written.
				if (!firstUsedColumnSet)
				{
					if (!haveSetFirstRow)
					{
						haveSetFirstRow = true;
						minUsedRow = (ushort) iRow;
					}
					maxUsedRow = (ushort) iRow;
					if (firstUsedColumn < minUsedColumn)
						minUsedColumn = firstUsedColumn;
					if (lastUsedColumn > maxUsedColumn)
						maxUsedColumn = lastUsedColumn;

					CreateROWRecord(writerData, ws, brs, (ushort) iRow, firstUsedColumn, lastUsedColumn);
				}
				else if (!RowHasDefaultValue(writerData, ws.Rows[iRow]))
				{
					if (!haveSetFirstRow)
					{
						haveSetFirstRow = true;
						minUsedRow = (ushort) iRow;
					}
					maxUsedRow = (ushort) iRow;

					// Passing -1 as the last column makes lastColumn+1 equal 0, giving a ROW that
					// covers no cells.
					CreateROWRecord(writerData, ws, brs, (ushort) iRow, 0, -1);
					emptyRowRecordCount++;
				}
			}

			// if the sheet is completely blank, reset the used range
			if (!haveSetFirstRow)
			{
				// An empty sheet writes a used range starting at 0 instead of keeping
				// minUsedColumn at MaxValue.
				maxUsedColumn = minUsedColumn = maxUsedRow = minUsedRow = 0;
			}

			// The last, partial block is only flushed if any row went out.
			if (rowRecords.Count > 0 || emptyRowRecordCount > 0)
			{
				CreateDBCELLRecord(brs, rowRecords);
			}

			// fix up INDEX and DIMENSION
			indexRecord.FirstRow = minUsedRow;
			// Last row and last column are one past the end; for example used rows 3 to 7 give
			// FirstRow 3 and LastRow 8.
			indexRecord.LastRow = (uint)(maxUsedRow + 1);
			dimensionsRecord.RwMic = minUsedRow;
			dimensionsRecord.RwMac = (uint)(maxUsedRow + 1);

			// minUsedColumn is still MaxValue only when no cell was written, and adding 1 to it
			// would wrap.
			if (minUsedColumn != ushort.MaxValue)	// check the hack to see if there are any cells in here (will overflow otherwise)
			{
				dimensionsRecord.ColMic = minUsedColumn;
				dimensionsRecord.ColMac = (ushort)(maxUsedColumn + 1);
			}
			else
			{
				dimensionsRecord.ColMic = 0;
				dimensionsRecord.ColMac = 0;
			}

			// print WINDOW2
			WINDOW2.OptionsEnum optWindow = 
				WINDOW2.OptionsEnum.DspGrid |
				WINDOW2.OptionsEnum.DspRwCol |
				WINDOW2.OptionsEnum.DspZeros |
				WINDOW2.OptionsEnum.AutoGridColors |
				WINDOW2.OptionsEnum.DspOutlines;

			// Only the active sheet is marked selected and visible.
			if (ws.Workbook.ActiveWorksheet == ws)
			{
				optWindow |= WINDOW2.OptionsEnum.Selected | WINDOW2.OptionsEnum.Visible;
			}

			brs.Add(new WINDOW2(optWindow, 0, 0, 64, 0, 0));
            
			// merged cells

			for (int i = 0; i < ws.MergedCellsRegions.Count; i += 1024)
			{
				int count = Math.Min(ws.MergedCellsRegions.Count - i, 1024);
				brs.Add(new MERGEDCELLS(ws.MergedCellsRegions, i, count));
			}
		}

		/// <summary>
		/// Record order matters: fonts, then formats, then XFs, then styles, palette, BOUNDSHEETs
		/// and finally SST/EXTSST.
		/// </summary>
		private static void WriteWorkbookGlobals(TemporaryWriterData writerData)
		{
			int fontIndex;

			Workbook wb = writerData.Workbook;
			BIFFRecordset brs = writerData.MainBIFFStream;

			// record order here is guide: excel's RECORD-List.html

			// FILESHARING (not implemented)
			// WRITEACCESS (not implemented)
			// FILESHARING2 (not implemented)
			// USERSVIEWBEGIN (not implemented)
			// USERSVIEWEND (not implemented)
			brs.Add(new PROTECT((bool) wb.Protected));
			brs.Add(new WINDOW1(120, 120, 15135, 9300,
				WINDOW1.WindowOptions.DspHScroll | WINDOW1.WindowOptions.DspVScroll | WINDOW1.WindowOptions.BotAdornment,
				(ushort)wb.ActiveWorksheet.Index, 0, 1, 600));

			DefaultFonts(writerData, brs);

			// Four default fonts have been written; the user fonts follow them.
			fontIndex = 4;

			foreach (WorkbookFontData fData in  wb.Fonts.Values)
			{
				WorkbookFontData fontData = fData.ResolvedFontData();
				brs.Add(new FONT(fontData));
				// Tag gets the pre-incremented value, so the first user font is 5 and not 4. This
				// skips index 4, which this format leaves unused.
				fData.Tag = (ushort)(++fontIndex);	// there's no possibility of Tag == non-null here.
			}

			DefaultFormats(brs);

			fontIndex = 0;
                                                                                                         
			for (fontIndex = 0; fontIndex < wb.Formats.Count; fontIndex++)
			{
				// User formats are numbered from 164 on, above the built-in number formats.
				int formatIndex = fontIndex + 164;

				brs.Add(new FORMAT((ushort)formatIndex, wb.Formats[formatIndex]));
			}

			// Preprocess the user defined styles, because this routine
			// creates additional xfs.

			for (fontIndex = 0; fontIndex < wb.Styles.Count; fontIndex++)
			{
				if (wb.Styles[fontIndex] is WorkbookUserDefinedStyle)
				{
					GetCellFormatExcelIndexNoResolution(writerData,
						(WorksheetCellFormatProxy)((WorkbookUserDefinedStyle)wb.Styles[fontIndex]).StyleFormat);
				}
			}

			DefaultExtendedFormats(brs);

			// The order here follows the indexes from 21 up, as assigned in
			// GetCellFormatExcelIndexNoResolution and CreateCellRecord.
			foreach (WorksheetCellFormatProxy fmtPxy in writerData.ExtraCellFormats)
			{
				brs.Add(new XF(fmtPxy.Target.ResolvedCellFormatData()));
			}

			DefaultStyles(brs); // it isn't really important to have any BuiltinType STYLE records (Excel resynthesizes them always), but we may as well follow protocol

			for (fontIndex = 0; fontIndex < wb.Styles.Count; fontIndex++)
			{
				if (wb.Styles[fontIndex] is WorkbookBuiltInStyle)
					brs.Add(new STYLE((WorkbookBuiltInStyle)wb.Styles[fontIndex]));
				else
					brs.Add(new STYLE((WorkbookUserDefinedStyle)wb.Styles[fontIndex]));
			}

			// Build the palette from the workbook's palette.
			brs.Add(new PALETTE(wb.Palette));

			// boundsheet (one per worksheet)
			foreach (Worksheet ws in wb.Worksheets)
			{
				brs.Add(new BOUNDSHEET(BOUNDSHEET.SheetType.WorksheetOrDialogSheet, BOUNDSHEET.HiddenState.Visible, ws.Name));
			}

			// SST -- this must come after the place where all strings are added
			brs.Add(writerData.SSTRecord);

			// EXTSST
			EXTSST tmpRecord = new EXTSST();
			// Every 8 strings get one bucket in the EXTSST index.
			tmpRecord.NumOfStrInBucket = 8;
			brs.Add(tmpRecord);
		}

		/// <summary>
		/// Writes the workbook default font four times, as font indexes 0 to 3.
		/// </summary>
		private static void DefaultFonts(TemporaryWriterData writerData, BIFFRecordset brs)
		{
			// the default font is written four times

			WorkbookFontData fData = new WorkbookFontData(writerData.Workbook.Fonts);
			fData = fData.ResolvedFontData();

			for (int x = 0; x < 4; x++)
			{
				brs.Add(new FONT(fData));
			}
		}

		private static void DefaultFormats(BIFFRecordset brs)
		{
			// We add 8 formats.

			// Number(28): #,##0_);($#,##0)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x1c, "0500170000222422232c2323305f293b5c28222422232c2323305c29"));

			// Number(33): #,##0_);[Red]($#,##0)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x21, "06001c0000222422232c2323305f293b5b5265645d5c28222422232c2323305c29"));

			// Number(34): #,##0.00_);($#,##0.00)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x22, "07001d0000222422232c2323302e30305f293b5c28222422232c2323302e30305c29"));

			// Number(39): #,##0.00_);[Red]($#,##0.00)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x27, "0800220000222422232c2323302e30305f293b5b5265645d5c28222422232c2323302e30305c29"));

			// Custom(55): _($*  #,##0_);_($*  (#,##0);_($*  "-"_);_(@_)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x37, "2a003200005f282224222a20232c2323305f293b5f282224222a205c28232c2323305c293b5f282224222a20222d225f293b5f28405f29"));

			// Custom(46): _(* #,##0_);_(* (#,##0);_(* "-"_);_(@_)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x2e, "29002900005f282a20232c2323305f293b5f282a205c28232c2323305c293b5f282a20222d225f293b5f28405f29"));

			// Custom(63): _($*  #,##0.00_);_($*  (#,##0.00);_($*  "-"??_);_(@_)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x3f, "2c003a00005f282224222a20232c2323302e30305f293b5f282224222a205c28232c2323302e30305c293b5f282224222a20222d223f3f5f293b5f28405f29"));

			// Custom(54): _(* #,##0.00_);_(* (#,##0.00);_(* "-"??_);_(@_)
			brs.Add(new GenericRecord(BaseRecord.BIFFType.FORMAT, (ushort) 0x36, "2b003100005f282a20232c2323302e30305f293b5f282a205c28232c2323302e30305c293b5f282a20222d223f3f5f293b5f28405f29"));
		}

		private static void DefaultExtendedFormats(BIFFRecordset brs)
		{
			// style XFs
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000000000000000000000c020"));

			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "01000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "01000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "02000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "02000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "00000000f5ff200000f40000000000000000c020")); 
            
			// default cell XF
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "000000000100200000000000000000000000c020")); 

			// XFs of the built-in Comma, Currency and Percent styles
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "01002b00f5ff200000f80000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "01002900f5ff200000f80000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "01002c00f5ff200000f80000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "01002a00f5ff200000f80000000000000000c020")); 
			brs.Add(new GenericRecord(BaseRecord.BIFFType.XF, (ushort) 0x14, "01000900f5ff200000f80000000000000000c020")); 
		}

		private static void DefaultStyles(BIFFRecordset brs)
		{
			brs.Add(new GenericRecord(BaseRecord.BIFFType.STYLE, (ushort) 0x04, "108003ff")); // Comma
			brs.Add(new GenericRecord(BaseRecord.BIFFType.STYLE, (ushort) 0x04, "118006ff")); // Comma [0]
			brs.Add(new GenericRecord(BaseRecord.BIFFType.STYLE, (ushort) 0x04, "128004ff")); // Currency
			brs.Add(new GenericRecord(BaseRecord.BIFFType.STYLE, (ushort) 0x04, "138007ff")); // Currency [0]
			brs.Add(new GenericRecord(BaseRecord.BIFFType.STYLE, (ushort) 0x04, "008000ff")); // Normal    
			brs.Add(new GenericRecord(BaseRecord.BIFFType.STYLE, (ushort) 0x04, "148005ff")); // Percent
		}

		/// <summary>
		/// A COLINFO goes out only for columns that differ from the default in width, collapse
		/// state, hidden state, outline or format.
		/// </summary>
		private static void WriteColumnInfo(TemporaryWriterData writerData, Worksheet ws, BIFFRecordset brs)
		{
			for (ushort i = 0; i < ws.Columns.Count; i++ )
			{
				WorksheetColumn column = ws.Columns[i];

				WorksheetCellFormatProxy cellFormatPxy = (WorksheetCellFormatProxy) column.CellFormat;

				int columnWidth;
				// A width of -1 means the sheet default is used.
				if (column.Width == -1)
					columnWidth = ws.DefaultColumnWidth;
				else
					columnWidth = column.Width;

				// if none are non-default: skip 'em
				if ((columnWidth != ws.DefaultColumnWidth)
					|| !column.Expanded 
					|| column.Hidden
					|| column.OutlineLevel != 0
					|| !cellFormatPxy.HasDefaultValue)
				{
					COLINFO.ColumnOptionsEnum options = COLINFO.ColumnOptionsEnum.Default;
					// A collapsed column is also written as hidden.
					if (!column.Expanded || column.Hidden)
						options = options | COLINFO.ColumnOptionsEnum.Hidden;
					if (!column.Expanded)
						options = options | COLINFO.ColumnOptionsEnum.Collapsed;

					ushort excelFormatIndex = GetCellFormatExcelIndexNoResolution(writerData, cellFormatPxy);

					brs.Add(new COLINFO(i, i, (ushort)columnWidth, options, (ushort)column.OutlineLevel, excelFormatIndex));
				}

			}
		}

		/// <summary>
		/// Returns 0 for the default format; otherwise returns the format's XF index, giving it the
		/// next free one and queueing it the first time it is seen.
		/// </summary>
		private static ushort GetCellFormatExcelIndexNoResolution(TemporaryWriterData writerData, WorksheetCellFormatProxy cellFmtPxy)
		{
			ushort excelIndex = 0;

            if (!cellFmtPxy.HasDefaultValue)
            {
				if (cellFmtPxy.Target.Tag != null)
				{
					// A Tag that is set means this format already has an XF this pass.
					excelIndex = (ushort)cellFmtPxy.Target.Tag;
				}
				else
				{
					cellFmtPxy.Target.Tag = writerData.CurrentCellFormatExcelIndex;
					excelIndex = writerData.CurrentCellFormatExcelIndex;
					writerData.CurrentCellFormatExcelIndex++;
					writerData.ExtraCellFormats.Add(cellFmtPxy);
				}
			}

			return excelIndex;
		}

		private static void CreateROWRecord(TemporaryWriterData writerData, Worksheet ws, BIFFRecordset brs, ushort row, int firstColumn, int lastColumn)
		{
			WorksheetRow rowInfo = ws.Rows[row];

			ROW.RowOptions wsOptions = ROW.RowOptions.Default;

			int rowHeight;
			if (rowInfo.Height == -1)
				rowHeight = ws.DefaultRowHeight;
			else
			{
				rowHeight = rowInfo.Height;
				wsOptions = wsOptions | ROW.RowOptions.Unsynced;
			}

			if (!rowInfo.Expanded)
				wsOptions = wsOptions | ROW.RowOptions.Collapsed;

			// A collapsed row or a zero-height row is written with zero height.
			if (!rowInfo.Expanded || rowHeight == 0)
				wsOptions = wsOptions | ROW.RowOptions.DyZero;

			// ROW record points at an ixfe, not the XF record, so the row's
			// format is resolved to its XF index here.

			ushort ixfe = GetCellFormatExcelIndexNoResolution(writerData, (WorksheetCellFormatProxy) rowInfo.CellFormat);

			// A nonzero ixfe means the row has its own format, which the GhostDirty flag turns on.
			if (ixfe != 0)
				wsOptions = wsOptions | ROW.RowOptions.GhostDirty;

			brs.Add(new ROW(row, (ushort)firstColumn, (ushort)(lastColumn+1), (ushort)rowHeight, wsOptions, (ushort)rowInfo.OutlineLevel, ixfe));
		}

		/// <summary>
		/// Empties the buffered cell records into the sheet and ends the block with a DBCELL. The
		/// buffer is cleared so it can hold the next block.
		/// </summary>
		private static void CreateDBCELLRecord(BIFFRecordset brs, ArrayList buff)
		{
			foreach (BaseRecord tbr in buff)
			{
				brs.Add(tbr);
			}
			buff.Clear();
			brs.Add(new DBCELL());
		}


		/// <summary>
		/// Uses reference comparison to the default, so combining is skipped when one side is the
		/// default.
		/// </summary>
		private static WorksheetCellFormatData CombineHelper(WorksheetCellFormatData highPriorityFmtData, 
			WorksheetCellFormatData lowPriorityFmtData, WorksheetCellFormatData defaultFmtData)
		{
			if (highPriorityFmtData == defaultFmtData)
				return lowPriorityFmtData;

			if (lowPriorityFmtData == defaultFmtData)
				return highPriorityFmtData;

			return WorksheetCellFormatData.Combine(highPriorityFmtData, lowPriorityFmtData);
		}

		private static BaseRecord CreateCellRecord(TemporaryWriterData writerData, Worksheet ws, ushort row, ushort column, WorksheetCell cell)
		{
			bool createCell = true;

			WorksheetCellFormatData cellFmtForCell;
			WorksheetCellFormatData cellFmtForResult;

			string typeName = "BLANK";
			ushort excelIndex = 0;

			WorksheetCellFormatData defaultCellFmtData = (WorksheetCellFormatData) writerData.Workbook.CellFormats.DefaultElement;

			if (cell != null)
			{
				WorksheetMergedCellsRegion cellRegion = cell.AssociatedMergedCellsRegion;

				if (cellRegion != null)
				{
					// Merged cells take the region's format, with the value only in the top-left
					// cell; the other cells are written blank.
					cellFmtForCell = cellRegion.ResolvedCellFormat(row, column);
					createCell = false;

					if (cell.Value != null &&
						row == cellRegion.FirstRow &&
						column == cellRegion.FirstColumn)
					{
						if (cell.Value is Enum)
							typeName = "System.Enum";
						else
							typeName = cell.Value.GetType().FullName;
                    }
				}
				else
				{
					cellFmtForCell = ((WorksheetCellFormatProxy)cell.CellFormat).Target;

					if (cell.Value != null)
					{
						// all enum values share one type name so they are written by name
                        if (cell.Value is Enum)
							typeName = "System.Enum";
						else
							typeName = cell.Value.GetType().FullName;
					}
				}
			}
			else
				cellFmtForCell = defaultCellFmtData;

			if (createCell)
			{
				WorksheetCellFormatData rowfmt = ((WorksheetCellFormatProxy) ws.Rows[row].CellFormat).Target;
				WorksheetCellFormatData colfmt = ((WorksheetCellFormatProxy) ws.Columns[(int) column].CellFormat).Target;
				// A cell's own format overrides its row format, and the row format overrides the
				// column format.
				WorksheetCellFormatData rowcolfmt = CombineHelper(rowfmt, colfmt, defaultCellFmtData);

				cellFmtForResult = CombineHelper(cellFmtForCell, rowcolfmt, defaultCellFmtData);
			}
			else
				cellFmtForResult = cellFmtForCell;

			if (typeName == "System.DateTime" && // date time
				cellFmtForResult.FormatString == null)
			{
				// a date time without a format gets a default date and time format

				cellFmtForResult = (WorksheetCellFormatData) cellFmtForResult.Clone();
				cellFmtForResult.FormatString =	"yyyy-m-d h:mm AM/PM";
			}

			if ( cellFmtForResult != defaultCellFmtData )
			{
				// Equal formats are merged into one cached instance, so matching cells share the
				// same Tag and XF.
				cellFmtForResult = (WorksheetCellFormatData) cellFmtForResult.FindExistingOrAddToCache();

				// see if the data was already used...
				if (cellFmtForResult.Tag != null)
				{
					excelIndex = (ushort)cellFmtForResult.Tag;
				}
				else // this style is unique: apply an id to it, increment, and add it to the list
				{
					cellFmtForResult.Tag = writerData.CurrentCellFormatExcelIndex;
					excelIndex = writerData.CurrentCellFormatExcelIndex;
					writerData.CurrentCellFormatExcelIndex++;
					writerData.ExtraCellFormats.Add(new WorksheetCellFormatProxy(cellFmtForResult));
				}
			}

			object cellValue = null;

			if ( cell != null )
				cellValue = cell.Value;

			return ResolveCellDataAndWrite(row, column, typeName, cellValue, excelIndex, writerData);
		}

		private static BaseRecord ResolveCellDataAndWrite(ushort row, ushort column, string typeName, object cellValue,
			ushort ixfe, TemporaryWriterData writerData)
		{
			switch (typeName)
			{
				case "System.Byte":
				case "System.SByte":
				case "System.Int16":
				case "System.UInt16":
					return CreateIntegerRecord(row, column, ixfe, System.Convert.ToInt32(cellValue));

				case "System.Int64":
					{
						// values outside the Int32 range are written as text
                        long number = (long)cellValue;

						// Integers outside the Int32 range are written as text to avoid losing
						// precision in a double.
						if (number > int.MaxValue ||
							number < int.MinValue)
							return CreateStringRecord(row, column, ixfe, number.ToString(), writerData);
                        
						return CreateIntegerRecord(row, column, ixfe, System.Convert.ToInt32(cellValue));
					}

				case "System.UInt64":
					{
						// values outside the UInt32 range are written as text
						ulong number = (ulong)cellValue;

						if (number > uint.MaxValue)
							return CreateStringRecord(row, column, ixfe, number.ToString(), writerData);

						return CreateIntegerRecord(row, column, ixfe, System.Convert.ToUInt32(cellValue));
					}

				case "System.UInt32":
				case "System.Int32": // integer! works cleanly in RK
					return CreateIntegerRecord(row, column, ixfe, cellValue);

                case "System.Single":
					{
						float singleValue = (float)cellValue;
						// Round-tripping through the "r" string gives the shortest decimal form,
						// so a float 0.1 becomes 0.1 and not 0.100000001490116.
						double doubleValue = double.Parse(singleValue.ToString("r"));
						return new NUMBER(row, column, ixfe, doubleValue);
					}

                case "System.Double":
                    return new NUMBER(row, column, ixfe, (double)cellValue);

				case "System.Boolean": // boolean
					// Booleans are written as the text "TRUE" or "FALSE", not as Excel boolean
					// cells.
					return CreateStringRecord(row, column, ixfe, System.Convert.ToString((bool)cellValue).ToUpper(CultureInfo.InvariantCulture), writerData);

				case "System.Char": // char
				case "System.Enum":
					return CreateStringRecord(row, column, ixfe, cellValue.ToString(), writerData);

				case "System.Decimal": // decimal
					// Since there's no way to represent decimal in RK, it is
					// written as a Double so it can be properly sorted by Excel later.
					return new NUMBER(row, column, ixfe, System.Convert.ToDouble((decimal)cellValue));

				case "System.DateTime":
					{
						DateTime dtValue = (DateTime)cellValue;
						// The 2-day offset includes the 1900 leap-year day; for example 1900-01-01
						// gives 2, and 12:00 adds 0.5.
						double dt = 2 + (dtValue - new DateTime(1900, 1, 1)).Days;
						dt += (dtValue.Hour * 3600d + dtValue.Minute * 60d + dtValue.Second) / 86400d;
						dt += dtValue.Millisecond / 86400000d;
						return new NUMBER(row, column, ixfe, dt);
					}

				case "System.String":
					return CreateStringRecord(row, column, ixfe, cellValue as string, writerData);

				case "System.Text.StringBuilder":
					return CreateStringRecord(row, column, ixfe, cellValue.ToString(), writerData);

				case "System.DBNull":
				case "BLANK":
					return new BLANK(row, column, ixfe);

				default: //who knows?
					throw new Exception("Internal: Unsupported cell data type: " + typeName);
			}
		}

		private static BaseRecord CreateIntegerRecord(ushort row, ushort column, ushort ixfe, object cellValue)
		{
			// negative values down to -2^29 are written as RK directly; RK holds no smaller whole number
			if (System.Convert.ToDouble(cellValue) < -(1 << 29))
				return new NUMBER(row, column, ixfe, System.Convert.ToDouble(cellValue));

			if (System.Convert.ToDouble(cellValue) < 0.0)
				return new RK(row, column, ixfe, new RKNumber(false, cellValue));

			uint number = System.Convert.ToUInt32(cellValue);

			// RK holds whole numbers only below 2^29 (536870912); anything larger is written as a
			// NUMBER.
			if (number >= (1u << 29)) // RK limit
				return new NUMBER(row, column, ixfe, System.Convert.ToDouble(cellValue));

			return new RK(row, column, ixfe, new RKNumber(false, cellValue));
		}

		private static BaseRecord CreateStringRecord(ushort row, ushort column, ushort ixfe, string sstData, TemporaryWriterData writerData)
		{
			// all line breaks are written as \n
			sstData = sstData.Replace("\r\n", "\n");
			sstData = sstData.Replace("\r", "\n");

			UnicodeString unicodeString = new UnicodeString(sstData, false);
			// The same string is added once to the SST and referenced by index.
			return new LABELSST(row, column, ixfe, (uint)writerData.SSTRecord.AddStringGetIndex(unicodeString));
		}

		private static bool ShouldWriteCell(Worksheet ws, int row, int column, int curRowLastColumn, out WorksheetCell wsCell)
		{
			wsCell = null;

			if (column < curRowLastColumn)
			{
				wsCell = ws.Rows[row].Cells[column];

				if (wsCell.Value != null)
					return true;

				if (!((WorksheetCellFormatProxy)wsCell.CellFormat).HasDefaultValue)
					return true;
			}

			// Without a value or its own format, a cell is only written when both its row and its
			// column have non-default formats.
			if (!((WorksheetCellFormatProxy) ws.Rows[row].CellFormat).HasDefaultValue &&
				!((WorksheetCellFormatProxy) ws.Columns[column].CellFormat).HasDefaultValue)
				return true;

			return false;
		}

		private static bool RowHasDefaultValue(TemporaryWriterData writerData, WorksheetRow row)
		{
			if (row.Height != -1)
				return false;

			if (row.OutlineLevel != 0 || !row.Expanded)
				return false;

			if (!((WorksheetCellFormatProxy) row.CellFormat).HasDefaultValue)
				return false;

			return true;
		}

		private static void EraseTemporaryData(TemporaryWriterData writerData)
		{
			writerData.ExtraCellFormats.Clear();

			// Clears every Tag on formats and fonts so the next save assigns indexes from the
			// beginning again.
			foreach (WorksheetCellFormatData cfData in writerData.Workbook.CellFormats.Values)
				cfData.Tag = null;

			foreach (WorkbookFontData fData in writerData.Workbook.Fonts.Values)
				fData.Tag = null;
		}
    }

}
