// Part of the PDF engine stand-in: writes plain text lines as a PDF in the standard Helvetica font, one A4 page per
// 60 lines. The report stand-ins use it to write what they were given, so a print can be seen.
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace PdfEngine
{
    public static class TextPdf
    {
        public const int LinesPerPage = 60;

        public static void Write(string fileName, IList<string> lines)
        {
            var pages = new List<string>();
            for (int start = 0; start < lines.Count || pages.Count == 0; start += LinesPerPage)
            {
                var sb = new StringBuilder("BT /F1 10 Tf 40 800 Td 13 TL\n");
                for (int k = start; k < lines.Count && k < start + LinesPerPage; k++) sb.Append('(').Append(Escape(lines[k])).Append(") '\n");
                sb.Append("ET\n");
                pages.Add(sb.ToString());
            }
            var objects = new List<string>
            {
                "<< /Type /Catalog /Pages 2 0 R >>",
                null,
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"
            };
            var kids = new StringBuilder();
            foreach (var content in pages)
            {
                int contentObj = objects.Count + 1;
                objects.Add("<< /Length " + Encoding.GetEncoding(1252).GetByteCount(content) + " >>\nstream\n" + content + "endstream");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + contentObj + " 0 R >>");
                kids.Append(objects.Count).Append(" 0 R ");
            }
            objects[1] = "<< /Type /Pages /Kids [" + kids + "] /Count " + pages.Count + " >>";

            var enc = Encoding.GetEncoding(1252);
            using (var fs = new FileStream(fileName, FileMode.Create))
            {
                var offsets = new List<long>();
                void Put(string s) { var b = enc.GetBytes(s); fs.Write(b, 0, b.Length); }
                Put("%PDF-1.4\n");
                for (int i = 0; i < objects.Count; i++) { offsets.Add(fs.Position); Put((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n"); }
                long xref = fs.Position;
                Put("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
                foreach (var o in offsets) Put(o.ToString("D10", CultureInfo.InvariantCulture) + " 00000 n \n");
                Put("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            }
        }

        private static string Escape(string s)
        {
            return (s ?? "").Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)").Replace("\r", " ").Replace("\n", " ");
        }
    }
}
