// Stand-in for the Crystal Reports runtime, which is a report renderer that can't be had here.
// It keeps the report path, the data source and the parameters it is given, and prints or
// exports them as plain text, so the program's print code runs and its data can be read back.
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Shared
{
    public enum ExportFormatType { NoFormat, CrystalReport, RichText, WordForWindows, Excel, PortableDocFormat, HTML32, HTML40, ExcelRecord, Text }

    public enum RoundingFormat { NoRounding, RoundToMillion, RoundToHundredThousand, RoundToTenThousand, RoundToThousand, RoundToHundred, RoundToTen, RoundToUnit, RoundToTenth, RoundToHundredth, RoundToThousandth, RoundToTenThousandth, RoundToHundredThousandth, RoundToMillionth }
}

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument
    {
        public string FileName { get; private set; }
        public object DataSource { get; private set; }

        /// <summary>What was printed, one text per copy: for the callers' checks.</summary>
        public static List<string> PrintedTexts { get; } = new List<string>();

        public void Load(string filename)
        {
            FileName = filename;
        }

        public void SetDataSource(object dataSource)
        {
            DataSource = dataSource;
        }

        public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
            string text = ToText();
            for (int i = 0; i < nCopies; i++)
                PrintedTexts.Add(text);
        }

        public Stream ExportToStream(ExportFormatType formatType)
        {
            return new MemoryStream(Encoding.UTF8.GetBytes(ToText()));
        }

        /// <summary>The report file's name, then each table of the data with its rows.</summary>
        public string ToText()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(Path.GetFileName(FileName ?? string.Empty));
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
}
