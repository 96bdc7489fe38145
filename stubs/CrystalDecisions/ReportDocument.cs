// Stand-in for the Crystal Reports runtime, which is a report renderer that can't be had here.
// It keeps the report path, the data source and the parameters it is given, and prints (on the
// printer, as lines of text) or exports them as plain text, so the program's print code runs and
// its data can be read back.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Shared
{
    public enum ExportFormatType { NoFormat, CrystalReport, RichText, WordForWindows, Excel, PortableDocFormat, HTML32, HTML40, ExcelRecord, Text }

    public enum RoundingFormat { NoRounding, RoundToMillion, RoundToHundredThousand, RoundToTenThousand, RoundToThousand, RoundToHundred, RoundToTen, RoundToUnit, RoundToTenth, RoundToHundredth, RoundToThousandth, RoundToTenThousandth, RoundToHundredThousandth, RoundToMillionth }

    public class ParameterFields : List<ParameterField> { }

    public class ParameterField
    {
        public string Name { get; set; }
    }
}

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportObject
    {
        public string Name { get; set; }
    }

    public class TextObject : ReportObject
    {
        public string Text { get; set; }
    }

    public class CommonFieldFormat
    {
        public bool EnableUseSystemDefaults { get; set; } = true;
    }

    public class NumericFieldFormat
    {
        public int DecimalPlaces { get; set; } = 2;
        public RoundingFormat RoundingFormat { get; set; } = RoundingFormat.RoundToHundredth;
    }

    public class FieldFormat
    {
        public CommonFieldFormat CommonFormat { get; } = new CommonFieldFormat();
        public NumericFieldFormat NumericFormat { get; } = new NumericFieldFormat();
    }

    /// <summary>A field of the report, with the format its numbers are shown in.</summary>
    public class FieldObject : ReportObject
    {
        public FieldFormat FieldFormat { get; } = new FieldFormat();
    }

    public class ReportObjects : List<ReportObject> { }

    public class Section
    {
        public string Name { get; set; }
        public ReportObjects ReportObjects { get; } = new ReportObjects();
    }

    public class Sections : List<Section> { }

    public class ReportDefinition
    {
        public ReportObjects ReportObjects { get; } = new ReportObjects();
        public Sections Sections { get; } = new Sections();
    }

    public class PrintOptions
    {
        public string PrinterName { get; set; } = string.Empty;
    }

    public class SummaryInfo
    {
        public string ReportTitle { get; set; } = string.Empty;
        public string ReportSubject { get; set; } = string.Empty;
        public string ReportComments { get; set; } = string.Empty;
        public string ReportAuthor { get; set; } = string.Empty;
        public string KeywordsInReport { get; set; } = string.Empty;
    }

    /// <summary>One printed copy: the printer it went to and the report's text.</summary>
    public class PrintJob
    {
        public string PrinterName;
        public string Text;
    }

    public class ReportDocument : IDisposable
    {
        public string FileName { get; private set; }
        public object DataSource { get; private set; }
        public ParameterFields ParameterFields { get; } = new ParameterFields();
        public ReportDefinition ReportDefinition { get; } = new ReportDefinition();
        public PrintOptions PrintOptions { get; } = new PrintOptions();
        public SummaryInfo SummaryInfo { get; } = new SummaryInfo();

        /// <summary>What was printed, one job per copy: for the callers' checks.</summary>
        public static List<PrintJob> Printed { get; } = new List<PrintJob>();

        public void Load(string filename)
        {
            if (!File.Exists(filename)) throw new FileNotFoundException("Load report failed.", filename);
            FileName = filename;
        }

        public void SetDataSource(object dataSource)
        {
            DataSource = dataSource;
        }

        /// <summary>Prints the report's text on the printer of PrintOptions (the default one when it names none).</summary>
        public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
            string text = ToText();
            lock (Printed)
                for (int i = 0; i < nCopies; i++)
                    Printed.Add(new PrintJob { PrinterName = PrintOptions.PrinterName, Text = text });
            using (PrintDocument document = new PrintDocument())
            using (Font font = new Font(FontFamily.GenericMonospace, 9))
            {
                if (!string.IsNullOrEmpty(PrintOptions.PrinterName)) document.PrinterSettings.PrinterName = PrintOptions.PrinterName;
                document.PrinterSettings.Copies = (short)nCopies;
                document.PrinterSettings.Collate = collated;
                string[] lines = text.Split('\n');
                int next = 0;
                document.PrintPage += (sender, e) =>
                {
                    // A line wider than the page goes on over the next lines, so no field is cut off; in
                    // points, as Mono lays out and draws the wrapped text alike only in that unit.
                    e.Graphics.PageUnit = GraphicsUnit.Point;
                    RectangleF page = new RectangleF(e.MarginBounds.Left * 0.72f, e.MarginBounds.Top * 0.72f, e.MarginBounds.Width * 0.72f, e.MarginBounds.Height * 0.72f);
                    for (float y = page.Top, height; next < lines.Length; y += height, next++)
                    {
                        height = e.Graphics.MeasureString(lines[next].TrimEnd('\r'), font, (int)page.Width).Height;
                        if (y + height > page.Bottom && y > page.Top) break;
                        e.Graphics.DrawString(lines[next].TrimEnd('\r'), font, Brushes.Black, new RectangleF(page.Left, y, page.Width, page.Bottom - y));
                    }
                    e.HasMorePages = next < lines.Length;
                };
                document.Print();
            }
        }

        public Stream ExportToStream(ExportFormatType formatType)
        {
            return new MemoryStream(Encoding.UTF8.GetBytes(ToText()));
        }

        public void Close() { }

        public void Dispose() { }

        /// <summary>The report file's name, its text objects, then each table of the data with its rows.</summary>
        public string ToText()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(Path.GetFileName(FileName ?? string.Empty));
            foreach (ReportObject o in ReportDefinition.ReportObjects)
                if (o is TextObject) sb.AppendLine(((TextObject)o).Text);
            foreach (Section section in ReportDefinition.Sections)
                foreach (ReportObject o in section.ReportObjects)
                    if (o is TextObject) sb.AppendLine(((TextObject)o).Text);
            DataSet ds = DataSource as DataSet;
            List<DataTable> tables = new List<DataTable>();
            if (ds != null) foreach (DataTable t in ds.Tables) tables.Add(t);
            else if (DataSource is DataTable) tables.Add((DataTable)DataSource);
            foreach (DataTable table in tables)
            {
                sb.AppendLine("[" + table.TableName + "]");
                foreach (DataRow row in table.Rows)
                    sb.AppendLine(string.Join("\t", row.ItemArray));
            }
            return sb.ToString();
        }
    }

    /// <summary>A report class of its own (a strongly typed report); it is used as any report document.</summary>
    public class ReportClass : ReportDocument { }
}

namespace CrystalDecisions.Windows.Forms
{
    /// <summary>Shows the report's text in place of the rendered pages.</summary>
    public class CrystalReportViewer : System.Windows.Forms.TextBox
    {
        private object m_reportSource;

        public CrystalReportViewer()
        {
            Multiline = true;
            ReadOnly = true;
            ScrollBars = System.Windows.Forms.ScrollBars.Both;
        }

        public object ReportSource
        {
            get { return m_reportSource; }
            set
            {
                m_reportSource = value;
                CrystalReports.Engine.ReportDocument doc = value as CrystalReports.Engine.ReportDocument;
                Text = doc == null ? string.Empty : doc.ToText().Replace("\n", "\r\n");
            }
        }
    }
}
