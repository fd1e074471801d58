// stand-in: the CAD import library's DXF reader (ASCII DXF; the entities the stand-in knows, others skipped).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using CADImport.Literals;

namespace CADImport
{
    internal sealed class DxfReader
    {
        private const int CircleParts = 64;
        private readonly TextReader reader;
        private readonly CADConverter conv;
        private readonly Dictionary<string, string> styles = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<CADInsert, string> insertBlocks = new Dictionary<CADInsert, string>();
        private int code;
        private string value;

        internal DxfReader(TextReader reader, CADConverter conv)
        {
            this.reader = reader;
            this.conv = conv;
        }

        private bool Pair()
        {
            string a = reader.ReadLine(), b = reader.ReadLine();
            if (a == null || b == null) return false;
            if (!int.TryParse(a.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out code))
                throw new InvalidDataException(Messages.NotDxf);
            value = b.Trim();
            return true;
        }

        /// <summary>The pairs of the record begun by the current "0" pair; the next "0" pair is current after.</summary>
        private List<KeyValuePair<int, string>> Record()
        {
            List<KeyValuePair<int, string>> rec = new List<KeyValuePair<int, string>>();
            while (true)
            {
                if (!Pair()) { code = 0; value = "EOF"; break; }
                if (code == 0) break;
                rec.Add(new KeyValuePair<int, string>(code, value));
            }
            return rec;
        }

        internal void Read()
        {
            string section = null;
            CADBlock block = null;
            CADPolyLine poly = null;
            List<DPoint> verts = null;
            List<double> bulges = null;
            if (!Pair()) throw new InvalidDataException(Messages.NotDxf);
            while (true)
            {
                if (code != 0) { if (!Pair()) break; continue; }
                string type = value;
                if (type == "EOF") break;
                List<KeyValuePair<int, string>> rec = Record();
                switch (type)
                {
                    case "SECTION": section = Str(rec, 2, ""); break;
                    case "ENDSEC": section = null; break;
                    case "LAYER":
                        if (section != "TABLES") break;
                        CADLayer layer = conv.Layer(Str(rec, 2, "0"));
                        int color = Int(rec, 62, 7);
                        layer.ColorIndex = Math.Abs(color);
                        layer.Visible = color >= 0;
                        layer.Frozen = (Int(rec, 70, 0) & 1) != 0;
                        break;
                    case "STYLE":
                        if (section == "TABLES") styles[Str(rec, 2, "")] = Str(rec, 3, "");
                        break;
                    case "BLOCK":
                        if (section == "BLOCKS") block = new CADBlock { Name = Str(rec, 2, ""), BasePoint = Pt(rec, 10) };
                        break;
                    case "ENDBLK":
                        if (block != null) conv.Blocks[block.Name] = block;
                        block = null;
                        break;
                    case "VERTEX":
                        if (poly != null && (Int(rec, 70, 0) & 16) == 0)
                        {
                            verts.Add(Pt(rec, 10));
                            bulges.Add(Dbl(rec, 42, 0));
                        }
                        break;
                    case "SEQEND":
                        if (poly != null) Expand(poly, verts, bulges);
                        poly = null;
                        break;
                    default:
                        // Any entity type that Entity does not know, such as SPLINE, HATCH, IMAGE
                        // or DIMENSION, yields null and is dropped here, unlike the library, which
                        // reads splines, hatches and images into its CADSpline, CADHatch and
                        // CADImageEnt entities.
                        if (section != "ENTITIES" && (section != "BLOCKS" || block == null)) break;
                        CADEntity e = Entity(type, rec);
                        if (e == null) break;
                        e.Layer = conv.Layer(Str(rec, 8, "0"));
                        e.ColorIndex = Int(rec, 62, 256);
                        e.Visibility = Int(rec, 60, 0) == 0;
                        (block != null ? block.Entities : conv.Entities).Add(e);
                        if (type == "POLYLINE")
                        {
                            poly = (CADPolyLine)e;
                            verts = new List<DPoint>();
                            bulges = new List<double>();
                        }
                        break;
                }
            }
            foreach (KeyValuePair<CADInsert, string> ib in insertBlocks)
            {
                CADBlock b;
                if (conv.Blocks.TryGetValue(ib.Value, out b)) ib.Key.Block = b;
            }
        }

        private CADEntity Entity(string type, List<KeyValuePair<int, string>> rec)
        {
            switch (type)
            {
                case "LINE":
                    return new CADLine { Point = Pt(rec, 10), Point1 = Pt(rec, 11) };
                case "SOLID":
                    return new CADSolid { Point = Pt(rec, 10), Point1 = Pt(rec, 11), Point2 = Pt(rec, 12), Point3 = Pt(rec, 13) };
                case "CIRCLE":
                    {
                        CADCircle c = new CADCircle { Point = Pt(rec, 10), Radius = Dbl(rec, 40, 0) };
                        ArcPoints(c.PolyPoints, c.Point, c.Radius, 0, 360);
                        return c;
                    }
                case "ARC":
                    {
                        CADArc a = new CADArc { Point = Pt(rec, 10), Radius = Dbl(rec, 40, 0) };
                        double start = Dbl(rec, 50, 0), end = Dbl(rec, 51, 360);
                        while (end <= start) end += 360;
                        ArcPoints(a.PolyPoints, a.Point, a.Radius, start, end);
                        a.StartPoint = a.PolyPoints[0];
                        a.EndPoint = a.PolyPoints[a.PolyPoints.Count - 1];
                        return a;
                    }
                case "ELLIPSE":
                    {
                        DPoint c = Pt(rec, 10), major = Pt(rec, 11);
                        double ratio = Dbl(rec, 40, 1), t0 = Dbl(rec, 41, 0), t1 = Dbl(rec, 42, 2 * Math.PI);
                        while (t1 <= t0) t1 += 2 * Math.PI;
                        CADEllipse el = new CADEllipse { Point = c, Radius = Math.Sqrt(major.X * major.X + major.Y * major.Y + major.Z * major.Z) };
                        int n = Math.Max(2, (int)Math.Ceiling((t1 - t0) / (2 * Math.PI) * CircleParts));
                        for (int i = 0; i <= n; i++)
                        {
                            double t = t0 + (t1 - t0) * i / n, cos = Math.Cos(t), sin = Math.Sin(t) * ratio;
                            el.PolyPoints.Add(new DPoint(c.X + major.X * cos - major.Y * sin, c.Y + major.Y * cos + major.X * sin, c.Z + major.Z * cos));
                        }
                        return el;
                    }
                case "LWPOLYLINE":
                    {
                        int flags = Int(rec, 70, 0);
                        CADPolyLine p = new CADPolyLine { IsMeshMClosed = (flags & 1) != 0 };
                        double z = Dbl(rec, 38, 0);
                        List<DPoint> verts = new List<DPoint>();
                        List<double> bulges = new List<double>();
                        foreach (KeyValuePair<int, string> kv in rec)
                        {
                            if (kv.Key == 10) { verts.Add(new DPoint(Num(kv.Value), 0, z)); bulges.Add(0); }
                            else if (kv.Key == 20 && verts.Count > 0) { DPoint v = verts[verts.Count - 1]; v.Y = Num(kv.Value); verts[verts.Count - 1] = v; }
                            else if (kv.Key == 42 && bulges.Count > 0) bulges[bulges.Count - 1] = Num(kv.Value);
                        }
                        Expand(p, verts, bulges);
                        return p;
                    }
                case "POLYLINE":
                    {
                        int flags = Int(rec, 70, 0);
                        // Polyface and polygon mesh POLYLINEs (flags 64 and 16) give no entity,
                        // and their VERTEX records are skipped because poly stays null; the
                        // library reads such meshes.
                        if ((flags & (16 | 64)) != 0) return null;
                        return new CADPolyLine
                        {
                            type = (flags & 8) != 0 ? EntityType.ENTTYPE_3DPOLYLINE : EntityType.ENTTYPE_POLYLINE,
                            IsMeshMClosed = (flags & 1) != 0,
                            IsMeshNClosed = (flags & 32) != 0
                        };
                    }
                case "TEXT":
                case "MTEXT":
                    return Text(type == "MTEXT", rec);
                case "INSERT":
                    {
                        CADInsert ins = new CADInsert { Point = Pt(rec, 10), ScaleX = Dbl(rec, 41, 1), ScaleY = Dbl(rec, 42, 1), ScaleZ = Dbl(rec, 43, 1), Angle = Dbl(rec, 50, 0) };
                        insertBlocks[ins] = Str(rec, 2, "");
                        return ins;
                    }
            }
            return null;
        }

        private CADText Text(bool multiLine, List<KeyValuePair<int, string>> rec)
        {
            CADText t = new CADText { multiLine = multiLine, StartPoint = Pt(rec, 10), Height = Dbl(rec, 40, 1), Rotation = Dbl(rec, 50, 0) };
            string text = "";
            foreach (KeyValuePair<int, string> kv in rec) if (kv.Key == 3) text += kv.Value;
            // Only the "\P" paragraph code becomes a line break; every other MTEXT formatting code
            // stays in the string as literal characters, unlike the library, which interprets
            // those codes.
            t.Text = multiLine ? (text + Str(rec, 1, "")).Replace("\\P", "\n") : Str(rec, 1, "");
            if (multiLine && Has(rec, 11)) t.Rotation = Math.Atan2(Dbl(rec, 21, 0), Dbl(rec, 11, 1)) * 180 / Math.PI;
            string font;
            // Only a style whose font file ends in ".ttf" sets the font name, so a style that uses
            // an SHX shape font falls back to Arial and is measured and drawn with GDI+; the
            // library draws SHX fonts with their own shapes.
            if (styles.TryGetValue(Str(rec, 7, "STANDARD"), out font) && font.EndsWith(".ttf", StringComparison.OrdinalIgnoreCase))
                t.FontName = Path.GetFileNameWithoutExtension(font);
            string[] lines = t.Text.Split('\n');
            double width = 0;
            foreach (string line in lines) width = Math.Max(width, Measure(line, t.FontName, t.Height));
            double height = t.Height * (lines.Length + (lines.Length - 1) * 0.667);
            double left = t.StartPoint.X, bottom = t.StartPoint.Y;
            if (multiLine)
            {
                int att = Math.Max(1, Math.Min(9, Int(rec, 71, 1))) - 1;
                left -= (att % 3) * width / 2;
                bottom += (att / 3) * height / 2 - height;
            }
            t.Box = new DRect(left, bottom + height, left + width, bottom) { z1 = t.StartPoint.Z, z2 = t.StartPoint.Z };
            return t;
        }

        /// <summary>Width of a text whose capitals are h high.</summary>
        private static double Measure(string text, string fontName, double h)
        {
            try
            {
                using (Bitmap bmp = new Bitmap(1, 1))
                using (Graphics g = Graphics.FromImage(bmp))
                using (Font f = new Font(fontName, 100f, GraphicsUnit.Pixel))
                {
                    return g.MeasureString(text, f, PointF.Empty, StringFormat.GenericTypographic).Width * h / 70.0;
                }
            }
            catch
            {
                return text.Length * h * 0.7;
            }
        }

        private static void ArcPoints(List<DPoint> points, DPoint c, double r, double startDeg, double endDeg)
        {
            int n = Math.Max(2, (int)Math.Ceiling((endDeg - startDeg) / 360.0 * CircleParts));
            for (int i = 0; i <= n; i++)
            {
                double a = (startDeg + (endDeg - startDeg) * i / n) * Math.PI / 180.0;
                points.Add(new DPoint(c.X + r * Math.Cos(a), c.Y + r * Math.Sin(a), c.Z));
            }
        }

        /// <summary>The vertices into PolyPoints, each bulged segment as an arc (bulge = tan of a quarter of its angle).</summary>
        private static void Expand(CADPolyLine p, List<DPoint> verts, List<double> bulges)
        {
            int n = verts.Count;
            for (int i = 0; i < n; i++)
            {
                DPoint a = verts[i];
                p.PolyPoints.Add(a);
                double b = bulges[i];
                if (b == 0 || (i == n - 1 && !p.IsMeshMClosed)) continue;
                DPoint e = verts[(i + 1) % n];
                double dx = e.X - a.X, dy = e.Y - a.Y, len = Math.Sqrt(dx * dx + dy * dy);
                if (len == 0) continue;
                double k = (1 - b * b) / (4 * b);
                DPoint c = new DPoint((a.X + e.X) / 2 - dy * k, (a.Y + e.Y) / 2 + dx * k, a.Z);
                double r = Math.Sqrt((a.X - c.X) * (a.X - c.X) + (a.Y - c.Y) * (a.Y - c.Y));
                double start = Math.Atan2(a.Y - c.Y, a.X - c.X), sweep = 4 * Math.Atan(b);
                int parts = Math.Max(2, (int)Math.Ceiling(Math.Abs(sweep) / (2 * Math.PI) * CircleParts));
                for (int j = 1; j < parts; j++)
                {
                    double t = start + sweep * j / parts;
                    p.PolyPoints.Add(new DPoint(c.X + r * Math.Cos(t), c.Y + r * Math.Sin(t), a.Z));
                }
            }
        }

        private static bool Has(List<KeyValuePair<int, string>> rec, int code)
        {
            foreach (KeyValuePair<int, string> kv in rec) if (kv.Key == code) return true;
            return false;
        }

        private static string Str(List<KeyValuePair<int, string>> rec, int code, string dflt)
        {
            foreach (KeyValuePair<int, string> kv in rec) if (kv.Key == code) return kv.Value;
            return dflt;
        }

        private static double Dbl(List<KeyValuePair<int, string>> rec, int code, double dflt)
        {
            foreach (KeyValuePair<int, string> kv in rec) if (kv.Key == code) return Num(kv.Value);
            return dflt;
        }

        private static int Int(List<KeyValuePair<int, string>> rec, int code, int dflt)
        {
            foreach (KeyValuePair<int, string> kv in rec) if (kv.Key == code) return (int)Num(kv.Value);
            return dflt;
        }

        private static double Num(string s)
        {
            return double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        private static DPoint Pt(List<KeyValuePair<int, string>> rec, int code)
        {
            return new DPoint(Dbl(rec, code, 0), Dbl(rec, code + 10, 0), Dbl(rec, code + 20, 0));
        }
    }
}
