// stand-in: the CAD import library's entities, as read from a DXF file.
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace CADImport
{
    public enum EntityType
    {
        ENTTYPE_LINE,
        ENTTYPE_SOLID,
        ENTTYPE_ELLIPSE,
        ENTTYPE_ARC,
        ENTTYPE_CIRCLE,
        ENTTYPE_SPLINE,
        ENTTYPE_XLINE,
        ENTTYPE_POLYGON,
        ENTTYPE_LWPOLYLINE,
        ENTTYPE_POLYLINE,
        ENTTYPE_3DPOLYLINE,
        ENTTYPE_TEXTSTYLE,
        ENTTYPE_MTEXT,
        ENTTYPE_TEXT,
        ENTTYPE_HATCH,
        ENTTYPE_IMAGEENT,
        ENTTYPE_INSERT
    }

    public class CADPlotEntity
    {
        public bool Visible = true;
    }

    public class CADLayer : CADPlotEntity
    {
        public string Name;
        public bool Frozen;
        /// <summary>AutoCAD colour index.</summary>
        internal int ColorIndex = 7;
    }

    /// <summary>
    /// An entity here keeps only its visibility, layer and colour index; the library's entities
    /// also carry line type, line weight and true colour.
    /// </summary>
    public abstract class CADEntity
    {
        public bool Visibility = true;
        public CADLayer Layer;
        /// <summary>AutoCAD colour index: 256 by layer, 0 by block.</summary>
        internal int ColorIndex = 256;

        public abstract EntityType EntType { get; }

        /// <summary>The points the entity is drawn with, in its own coordinates.</summary>
        internal virtual IEnumerable<DPoint> Outline() { yield break; }
    }

    public class CADLine : CADEntity
    {
        public DPoint Point;
        public DPoint Point1;
        public override EntityType EntType { get { return EntityType.ENTTYPE_LINE; } }
        internal override IEnumerable<DPoint> Outline() { yield return Point; yield return Point1; }
    }

    public class CADSolid : CADEntity
    {
        public DPoint Point;
        public DPoint Point1;
        public DPoint Point2;
        public DPoint Point3;
        public override EntityType EntType { get { return EntityType.ENTTYPE_SOLID; } }
        internal override IEnumerable<DPoint> Outline() { yield return Point; yield return Point1; yield return Point3; yield return Point2; yield return Point; }
    }

    /// <summary>Base of the entities drawn as a row of points.</summary>
    public abstract class CADPolyPointEntity : CADEntity
    {
        public List<DPoint> PolyPoints = new List<DPoint>();
        internal override IEnumerable<DPoint> Outline() { return PolyPoints; }
    }

    public class CADCircle : CADPolyPointEntity
    {
        public DPoint Point;
        public double Radius;
        public override EntityType EntType { get { return EntityType.ENTTYPE_CIRCLE; } }
    }

    public class CADArc : CADCircle
    {
        public DPoint StartPoint;
        public DPoint EndPoint;
        public override EntityType EntType { get { return EntityType.ENTTYPE_ARC; } }
    }

    public class CADEllipse : CADCircle
    {
        public override EntityType EntType { get { return EntityType.ENTTYPE_ELLIPSE; } }
    }

    public class CADPolyLine : CADPolyPointEntity
    {
        internal EntityType type = EntityType.ENTTYPE_LWPOLYLINE;
        /// <summary>Closed (DXF flag 1).</summary>
        public bool IsMeshMClosed;
        /// <summary>Closed in the mesh's N direction (DXF flag 32).</summary>
        public bool IsMeshNClosed;
        public override EntityType EntType { get { return type; } }
    }

    public class CADSpline : CADPolyPointEntity
    {
        public override EntityType EntType { get { return EntityType.ENTTYPE_SPLINE; } }
    }

    public class CADCurvePolygon : CADEntity
    {
        public List<List<DPoint>> Boundaries = new List<List<DPoint>>();
        public override EntityType EntType { get { return EntityType.ENTTYPE_POLYGON; } }
    }

    public class CADHatch : CADCurvePolygon
    {
        /// <summary>The hatch lines as pairs of DPoint.</summary>
        public ArrayList ParsedLines = new ArrayList();
        public override EntityType EntType { get { return EntityType.ENTTYPE_HATCH; } }
    }

    public class CADImageEnt : CADSolid
    {
        public Image Picture;
        public override EntityType EntType { get { return EntityType.ENTTYPE_IMAGEENT; } }
    }

    public class CADText : CADEntity
    {
        internal bool multiLine;
        public DPoint StartPoint;
        public double Height;
        /// <summary>Degrees.</summary>
        public double Rotation;
        public string Text = "";
        public string FontName = "Arial";
        public FontStyle TextStyle = FontStyle.Regular;
        /// <summary>The text's box, unturned, in the text's own coordinates.</summary>
        public DRect Box;
        public override EntityType EntType { get { return multiLine ? EntityType.ENTTYPE_MTEXT : EntityType.ENTTYPE_TEXT; } }
        internal override IEnumerable<DPoint> Outline() { yield return Box.TopLeft; yield return Box.BottomRight; }
    }

    public class CADInsert : CADEntity
    {
        public CADBlock Block;
        public DPoint Point;
        public double ScaleX = 1, ScaleY = 1, ScaleZ = 1;
        public double Angle;
        public override EntityType EntType { get { return EntityType.ENTTYPE_INSERT; } }
        internal CADMatrix Matrix { get { return CADMatrix.Insert(Block.BasePoint, Point, ScaleX, ScaleY, ScaleZ, Angle); } }
    }

    public class CADBlock
    {
        public string Name;
        public DPoint BasePoint;
        public List<CADEntity> Entities = new List<CADEntity>();
    }
}
