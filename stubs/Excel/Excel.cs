// Stand-in for Excel, a host program driven through COM automation, and for the xlsgen engine that
// reads workbooks without Excel; neither can be had here. A workbook is read as plain text (one line
// per row, cells separated by tabs, one sheet named after the file). The stand-in keeps what it is
// given (macro runs, cells written, print-outs with printer and copies) so it can be read back, and
// exports a workbook as its plain text.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlFixedFormatType { xlTypePDF, xlTypeXPS }

    public enum XlFixedFormatQuality { xlQualityStandard, xlQualityMinimum }

    public enum XlSheetVisibility { xlSheetHidden = 0, xlSheetVeryHidden = 2, xlSheetVisible = -1 }

    public class Application
    {
        public Application() { Workbooks = new Workbooks(this); }

        public bool Visible { get; set; }
        public Workbooks Workbooks { get; private set; }
        /// <summary>
        /// Here this is the workbook opened last, or null when none is open; in Excel it is the
        /// workbook in the active window.
        /// </summary>
        public Workbook ActiveWorkbook { get { return Workbooks.Count > 0 ? Workbooks.Item(Workbooks.Count) : null; } }
        public Sheets Sheets { get { return ActiveWorkbook.Sheets; } }

        /// <summary>Runs a workbook macro: kept on the active workbook as "Name(arg, ...)".</summary>
        public object Run(object Macro, object Arg1 = null, object Arg2 = null, object Arg3 = null)
        {
            object[] args = new[] { Arg1, Arg2, Arg3 }.Where(a => a != null).ToArray();
            ActiveWorkbook.MacroRuns.Add(Macro + "(" + string.Join(", ", args) + ")");
            return null;
        }

        public void Quit() { Workbooks.Clear(); }
    }

    public class Workbooks : IEnumerable
    {
        private readonly Application m_app;
        private readonly List<Workbook> m_books = new List<Workbook>();

        /// <summary>Every workbook opened in this process, for the callers' checks.</summary>
        public static List<Workbook> Opened { get; } = new List<Workbook>();

        internal Workbooks(Application app) { m_app = app; }

        public int Count { get { return m_books.Count; } }

        /// <summary>
        /// Only a number works here, and a workbook name throws FormatException; Excel also takes a
        /// name.
        /// </summary>
        public Workbook Item(object Index) { return m_books[Convert.ToInt32(Index) - 1]; }

        public Workbook Open(string Filename)
        {
            Workbook book = new Workbook(m_app, Filename);
            m_books.Add(book);
            lock (Opened) Opened.Add(book);
            return book;
        }

        internal void Clear() { m_books.Clear(); }

        internal void Remove(Workbook book) { m_books.Remove(book); }

        public IEnumerator GetEnumerator() { return m_books.GetEnumerator(); }
    }

    /// <summary>One print-out: the printer and the number of copies.</summary>
    public class PrintOut
    {
        public string Printer;
        public int Copies;
    }

    public class Workbook
    {
        internal Workbook(Application app, string filename)
        {
            Application = app;
            FullName = filename;
            Sheets = new Sheets();
            Worksheet sheet = (Worksheet)Sheets.Add();
            sheet.Name = Path.GetFileNameWithoutExtension(filename);
            string[] lines = File.ReadAllLines(filename);
            for (int r = 0; r < lines.Length; r++)
            {
                string[] cells = lines[r].Split('\t');
                for (int c = 0; c < cells.Length; c++)
                    if (cells[c].Length > 0) sheet.Cells[r + 1, c + 1] = cells[c];
            }
        }

        public Application Application { get; private set; }
        public string FullName { get; private set; }
        public Sheets Sheets { get; private set; }
        public List<string> MacroRuns { get; } = new List<string>();
        public List<PrintOut> PrintOuts { get; } = new List<PrintOut>();

        /// <summary>
        /// SaveChanges is ignored and nothing is saved here, unlike Excel.
        /// </summary>
        public void Close(object SaveChanges = null) { if (Application != null) Application.Workbooks.Remove(this); }

        /// <summary>
        /// This stub only records the printer and copies, and prints nothing; From, To and Preview
        /// are ignored.
        /// </summary>
        public void PrintOut(object From = null, object To = null, object Copies = null, object Preview = null, object ActivePrinter = null)
        {
            PrintOuts.Add(new PrintOut { Printer = Convert.ToString(ActivePrinter), Copies = Copies == null ? 1 : Convert.ToInt32(Copies) });
        }

        /// <summary>
        /// This stub writes the workbook's plain text in UTF-8 whatever Type is given; Excel writes
        /// a PDF or XPS file.
        /// </summary>
        public void ExportAsFixedFormat(XlFixedFormatType Type, object Filename = null, object Quality = null, object IncludeDocProperties = null,
            object IgnorePrintAreas = null, object From = null, object To = null, object OpenAfterPublish = null)
        {
            File.WriteAllText(Convert.ToString(Filename), ToText(), Encoding.UTF8);
        }

        /// <summary>The workbook's file name, then each sheet's cells, a line per row.</summary>
        public string ToText()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(Path.GetFileName(FullName));
            foreach (Worksheet sheet in Sheets)
            {
                sb.AppendLine("[" + sheet.Name + "]");
                sb.Append(sheet.Cells.ToText());
            }
            return sb.ToString();
        }
    }

    public class Sheets : IEnumerable
    {
        private readonly List<Worksheet> m_sheets = new List<Worksheet>();

        public int Count { get { return m_sheets.Count; } }

        public object Add()
        {
            Worksheet sheet = new Worksheet { Name = "Sheet" + (m_sheets.Count + 1) };
            m_sheets.Add(sheet);
            return sheet;
        }

        public Worksheet this[int index] { get { return m_sheets[index - 1]; } }

        public IEnumerator GetEnumerator() { return m_sheets.GetEnumerator(); }
    }

    public class Worksheet
    {
        public string Name { get; set; }
        public Range Cells { get; } = new Range();
        public XlSheetVisibility Visible { get; set; } = XlSheetVisibility.xlSheetVisible;
    }

    /// <summary>A sheet's cells by row and column, both from 1.</summary>
    public class Range
    {
        private readonly SortedDictionary<int, SortedDictionary<int, object>> m_rows = new SortedDictionary<int, SortedDictionary<int, object>>();

        /// <summary>
        /// This stub gets and sets the cell's value itself, where Excel's Cells[row, column] gives
        /// a Range.
        /// </summary>
        public object this[object RowIndex, object ColumnIndex]
        {
            get
            {
                SortedDictionary<int, object> row;
                object value;
                return m_rows.TryGetValue(Convert.ToInt32(RowIndex), out row) && row.TryGetValue(Convert.ToInt32(ColumnIndex), out value) ? value : null;
            }
            set
            {
                int r = Convert.ToInt32(RowIndex);
                if (!m_rows.ContainsKey(r)) m_rows[r] = new SortedDictionary<int, object>();
                m_rows[r][Convert.ToInt32(ColumnIndex)] = value;
            }
        }

        internal string ToText()
        {
            StringBuilder sb = new StringBuilder();
            foreach (var row in m_rows)
            {
                int last = row.Value.Keys.Max();
                sb.AppendLine(string.Join("\t", Enumerable.Range(1, last).Select(c => Convert.ToString(this[row.Key, c]))));
            }
            return sb.ToString();
        }
    }
}

namespace xlsgen
{
    public enum enumExcelTargetVersion { xlsOffice97_2000 = 0 }

    public interface IXlsWorksheet
    {
        string Name { get; }
        [System.Runtime.CompilerServices.IndexerName("Label")]
        string this[int row, int col] { get; }
    }

    public interface IXlsWorkbook
    {
        int WorksheetCount { get; }
        [System.Runtime.CompilerServices.IndexerName("WorksheetByIndex")]
        IXlsWorksheet this[int index] { get; }
        void Close();
    }

    public class CoXlsEngine
    {
        /// <summary>Reads the workbook file as the Excel stand-in does.</summary>
        public IXlsWorkbook OpenInMemory(string filename, object buffer, enumExcelTargetVersion version)
        {
            return new XlsWorkbook(new Microsoft.Office.Interop.Excel.Workbook(null, filename));
        }

        private class XlsWorkbook : IXlsWorkbook
        {
            private readonly Microsoft.Office.Interop.Excel.Workbook m_book;
            public XlsWorkbook(Microsoft.Office.Interop.Excel.Workbook book) { m_book = book; }
            public int WorksheetCount { get { return m_book.Sheets.Count; } }
            public IXlsWorksheet this[int index] { get { return new XlsWorksheet(m_book.Sheets[index]); } }
            public void Close() { }
        }

        private class XlsWorksheet : IXlsWorksheet
        {
            private readonly Microsoft.Office.Interop.Excel.Worksheet m_sheet;
            public XlsWorksheet(Microsoft.Office.Interop.Excel.Worksheet sheet) { m_sheet = sheet; }
            public string Name { get { return m_sheet.Name; } }
            public string this[int row, int col] { get { return Convert.ToString(m_sheet.Cells[row, col]); } }
        }
    }
}
