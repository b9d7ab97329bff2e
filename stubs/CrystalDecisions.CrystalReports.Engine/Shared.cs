// Stand-in for CrystalDecisions.Shared (Crystal Reports): the parameter, export and page types
// that 069_IxtelixReportServerUI (CrRepHelpers, ReportManagerControl) uses. No rendering.
using System;
using System.Collections.Generic;

namespace CrystalDecisions.Shared
{
    // The numbers are the ones ReportManagerControl.CrystalParameterTypes stores in ParCrType.
    public enum ParameterValueKind
    {
        NumberParameter = 0,
        CurrencyParameter = 1,
        BooleanParameter = 2,
        DateParameter = 3,
        StringParameter = 4,
        DateTimeParameter = 5,
        TimeParameter = 6
    }

    // A parameter field of a report with the value last set on it.
    public class ParameterField
    {
        public string Name { get; internal set; }
        public ParameterValueKind ParameterValueType { get; internal set; }
        internal object Value;
    }

    public class ParameterFields : List<ParameterField>
    {
        internal ParameterField Find(string name)
        {
            return Find(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
        }
    }

    public enum ExportFormatType { PortableDocFormat, ExcelRecord, Excel, WordForWindows, CharacterSeparatedValues, Text }

    public enum ExportDestinationType { DiskFile }

    public class DiskFileDestinationOptions
    {
        public string DiskFileName { get; set; }
    }

    public class PdfRtfWordFormatOptions
    {
        public bool UsePageRange { get; set; }
        public int FirstPageNumber { get; set; }
        public int LastPageNumber { get; set; }
    }

    // A CSV export's options: the quote around each value (empty: none) and the file's code page.
    public class CharacterSeparatedValuesFormatOptions
    {
        public string Delimiter { get; set; }
        public int CodePage { get; set; }
    }

    public class ExportOptions
    {
        public ExportDestinationType ExportDestinationType { get; set; }
        public ExportFormatType ExportFormatType { get; set; }
        public object ExportDestinationOptions { get; set; }
        public object ExportFormatOptions { get; set; }
    }

    public class PrintOptions
    {
        public string PrinterName { get; set; }
    }

    public class ReportPageRequestContext
    {
    }

    // Page margins in report units.
    public struct PageMargins
    {
        public int leftMargin { get; set; }
        public int topMargin { get; set; }
        public int rightMargin { get; set; }
        public int bottomMargin { get; set; }
    }
}
