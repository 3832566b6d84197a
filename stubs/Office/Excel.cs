// Stand-in for Microsoft.Office.Interop.Excel: a workbook of named sheets of cells, with the
// members the add-ins call. It keeps the cells in memory; the host program shows them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlSheetVisibility { xlSheetVisible = -1, xlSheetHidden = 0, xlSheetVeryHidden = 2 }
    public enum XlReferenceStyle { xlA1 = 1, xlR1C1 = -4150 }

    public delegate void AppEvents_WindowActivateEventHandler(Workbook Wb, Window Wn);
    public delegate void AppEvents_SheetSelectionChangeEventHandler(object Sh, Range Target);

    public class Window { }

    /// <summary>Holds the Application property that Excel's application object has on itself.</summary>
    public abstract class _Application
    {
        public Application Application => (Application)this;
    }

    public class Application : _Application
    {
        Range selection;

        public Application()
        {
            ActiveWorkbook = new Workbook(this);
            PageUnitText.Install();
            PreviewController.Install();
            ImageRotation.Install();
            WebAddress.Install();
        }

        public event AppEvents_WindowActivateEventHandler WindowActivate;
        public event AppEvents_SheetSelectionChangeEventHandler SheetSelectionChange;

        public Workbook ActiveWorkbook { get; }
        public Sheets Worksheets => ActiveWorkbook.Worksheets;
        public Worksheet ActiveSheet => ActiveWorkbook.ActiveSheet;
        public Range Cells => ActiveSheet.Cells;
        public object Selection => selection;
        public Range ActiveCell => selection == null ? ActiveSheet.Cells[1, 1] as Range : selection.TopLeft;

        internal void Select(Range range)
        {
            selection = range;
            SheetSelectionChange?.Invoke(range.Worksheet, range);
        }

        /// <summary>The host calls this when its window becomes active.</summary>
        public void OnWindowActivate() => WindowActivate?.Invoke(ActiveWorkbook, new Window());
    }

    public class Workbook
    {
        internal Workbook(Application app)
        {
            Application = app;
            Worksheets = new Sheets(this);
            ActiveSheet = Worksheets.Add();
        }

        public Application Application { get; }
        public Sheets Worksheets { get; }
        public Worksheet ActiveSheet { get; internal set; }
        public DocumentProperties CustomDocumentProperties { get; } = new DocumentProperties();
    }

    public class Sheets : IEnumerable
    {
        readonly Workbook book;
        readonly List<Worksheet> list = new List<Worksheet>();
        internal Sheets(Workbook book) { this.book = book; }

        /// <summary>A sheet by its name or its 1-based position.</summary>
        public Worksheet this[object index]
        {
            get
            {
                var sheet = index is string name ? list.FirstOrDefault(s => s.Name == name)
                    : Convert.ToInt32(index) >= 1 && Convert.ToInt32(index) <= list.Count ? list[Convert.ToInt32(index) - 1] : null;
                return sheet ?? throw new ArgumentException("No sheet " + index);
            }
        }

        /// <summary>Adds a sheet before the active one; the active sheet stays active.</summary>
        public Worksheet Add()
        {
            // Excel's Sheets.Add makes the new sheet the active one; this stub leaves ActiveSheet
            // unchanged.
            int n = 1;
            while (list.Any(s => s.Name == "Sheet" + n)) n++;
            var sheet = new Worksheet(book, "Sheet" + n);
            int at = book.ActiveSheet == null ? 0 : list.IndexOf(book.ActiveSheet);
            list.Insert(at, sheet);
            return sheet;
        }

        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
    }

    public class Worksheet
    {
        readonly Dictionary<long, object> cells = new Dictionary<long, object>();
        string name, password;

        internal Worksheet(Workbook book, string name)
        {
            Workbook = book;
            this.name = name;
            Shapes = new Shapes(this);
        }

        public Workbook Workbook { get; }
        public Application Application => Workbook.Application;
        /// <summary>
        /// Any sheet can be hidden here, even the last visible one, which Excel refuses to hide.
        /// </summary>
        public XlSheetVisibility Visible { get; set; } = XlSheetVisibility.xlSheetVisible;
        public bool ProtectContents => password != null;
        public Shapes Shapes { get; }
        public Range Cells => new Range(this, 1, 1, Range.MaxRows, Range.MaxColumns);
        public Range Rows => Cells;

        public string Name
        {
            get => name;
            set
            {
                // The only check here is for an exact, case-sensitive duplicate. Excel treats
                // names that differ only in case as the same, and also rejects certain characters
                // and names longer than 31 characters.
                foreach (Worksheet s in Workbook.Worksheets)
                    if (s != this && s.Name == value) throw new ArgumentException("A sheet named " + value + " exists");
                name = value;
            }
        }

        public void Protect(object Password = null) => password = Password as string ?? "";

        public void Unprotect(object Password = null)
        {
            if (password != null && password != (Password as string ?? "")) throw new UnauthorizedAccessException("The password is wrong");
            password = null;
        }

        internal void CheckWritable()
        {
            // Every cell counts as protected here; Excel's protection blocks only cells whose
            // Locked property is set.
            if (ProtectContents) throw new InvalidOperationException("The sheet is protected");
        }

        static long Key(int row, int col) => (long)row << 16 | (uint)col;

        internal object GetValue(int row, int col) => cells.TryGetValue(Key(row, col), out var v) ? v : null;

        internal void SetValue(int row, int col, object value)
        {
            CheckWritable();
            if (value == null || value as string == "") cells.Remove(Key(row, col));
            else cells[Key(row, col)] = value;
        }

        /// <summary>The highest row that holds a value.</summary>
        public int UsedRows => cells.Count == 0 ? 0 : cells.Keys.Max(k => (int)(k >> 16));
        public int UsedColumns => cells.Count == 0 ? 0 : cells.Keys.Max(k => (int)(k & 0xFFFF));

        /// <summary>
        /// Whole rows are always removed here, even for part of a row, while Excel's Range.Delete
        /// shifts only the range's own cells up or left.
        /// </summary>
        internal void DeleteRows(int first, int last)
        {
            CheckWritable();
            int n = last - first + 1;
            foreach (var k in cells.Keys.ToList())
            {
                int row = (int)(k >> 16), col = (int)(k & 0xFFFF);
                if (row < first) continue;
                var v = cells[k];
                cells.Remove(k);
                if (row > last) cells[Key(row - n, col)] = v;
            }
        }
    }

    public class Range
    {
        internal const int MaxRows = 1048576, MaxColumns = 16384;
        readonly int row1, col1, row2, col2;

        internal Range(Worksheet sheet, int row1, int col1, int row2, int col2)
        {
            Worksheet = sheet;
            this.row1 = row1; this.col1 = col1; this.row2 = row2; this.col2 = col2;
        }

        public Worksheet Worksheet { get; }
        public Application Application => Worksheet.Application;
        internal Range TopLeft => new Range(Worksheet, row1, col1, row1, col1);

        /// <summary>A cell of this range, both indexes 1-based; with the column left out, a whole row.</summary>
        public object this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                int r = row1 + Convert.ToInt32(RowIndex) - 1;
                // Excel's Item with one index counts cells across the range row by row (Cells[5]
                // is E1); here it gives the whole row.
                if (ColumnIndex == null || ColumnIndex == Type.Missing) return new Range(Worksheet, r, 1, r, MaxColumns);
                int c = col1 + Convert.ToInt32(ColumnIndex) - 1;
                return new Range(Worksheet, r, c, r, c);
            }
            set
            {
                var cell = (Range)this[RowIndex, ColumnIndex];
                cell.Value = value is Range other ? other.Value : value;
            }
        }

        public object Value
        {
            // Only the top-left cell is read or written; Excel returns a two-dimensional array for
            // a multi-cell range and fills every cell on assignment.
            get => Worksheet.GetValue(row1, col1);
            set => Worksheet.SetValue(row1, col1, value);
        }

        /// <summary>The whole rows of this range.</summary>
        public Range EntireRow => new Range(Worksheet, row1, 1, row2, MaxColumns);

        /// <summary>Like "$A$2:$C$5", "$B$3", or "$2:$5" for whole rows.</summary>
        public string Address(object RowAbsolute = null, object ColumnAbsolute = null, XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1)
        {
            // RowAbsolute, ColumnAbsolute and ReferenceStyle are ignored, so the address is always
            // absolute A1, where Excel honours all three.
            if (col1 == 1 && col2 == MaxColumns) return "$" + row1 + ":$" + row2;
            string first = "$" + ColumnName(col1) + "$" + row1;
            return row1 == row2 && col1 == col2 ? first : first + ":$" + ColumnName(col2) + "$" + row2;
        }

        public static string ColumnName(int col)
        {
            string s = "";
            for (; col > 0; col = (col - 1) / 26) s = (char)('A' + (col - 1) % 26) + s;
            return s;
        }

        /// <summary>Deletes the range's rows; the rows below move up.</summary>
        public void Delete() => Worksheet.DeleteRows(row1, row2);

        /// <summary>Makes this range the application's selection and raises SheetSelectionChange.</summary>
        public void Select() => Application.Select(this);

        /// <summary>The range from (row1, col1) to (row2, col2) on a sheet, as the host selects it.</summary>
        public static Range Of(Worksheet sheet, int row1, int col1, int row2, int col2)
            => new Range(sheet, Math.Min(row1, row2), Math.Min(col1, col2), Math.Max(row1, row2), Math.Max(col1, col2));
    }

    public class Shapes : IEnumerable
    {
        readonly Worksheet sheet;
        readonly List<Shape> list = new List<Shape>();
        internal Shapes(Worksheet sheet) { this.sheet = sheet; }

        /// <summary>Loads the picture file into a new shape of the sheet.</summary>
        public Shape AddPicture(string Filename, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top, float Width, float Height)
        {
            // LinkToFile, SaveWithDocument and the position and size arguments are ignored here;
            // Excel places and scales the picture by them.
            sheet.CheckWritable();
            Bitmap picture;
            using (var file = new Bitmap(Filename)) picture = new Bitmap(file);
            var shape = new Shape(list, picture) { Name = "Picture " + (list.Count + 1) };
            list.Add(shape);
            return shape;
        }

        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
    }

    public class Shape
    {
        readonly List<Shape> owner;
        internal Shape(List<Shape> owner, Bitmap picture) { this.owner = owner; Picture = picture; }

        public string Name { get; set; }
        internal Bitmap Picture { get; }

        /// <summary>Puts the picture on the clipboard.</summary>
        public void Copy() => PictureClipboard.Copy(Picture);

        public void Delete() => owner.Remove(this);
    }
}
