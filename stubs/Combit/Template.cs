// Stand-in part: the project files (.lst) the stand-in reads are plain text templates. Each line prints as it
// stands, {Name} replaced by the variable Name or else by the field Name of the first bound row (the rows come
// as variables, AutoMasterMode AsVariables). A line "[Table] text" prints once a row: [] for each bound row,
// [Name] for each row of the list field Name of the bound rows; there {Name} is the row's field first. Lines
// starting with ';' are comments. Long lines wrap; pages hold PdfEngine.TextPdf.LinesPerPage lines.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;

namespace combit.Reporting
{
    internal static class Template
    {
        /// <summary>Characters a line of the A4 page holds in the 10 pt font of PdfEngine.TextPdf.</summary>
        private const int Width = 80;
        private static readonly Regex Placeholder = new Regex(@"\{([^{}]+)\}");

        public static List<string> Fill(string[] template, VariableCollection variables, object data)
        {
            var vars = new Dictionary<string, string>();
            foreach (var v in variables) vars[v.Key] = v.Value;
            var rows = new List<object>();
            if (data is IEnumerable list && !(data is string)) foreach (var r in list) rows.Add(r);
            else if (data != null) rows.Add(data);
            object master = rows.Count > 0 ? rows[0] : null;

            var lines = new List<string>();
            foreach (var line in template)
            {
                if (line.StartsWith(";")) continue;
                if (line.StartsWith("["))
                {
                    int end = line.IndexOf(']');
                    string table = line.Substring(1, end - 1).Trim();
                    string text = line.Substring(end + 1).TrimStart();
                    foreach (var row in rows)
                    {
                        if (table.Length == 0) { Add(lines, Replace(text, row, vars, true)); continue; }
                        if (Field(row, table) is IEnumerable sub && !(sub is string))
                            foreach (var subRow in sub) Add(lines, Replace(text, subRow, vars, true));
                    }
                    continue;
                }
                Add(lines, Replace(line, master, vars, false));
            }
            return lines;
        }

        /// <summary>A value of several lines prints as several lines; a line wider than the page wraps at a space.</summary>
        private static void Add(List<string> lines, string text)
        {
            foreach (var line in text.Replace("\r\n", "\n").Replace('\r', '\n').Split('\n'))
            {
                string rest = line;
                while (rest.Length > Width)
                {
                    int cut = rest.LastIndexOf(' ', Width);
                    if (cut <= 0) cut = Width;
                    lines.Add(rest.Substring(0, cut));
                    rest = rest.Substring(cut).TrimStart();
                }
                lines.Add(rest);
            }
        }

        /// <summary>The lines page by page.</summary>
        public static List<List<string>> Pages(List<string> lines)
        {
            var pages = new List<List<string>>();
            for (int start = 0; start < lines.Count || pages.Count == 0; start += PdfEngine.TextPdf.LinesPerPage)
                pages.Add(lines.GetRange(start, Math.Min(PdfEngine.TextPdf.LinesPerPage, Math.Max(0, lines.Count - start))));
            return pages;
        }

        private static string Replace(string text, object row, Dictionary<string, string> vars, bool rowFirst)
        {
            return Placeholder.Replace(text, m =>
            {
                string name = m.Groups[1].Value;
                if (!rowFirst && vars.TryGetValue(name, out var v)) return Plain(v);
                object field = Field(row, name);
                if (field != null && !(field is IEnumerable && !(field is string))) return Plain(Convert.ToString(field, CultureInfo.CurrentCulture));
                return vars.TryGetValue(name, out v) ? Plain(v) : "";
            });
        }

        /// <summary>A rich text value prints as its text.</summary>
        private static string Plain(string value)
        {
            if (value == null || !value.StartsWith("{\\rtf")) return value;
            using (var box = new System.Windows.Forms.RichTextBox { Rtf = value }) return box.Text;
        }

        private static object Field(object row, string name)
        {
            if (row == null) return null;
            var p = row.GetType().GetProperty(name);
            if (p != null && p.GetIndexParameters().Length == 0) return p.GetValue(row, null);
            return row.GetType().GetField(name)?.GetValue(row);
        }
    }
}
