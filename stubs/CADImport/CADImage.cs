// stand-in: the CAD import library's drawing, its converter and iteration.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using CADImport.Literals;

namespace CADImport
{
    public delegate bool CADEntityProc(CADEntity Entity);

    /// <summary>The state of an iteration: the matrix to the drawing's coordinates, the insert being walked, its turn.</summary>
    public class CADIterate
    {
        public CADMatrix matrix = new CADMatrix();
        public CADInsert insert;
        /// <summary>Degrees.</summary>
        public double angle;
    }

    /// <summary>The entities, blocks and layers of a drawing.</summary>
    public class CADConverter
    {
        internal readonly List<CADEntity> Entities = new List<CADEntity>();
        internal readonly Dictionary<string, CADBlock> Blocks = new Dictionary<string, CADBlock>(StringComparer.OrdinalIgnoreCase);
        internal readonly Dictionary<string, CADLayer> Layers = new Dictionary<string, CADLayer>(StringComparer.OrdinalIgnoreCase);

        /// <summary>When set, the entities of block inserts are walked in place of the inserts.</summary>
        public bool AutoInsert;

        /// <summary>Calls proc (and then finish, where given) for each entity; an insert's entities come through its matrix.</summary>
        public void Iterate(CADEntityProc proc, CADEntityProc finish, CADIterate iterate)
        {
            Walk(Entities, proc, finish, iterate, 0);
        }

        private void Walk(List<CADEntity> entities, CADEntityProc proc, CADEntityProc finish, CADIterate it, int depth)
        {
            foreach (CADEntity e in entities)
            {
                CADInsert ins = e as CADInsert;
                if (ins != null && AutoInsert)
                {
                    if (ins.Block == null || depth > 32 || !ins.Visibility) continue;
                    CADMatrix m = it.matrix;
                    CADInsert outer = it.insert;
                    double a = it.angle;
                    it.matrix = CADMatrix.Multiply(ins.Matrix, m);
                    it.insert = ins;
                    it.angle = a + ins.Angle;
                    try { Walk(ins.Block.Entities, proc, finish, it, depth + 1); }
                    finally { it.matrix = m; it.insert = outer; it.angle = a; }
                    continue;
                }
                if (proc != null) proc(e);
                if (finish != null) finish(e);
            }
        }

        internal CADLayer Layer(string name)
        {
            CADLayer layer;
            if (!Layers.TryGetValue(name, out layer))
            {
                layer = new CADLayer { Name = name };
                Layers[name] = layer;
            }
            return layer;
        }
    }

    /// <summary>A drawing loaded from a file.</summary>
    public class CADImage
    {
        private readonly CADConverter converter = new CADConverter();
        private DRect extents;

        public bool TextVisible = true;

        public CADConverter Converter { get { return converter; } }

        /// <summary>The box of all drawn entities.</summary>
        public DRect PureExtents { get { return extents; } }

        public double AbsWidth { get { return Math.Abs(extents.Width); } }

        public double AbsHeight { get { return Math.Abs(extents.Height); } }

        /// <summary>Reads a DXF file; a DWG or any other file is refused.</summary>
        public void LoadFromFile(string fileName)
        {
            string ext = Path.GetExtension(fileName).ToLowerInvariant();
            if (ext == ".dwg") throw new NotSupportedException(Messages.DwgNotSupported);
            if (ext != ".dxf") throw new NotSupportedException(Messages.UnknownFormat);
            using (StreamReader reader = new StreamReader(fileName, System.Text.Encoding.Default))
            {
                new DxfReader(reader, converter).Read();
            }
            GetExtents();
        }

        private void GetExtents()
        {
            double l = double.MaxValue, b = double.MaxValue, r = double.MinValue, t = double.MinValue;
            converter.AutoInsert = true;
            converter.Iterate(delegate (CADEntity e)
            {
                if (!e.Visibility) return true;
                CADMatrix m = iterateForExtents.matrix;
                foreach (DPoint p in e.Outline())
                {
                    DPoint q = m.PtXMat(p);
                    l = Math.Min(l, q.X); r = Math.Max(r, q.X); b = Math.Min(b, q.Y); t = Math.Max(t, q.Y);
                }
                return true;
            }, null, iterateForExtents = new CADIterate());
            extents = (l > r) ? new DRect(0, 0, 0, 0) : new DRect(l, t, r, b);
        }

        private CADIterate iterateForExtents;
    }

    public static class CADConst
    {
        /// <summary>Flattens the iteration to the drawing plane: z goes to zero.</summary>
        public static void DoScale2D(ref CADIterate iterate)
        {
            for (int i = 0; i < 4; i++) iterate.matrix[i, 2] = 0.0;
        }

        /// <summary>The entity's layer; on layer "0" inside an insert, the insert's.</summary>
        public static CADLayer EntLayer(CADEntity entity, CADInsert insert)
        {
            if (insert != null && insert.Layer != null && (entity.Layer == null || entity.Layer.Name == "0"))
                return insert.Layer;
            return entity.Layer;
        }

        /// <summary>The entity's colour, by layer and by block resolved.</summary>
        public static Color EntColor(CADEntity entity, CADInsert insert)
        {
            int index = entity.ColorIndex;
            if (index == 0 && insert != null) index = insert.ColorIndex;
            if (index == 256 || index == 0)
            {
                CADLayer layer = EntLayer(entity, insert);
                index = (layer != null) ? layer.ColorIndex : 7;
            }
            return AciColor(index);
        }

        /// <summary>An AutoCAD colour index as RGB: 1-9 the named colours, 10-249 hues in steps of 15 degrees at five
        /// shades, full (even) and pale (odd), 250-255 greys.</summary>
        internal static Color AciColor(int index)
        {
            index = Math.Abs(index);
            switch (index)
            {
                case 1: return Color.FromArgb(255, 0, 0);
                case 2: return Color.FromArgb(255, 255, 0);
                case 3: return Color.FromArgb(0, 255, 0);
                case 4: return Color.FromArgb(0, 255, 255);
                case 5: return Color.FromArgb(0, 0, 255);
                case 6: return Color.FromArgb(255, 0, 255);
                case 8: return Color.FromArgb(128, 128, 128);
                case 9: return Color.FromArgb(192, 192, 192);
            }
            if (index >= 250 && index <= 255)
            {
                int g = new[] { 51, 91, 132, 173, 214, 255 }[index - 250];
                return Color.FromArgb(g, g, g);
            }
            if (index < 10 || index > 249) return Color.FromArgb(255, 255, 255);
            double hue = ((index - 10) / 10) * 15.0;
            int sub = index % 10;
            double value = new[] { 1.0, 0.8, 0.6, 0.5, 0.3 }[sub / 2];
            double pale = (sub % 2 == 1) ? 0.5 : 0.0;
            double x = hue / 60.0;
            double[] rgb = { Math.Abs(x - 3) - 1, 2 - Math.Abs(x - 2), 2 - Math.Abs(x - 4) };
            for (int i = 0; i < 3; i++)
            {
                double c = Math.Max(0.0, Math.Min(1.0, rgb[i]));
                rgb[i] = (c + (1 - c) * pale) * value * 255.0;
            }
            return Color.FromArgb((int)rgb[0], (int)rgb[1], (int)rgb[2]);
        }
    }

    /// <summary>The library's registration: the stand-in registers nothing.</summary>
    public static class Protection
    {
        public static bool Register(string name, string email, string key, bool silent)
        {
            return false;
        }
    }
}
