// Part of the Crystal Reports stand-in: writes plain text lines as a PDF of Helvetica text, one
// page per ReportDocument.LinesPerPage lines, pages first..last only.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace CrystalDecisions.CrystalReports.Engine
{
    internal static class PdfWriter
    {
        private static readonly Encoding Latin1 = Encoding.GetEncoding(28591);

        internal static byte[] Write(IList<string> lines, int first, int last)
        {
            int pages = ReportDocument.PageCount(lines.Count);
            first = Math.Max(1, first);
            last = Math.Max(first, Math.Min(pages, last));
            var objects = new List<string>
            {
                "<< /Type /Catalog /Pages 2 0 R >>",
                null,
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"
            };
            var kids = new List<string>();
            for (int page = first; page <= last; page++)
            {
                var text = new StringBuilder("BT /F1 11 Tf 14 TL 50 800 Td\n");
                foreach (var line in lines.Skip((page - 1) * ReportDocument.LinesPerPage).Take(ReportDocument.LinesPerPage))
                    text.Append('(').Append(line.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") Tj T*\n");
                text.Append("ET");
                // Every page has a fixed A4 MediaBox of 595 by 842 points and uses 11-point
                // Helvetica, whatever the report's design. Crystal Reports, by contrast, lays out
                // its pages from the report's own paper size and fonts.
                objects.Add(string.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents {0} 0 R >>", objects.Count + 2));
                kids.Add(objects.Count + " 0 R");
                objects.Add(string.Format("<< /Length {0} >>\nstream\n{1}\nendstream", Latin1.GetByteCount(text.ToString()), text));
            }
            objects[1] = string.Format("<< /Type /Pages /Kids [{0}] /Count {1} >>", string.Join(" ", kids), kids.Count);

            using (var stream = new MemoryStream())
            {
                var offsets = new List<long>();
                Action<string> put = s => { var b = Latin1.GetBytes(s); stream.Write(b, 0, b.Length); };
                put("%PDF-1.4\n");
                for (int i = 0; i < objects.Count; i++)
                {
                    offsets.Add(stream.Position);
                    put(string.Format("{0} 0 obj\n{1}\nendobj\n", i + 1, objects[i]));
                }
                long xref = stream.Position;
                put(string.Format("xref\n0 {0}\n0000000000 65535 f \n", objects.Count + 1));
                foreach (var offset in offsets) put(offset.ToString("0000000000") + " 00000 n \n");
                put(string.Format("trailer\n<< /Size {0} /Root 1 0 R >>\nstartxref\n{1}\n%%EOF\n", objects.Count + 1, xref));
                return stream.ToArray();
            }
        }
    }
}
