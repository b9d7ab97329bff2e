// Stand-in for CrystalDecisions.CrystalReports.Engine.ReportDocument (Crystal Reports), a
// renderer: it holds the report file, its data source logon and the parameter values set on it,
// and writes what it is asked to (a PDF file or stream, a print job) as plain lines naming the
// report, its data source and its parameter values. It reads no .rpt layout and renders nothing:
// its parameter fields are the ones that SetParameterValue has named.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : IDisposable
    {
        internal const int LinesPerPage = 50;

        private string _fileName;
        private string _dataSource;

        public ReportDocument()
        {
            FormatEngine = new FormatEngine(this);
        }

        public ParameterFields ParameterFields { get; } = new ParameterFields();
        // The stand-in reads no report layout: a report reads no tables.
        public Database Database { get; } = new Database();
        public PrintOptions PrintOptions { get; } = new PrintOptions();
        public ExportOptions ExportOptions { get; } = new ExportOptions();
        public FormatEngine FormatEngine { get; }

        // The stand-in reads no records: a loaded report counts as having them.
        public bool HasRecords
        {
            get { return _fileName != null; }
        }

        public void Load(string filename)
        {
            if (!File.Exists(filename)) throw new FileNotFoundException("Report file not found.", filename);
            _fileName = Path.GetFullPath(filename);
        }

        public void SetDatabaseLogon(string user, string password, string server, string database)
        {
            _dataSource = string.Format("{0}/{1} ({2})", server, database, user);
        }

        public void SetParameterValue(string name, object val)
        {
            var field = ParameterFields.Find(name);
            if (field == null)
            {
                field = new ParameterField { Name = name, ParameterValueType = KindOf(val) };
                ParameterFields.Add(field);
            }
            field.Value = val;
        }

        // A PDF of the lines; the other formats get the lines as text.
        public void ExportToDisk(ExportFormatType formatType, string fileName)
        {
            if (formatType == ExportFormatType.PortableDocFormat)
                File.WriteAllBytes(fileName, PdfWriter.Write(Lines(), 1, int.MaxValue));
            else
                File.WriteAllLines(fileName, Lines());
        }

        public Stream ExportToStream(ExportFormatType formatType)
        {
            return new MemoryStream(PdfWriter.Write(Lines(), 1, int.MaxValue), false);
        }

        // Writes to the disk file that ExportOptions names: a PDF within the page range it sets,
        // the other formats as text (CSV with the quotes and code page of its CSV options).
        public void Export()
        {
            var destination = ExportOptions.ExportDestinationOptions as DiskFileDestinationOptions;
            if (destination == null || string.IsNullOrEmpty(destination.DiskFileName))
                throw new InvalidOperationException("No export file is set.");
            if (ExportOptions.ExportFormatType != ExportFormatType.PortableDocFormat)
            {
                WriteText(destination.DiskFileName, ExportOptions.ExportFormatOptions as CharacterSeparatedValuesFormatOptions);
                return;
            }
            var range = ExportOptions.ExportFormatOptions as PdfRtfWordFormatOptions;
            bool ranged = range != null && range.UsePageRange;
            File.WriteAllBytes(destination.DiskFileName,
                PdfWriter.Write(Lines(), ranged ? range.FirstPageNumber : 1, ranged ? range.LastPageNumber : int.MaxValue));
        }

        // The lines, with CSV options each between their quotes and in their code page (else UTF-8).
        private void WriteText(string fileName, CharacterSeparatedValuesFormatOptions csv)
        {
            string quote = csv == null ? "" : csv.Delimiter ?? "";
            var encoding = csv == null || csv.CodePage == 0 ? new UTF8Encoding(false) : Encoding.GetEncoding(csv.CodePage);
            File.WriteAllLines(fileName, Lines().Select(line => quote + line + quote), encoding);
        }

        // Prints the lines on the printer of printerSettings, the pages of its range only.
        public void PrintToPrinter(PrinterSettings printerSettings, PageSettings pageSettings, bool collated)
        {
            var lines = Lines();
            int last = PageCount(lines.Count);
            int page = 1;
            if (printerSettings.PrintRange == PrintRange.SomePages)
            {
                page = Math.Max(1, printerSettings.FromPage);
                last = Math.Min(last, printerSettings.ToPage);
            }
            if (page > last) return;
            using (var document = new PrintDocument { PrinterSettings = printerSettings, DefaultPageSettings = pageSettings })
            using (var font = new Font(FontFamily.GenericMonospace, 10f))
            {
                document.DocumentName = Path.GetFileName(_fileName);
                document.PrintPage += (sender, e) =>
                {
                    float y = e.MarginBounds.Top;
                    foreach (var line in lines.Skip((page - 1) * LinesPerPage).Take(LinesPerPage))
                    {
                        e.Graphics.DrawString(line, font, Brushes.Black, e.MarginBounds.Left, y);
                        y += font.GetHeight(e.Graphics);
                    }
                    page++;
                    e.HasMorePages = page <= last;
                };
                document.Print();
            }
        }

        public void Close()
        {
            _fileName = null;
        }

        public void Dispose()
        {
            Close();
        }

        public override string ToString()
        {
            return string.Join(Environment.NewLine, Lines());
        }

        internal static int PageCount(int lineCount)
        {
            return Math.Max(1, (lineCount + LinesPerPage - 1) / LinesPerPage);
        }

        internal List<string> Lines()
        {
            var lines = new List<string> { "Report: " + _fileName };
            if (_dataSource != null) lines.Add("Data source: " + _dataSource);
            foreach (var field in ParameterFields)
                lines.Add(field.Name + " = " + Convert.ToString(field.Value, CultureInfo.CurrentCulture));
            return lines;
        }

        private static ParameterValueKind KindOf(object value)
        {
            switch (Type.GetTypeCode(value == null ? typeof(string) : value.GetType()))
            {
                case TypeCode.Boolean: return ParameterValueKind.BooleanParameter;
                case TypeCode.DateTime: return ParameterValueKind.DateTimeParameter;
                case TypeCode.String: case TypeCode.Char: case TypeCode.Object: return ParameterValueKind.StringParameter;
                default: return ParameterValueKind.NumberParameter;
            }
        }
    }

    public class Database
    {
        public Tables Tables { get; } = new Tables();
    }

    public class Tables : List<Table>
    {
    }

    public class Table
    {
        public string Name { get; internal set; }
    }

    public class FormatEngine
    {
        private readonly ReportDocument _report;

        internal FormatEngine(ReportDocument report)
        {
            _report = report;
        }

        // The number of pages that the report's lines fill.
        public int GetLastPageNumber(ReportPageRequestContext reqContext)
        {
            return ReportDocument.PageCount(_report.Lines().Count);
        }
    }
}
