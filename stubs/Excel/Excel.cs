// A stand-in for Excel (a host program that is not here) and for the Microsoft.Office.Interop.Excel types the
// project calls: Excel.Application (found by its ProgId through CreateObject), workbooks, sheets, ranges, fonts,
// fills, tables (ListObjects), column autofit and a bitmap paste from the clipboard. The workbook is held in
// ClosedXML and SaveAs writes a real .xlsx file.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlListObjectSourceType { xlSrcExternal, xlSrcRange, xlSrcXml, xlSrcQuery, xlSrcModel }

    public enum XlYesNoGuess { xlGuess, xlYes, xlNo }

    public enum XlVAlign { xlVAlignBottom, xlVAlignCenter, xlVAlignDistributed, xlVAlignJustify, xlVAlignTop }

    [ProgId("Excel.Application")]
    public class Application
    {
        public Application() { Workbooks = new Workbooks(); }

        public Workbooks Workbooks { get; }
        public bool DisplayAlerts { get; set; } = true;
        public bool Visible { get; set; }

        public void Quit()
        {
            // Every workbook is closed and its changes dropped, whatever DisplayAlerts is, unlike
            // Excel, which asks about unsaved workbooks while DisplayAlerts is true.
            foreach (_Workbook wb in Workbooks.Open.ToList()) wb.Close();
        }
    }

    public class Workbooks
    {
        internal readonly List<_Workbook> Open = new List<_Workbook>();

        public int Count => Open.Count;

        /// <summary>A new workbook with one sheet, Sheet1.</summary>
        public Workbook Add(object Template = null)
        {
            var wb = new Workbook(this);
            Open.Add(wb);
            return wb;
        }
    }

    public class _Workbook
    {
        internal readonly XLWorkbook Book = new XLWorkbook();
        private readonly Workbooks owner;
        internal int SheetsMade;

        internal _Workbook(Workbooks owner)
        {
            this.owner = owner;
            Sheets = new Sheets(this);
            ActiveSheet = new Worksheet(this, Book.Worksheets.Add("Sheet" + ++SheetsMade));
        }

        public Sheets Sheets { get; }
        public object ActiveSheet { get; internal set; }

        /// <summary>Writes the workbook as .xlsx to Filename, whatever its extension.</summary>
        public void SaveAs(object Filename, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null)
        {
            foreach (IXLWorksheet ws in Book.Worksheets) { ws.TabActive = false; ws.TabSelected = false; }
            IXLWorksheet active = ((Worksheet)ActiveSheet).Sheet;
            active.TabActive = true;
            active.TabSelected = true;
            // An existing file is replaced without asking, and FileFormat and the passwords are
            // ignored, unlike Excel, which asks before replacing while DisplayAlerts is true.
            using (var fs = new FileStream(Convert.ToString(Filename), FileMode.Create, FileAccess.Write))
                Book.SaveAs(fs);
        }

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            // SaveChanges and Filename are ignored, so nothing is saved, unlike Excel, which saves
            // when SaveChanges is true.
            owner.Open.Remove(this);
            Book.Dispose();
        }
    }

    public class Workbook : _Workbook
    {
        internal Workbook(Workbooks owner) : base(owner) { }
    }

    public class Sheets
    {
        private readonly _Workbook book;

        internal Sheets(_Workbook book) { this.book = book; }

        public int Count => book.Book.Worksheets.Count;

        /// <summary>Inserts a new sheet before the active one (or before/after the sheet given) and activates it.</summary>
        public object Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            // Count and Type are ignored, so one worksheet is added, unlike Excel, which adds
            // Count sheets.
            int position = Before is Worksheet b ? b.Sheet.Position
                         : After is Worksheet a ? a.Sheet.Position + 1
                         : ((Worksheet)book.ActiveSheet).Sheet.Position;
            string name;
            do name = "Sheet" + ++book.SheetsMade; while (book.Book.Worksheets.Contains(name));
            var sheet = new Worksheet(book, book.Book.Worksheets.Add(name, position));
            book.ActiveSheet = sheet;
            return sheet;
        }
    }

    public class Worksheet
    {
        private readonly _Workbook book;
        internal readonly IXLWorksheet Sheet;
        internal IXLCell Selection;

        internal Worksheet(_Workbook book, IXLWorksheet sheet)
        {
            this.book = book;
            Sheet = sheet;
            Selection = sheet.Cell(1, 1);
            ListObjects = new ListObjects(this);
        }

        public string Name { get => Sheet.Name; set => Sheet.Name = value; }
        public ListObjects ListObjects { get; }

        /// <summary>Every cell of the sheet; indexed by (row, column).</summary>
        public Range Cells => new Range(this, Sheet.Range(1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber));

        public Range UsedRange => new Range(this, Sheet.RangeUsed() ?? Sheet.Range(1, 1, 1, 1));

        /// <summary>The columns of the used range.</summary>
        public Range Columns => UsedRange;

        public Range Range(object Cell1, object Cell2 = null)
        {
            string first = Cell1 is Range r1 ? r1.Area.FirstCell().Address.ToString() : Convert.ToString(Cell1);
            string last = Cell2 == null || Cell2 is System.Reflection.Missing ? first
                        : Cell2 is Range r2 ? r2.Area.LastCell().Address.ToString() : Convert.ToString(Cell2);
            return new Range(this, Sheet.Range(first + ":" + last));
        }

        public void Select(object Replace = null)
        {
            book.ActiveSheet = this;
        }

        /// <summary>Moves the sheet before or after another sheet of the workbook.</summary>
        public void Move(object Before = null, object After = null)
        {
            if (Before is Worksheet b)
                Sheet.Position = b.Sheet.Position > Sheet.Position ? b.Sheet.Position - 1 : b.Sheet.Position;
            else if (After is Worksheet a)
                Sheet.Position = a.Sheet.Position < Sheet.Position ? a.Sheet.Position + 1 : a.Sheet.Position;
        }

        /// <summary>Pastes the clipboard's bitmap as a picture at the selected cell.</summary>
        public void PasteSpecial(object Format = null, object Link = null, object DisplayAsIcon = null, object IconFileName = null,
            object IconIndex = null, object IconLabel = null, object NoHTMLFormatting = null)
        {
            Image image = System.Windows.Forms.Clipboard.GetImage();
            if (image == null)
                throw new COMException("PasteSpecial method of Worksheet class failed", unchecked((int)0x800A03EC));
            var ms = new MemoryStream();
            image.Save(ms, ImageFormat.Png);
            ms.Position = 0;
            Sheet.AddPicture(ms).MoveTo(Selection);
        }
    }

    public class Range
    {
        private readonly Worksheet sheet;
        internal readonly IXLRange Area;

        internal Range(Worksheet sheet, IXLRange area)
        {
            this.sheet = sheet;
            Area = area;
        }

        /// <summary>The cell at (row, column), counted from this range's first cell.</summary>
        public Range this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                IXLCell first = Area.FirstCell();
                int row = first.Address.RowNumber + Convert.ToInt32(RowIndex) - 1;
                // With only a RowIndex, the stub takes column 1, unlike Excel, which counts across
                // each row and then down (item 5 of A1:C3 is B2).
                int col = first.Address.ColumnNumber + Convert.ToInt32(ColumnIndex ?? 1) - 1;
                return new Range(sheet, sheet.Sheet.Range(row, col, row, col));
            }
        }

        public Range Resize(object RowSize = null, object ColumnSize = null)
        {
            IXLCell first = Area.FirstCell();
            int rows = RowSize == null ? Area.RowCount() : Convert.ToInt32(RowSize);
            int cols = ColumnSize == null ? Area.ColumnCount() : Convert.ToInt32(ColumnSize);
            return new Range(sheet, sheet.Sheet.Range(first.Address.RowNumber, first.Address.ColumnNumber,
                first.Address.RowNumber + rows - 1, first.Address.ColumnNumber + cols - 1));
        }

        /// <summary>The first cell's value; setting a 2-D array fills the range from it, any other value fills every cell.</summary>
        public object Value
        {
            get
            {
                // A range of several cells still gives only its first cell's value, unlike Excel,
                // which gives a 2-D array.
                XLCellValue v = Area.FirstCell().Value;
                if (v.IsBlank) return null;
                if (v.IsNumber) return v.GetNumber();
                if (v.IsBoolean) return v.GetBoolean();
                if (v.IsDateTime) return v.GetDateTime();
                return v.ToString();
            }
            set
            {
                if (value is Array array && array.Rank == 2)
                {
                    int r0 = array.GetLowerBound(0), c0 = array.GetLowerBound(1);
                    // Cells past the array's bounds keep their contents, unlike Excel, which fills
                    // them with #N/A.
                    for (int r = 0; r < Area.RowCount() && r0 + r <= array.GetUpperBound(0); r++)
                        for (int c = 0; c < Area.ColumnCount() && c0 + c <= array.GetUpperBound(1); c++)
                            Area.Cell(r + 1, c + 1).Value = XLCellValue.FromObject(array.GetValue(r0 + r, c0 + c));
                }
                else
                    foreach (IXLCell cell in Area.Cells()) cell.Value = XLCellValue.FromObject(value);
            }
        }

        public Font Font => new Font(Area.Style.Font);
        public Interior Interior => new Interior(Area.Style.Fill);

        public object VerticalAlignment
        {
            get => Area.Style.Alignment.Vertical;
            set
            {
                switch ((XlVAlign)value)
                {
                    case XlVAlign.xlVAlignTop: Area.Style.Alignment.Vertical = XLAlignmentVerticalValues.Top; break;
                    case XlVAlign.xlVAlignCenter: Area.Style.Alignment.Vertical = XLAlignmentVerticalValues.Center; break;
                    case XlVAlign.xlVAlignJustify: Area.Style.Alignment.Vertical = XLAlignmentVerticalValues.Justify; break;
                    case XlVAlign.xlVAlignDistributed: Area.Style.Alignment.Vertical = XLAlignmentVerticalValues.Distributed; break;
                    default: Area.Style.Alignment.Vertical = XLAlignmentVerticalValues.Bottom; break;
                }
            }
        }

        public object WrapText
        {
            get => Area.Style.Alignment.WrapText;
            set => Area.Style.Alignment.WrapText = Convert.ToBoolean(value);
        }

        /// <summary>The range's columns (AutoFit works on whole columns).</summary>
        public Range EntireColumn => this;

        /// <summary>Fits the widths of the range's columns to their contents.</summary>
        public object AutoFit()
        {
            sheet.Sheet.Columns(Area.FirstColumn().ColumnNumber(), Area.LastColumn().ColumnNumber()).AdjustToContents();
            return true;
        }

        /// <summary>Selects the range's first cell, where a paste lands.</summary>
        public object Select()
        {
            sheet.Selection = Area.FirstCell();
            return true;
        }

        internal static XLColor ToColor(object value) =>
            value is Color c ? XLColor.FromColor(c) : XLColor.FromArgb(Convert.ToInt32(value) & 0xFF, (Convert.ToInt32(value) >> 8) & 0xFF, (Convert.ToInt32(value) >> 16) & 0xFF);
    }

    public class Font
    {
        private readonly IXLFont font;

        internal Font(IXLFont font) { this.font = font; }

        public object Bold { get => font.Bold; set => font.Bold = Convert.ToBoolean(value); }
        public object Italic { get => font.Italic; set => font.Italic = Convert.ToBoolean(value); }
        public object Size { get => font.FontSize; set => font.FontSize = Convert.ToDouble(value); }
        /// <summary>
        /// The getter gives a ClosedXML colour, unlike Excel, which gives a number.
        /// </summary>
        public object Color { get => font.FontColor.Color; set => font.FontColor = Range.ToColor(value); }
    }

    public class Interior
    {
        private readonly IXLFill fill;

        internal Interior(IXLFill fill) { this.fill = fill; }

        public object Color { get => fill.BackgroundColor.Color; set => fill.BackgroundColor = Range.ToColor(value); }
    }

    public class ListObjects
    {
        private readonly Worksheet sheet;
        private readonly List<ListObject> items = new List<ListObject>();

        internal ListObjects(Worksheet sheet) { this.sheet = sheet; }

        public ListObject this[object Index] =>
            Index is string name ? items.First(l => string.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase)) : items[Convert.ToInt32(Index) - 1];

        /// <summary>Formats a range as a table; with xlYes its first row is the header row.</summary>
        public ListObject Add(XlListObjectSourceType SourceType = XlListObjectSourceType.xlSrcRange, object Source = null, object LinkSource = null,
            XlYesNoGuess XlListObjectHasHeaders = XlYesNoGuess.xlGuess, object Destination = null, object TableStyleName = null)
        {
            if (SourceType != XlListObjectSourceType.xlSrcRange || !(Source is Range range))
                throw new COMException("Add method of ListObjects class failed", unchecked((int)0x800A03EC));
            IXLTable table = range.Area.CreateTable("Table" + (items.Count + 1));
            // xlGuess counts as a header row, unlike Excel, which guesses from the cells.
            table.ShowHeaderRow = XlListObjectHasHeaders != XlYesNoGuess.xlNo;
            var item = new ListObject(table);
            items.Add(item);
            return item;
        }
    }

    public class ListObject
    {
        private readonly IXLTable table;

        internal ListObject(IXLTable table) { this.table = table; }

        public string Name { get => table.Name; set => table.Name = value; }

        public object TableStyle
        {
            get => table.Theme.Name;
            set => table.Theme = XLTableTheme.FromName(Convert.ToString(value));
        }
    }
}
