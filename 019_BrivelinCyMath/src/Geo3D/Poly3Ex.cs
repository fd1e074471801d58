using System;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo3D
{
    /// <summary>
    /// A planar polygon with holes in threedimensional space, the counterpart of Poly2Ex: contour
    /// 0 is the outer boundary, every later contour a hole.
    /// </summary>
    [Serializable]
    public class Poly3Ex : IGeo3D, ITransformable, ICloneable, ICopyable<Poly3Ex>
    {
        private Poly3List contours;
        private object tag;

        public Poly3Ex()
        {
            contours = new Poly3List();
        }

        public Poly3Ex(Poly3 poly)
        {
            contours = new Poly3List();
            contours.Add(poly);
        }

        public Poly3Ex(Poly3List polys)
        {
            contours = polys.Copy();
        }

        /// <summary>
        /// Places every contour of the planar polygon at height z.
        /// </summary>
        public Poly3Ex(Poly2Ex poly, double z)
        {
            contours = new Poly3List();
            foreach (Poly2 p in poly.Contours)
                contours.Add(new Poly3(p, z));
            tag = poly.Tag;
        }

        public Poly3Ex(Poly3Ex poly)
        {
            contours = poly.contours.Copy();
            tag = poly.tag;
        }

        public Poly3List Contours
        {
            get { return contours; }
        }

        public int ContourCount
        {
            get { return contours.Count; }
        }

        /// <summary>
        /// The points of the outer contour.
        /// </summary>
        public Vector3List Points
        {
            get { return contours[0].Points; }
        }

        /// <summary>
        /// Outer area less the areas of the holes.
        /// </summary>
        public double Area
        {
            get
            {
                if (contours.Count < 1)
                    return 0.0;
                double area = contours[0].Area;
                for (int i = 1; i < contours.Count; i++)
                    area -= contours[i].Area;
                return area;
            }
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        public Poly3 this[int index]
        {
            get { return contours[index]; }
        }

        /// <summary>
        /// A contour after the outer one (index 0) is a hole when it winds against the outer contour.
        /// </summary>
        public bool ContourIsHole(int index)
        {
            if (index <= 0 || index >= contours.Count)
                return false;
            return Vector3.DotProduct(contours[index].GetPolygonPlane().Normal, contours[0].GetPolygonPlane().Normal) < 0.0;
        }

        public void AddContour(Poly3 poly)
        {
            poly.Closed = true;
            contours.Add(poly);
        }

        /// <summary>
        /// Adds the contour as it is, as Poly2Ex.AddPoly (AddContour and AddHole close it).
        /// </summary>
        public void AddPoly(Poly3 poly)
        {
            if (poly == null)
                throw new BaseArgumentNullException("poly");
            contours.Add(poly);
        }

        /// <summary>
        /// Dissects the polygon in its own plane, as Poly2Ex.Dissect: the contours are turned so
        /// the plane lies parallel to XY, dissected there, and the pieces turned back.
        /// </summary>
        public DissectionResult3 Dissect()
        {
            Matrix4 toWorld = new Matrix4();
            toWorld.InitNormalRotated(Util.AxisType.ZAxis, GetPolygonPlane().Normal);
            Matrix4 toPlane = toWorld.Inverse();
            Poly2List flat = new Poly2List(contours.Count);
            double z = 0.0;
            foreach (Poly3 p in contours)
            {
                Poly3 turned = new Poly3(p);
                turned.Transform(toPlane);
                if (turned.PointCount > 0)
                    z = turned.Points[0].z;
                flat.Add(new Poly2(turned));
            }
            DissectionResult2 result = new Poly2Ex(flat).Dissect();
            return new DissectionResult3(result, Matrix4.Multiply(Matrix4.Translation(0.0, 0.0, z), toWorld));
        }

        /// <summary>
        /// Unites polygons lying in one plane, that of the first: as Dissect, they are turned so
        /// the plane lies parallel to XY, united there (Poly2Ex.Union) and the results turned back.
        /// </summary>
        public static Poly3ExList Union(Poly3ExList polys)
        {
            if (polys == null || polys.Count < 2)
                return polys;
            Matrix4 toWorld = new Matrix4();
            toWorld.InitNormalRotated(Util.AxisType.ZAxis, polys[0].GetPolygonPlane().Normal);
            Matrix4 toPlane = toWorld.Inverse();
            Poly2ExList flat = new Poly2ExList();
            double z = 0.0;
            foreach (Poly3Ex poly in polys)
            {
                Poly2List contours2 = new Poly2List(poly.Contours.Count);
                foreach (Poly3 p in poly.Contours)
                {
                    Poly3 turned = new Poly3(p);
                    turned.Transform(toPlane);
                    if (turned.PointCount > 0)
                        z = turned.Points[0].z;
                    contours2.Add(new Poly2(turned));
                }
                flat.Add(new Poly2Ex(contours2));
            }
            Matrix4 back = Matrix4.Multiply(Matrix4.Translation(0.0, 0.0, z), toWorld);
            Poly3ExList result = new Poly3ExList();
            foreach (Poly2Ex united in Poly2Ex.Union(flat))
            {
                Poly3Ex poly3 = new Poly3Ex(united, 0.0);
                poly3.Transform(back);
                result.Add(poly3);
            }
            return result;
        }

        public void AddHole(Poly3 poly)
        {
            poly.Closed = true;
            contours.Add(poly);
        }

        /// <summary>
        /// The plane of the outer contour.
        /// </summary>
        public Plane GetPolygonPlane()
        {
            return contours[0].GetPolygonPlane();
        }

        public virtual object Clone()
        {
            return new Poly3Ex(this);
        }

        public void CopyValuesFrom(Poly3Ex source)
        {
            contours = source.contours.Copy();
            tag = source.tag;
        }

        public void CopyValuesTo(Poly3Ex destination)
        {
            destination.CopyValuesFrom(this);
        }

        public void Transform(Matrix4 matrix)
        {
            foreach (Poly3 p in contours)
                p.Transform(matrix);
        }

        public BBox3 GetBBox()
        {
            BBox3 box = contours[0].GetBBox();
            for (int i = 1; i < contours.Count; i++)
                box.AddBounds(contours[i].GetBBox());
            return box;
        }

        public void Translate(Vector3 translation)
        {
            foreach (Poly3 p in contours)
                p.Translate(translation);
        }

        public void Rotate(Vector3 center, Vector3 axis, double angle)
        {
            foreach (Poly3 p in contours)
                p.Rotate(center, axis, angle);
        }

        public void Revert()
        {
            foreach (Poly3 p in contours)
                p.Revert();
        }

        public void RemoveUnnecessaryPoints()
        {
            foreach (Poly3 p in contours)
                p.RemoveUnnecessaryPoints();
        }

        /// <summary>
        /// Projects every contour onto the given coordinate plane.
        /// </summary>
        public Poly2Ex Flatten(Util.PlaneType plane)
        {
            Poly2List list = new Poly2List(contours.Count);
            foreach (Poly3 p in contours)
                list.Add(p.Flatten(plane));
            Poly2Ex result = new Poly2Ex(list);
            result.Tag = tag;
            return result;
        }

        /// <summary>
        /// Maps the polygon with the matrix (usually one that lays its plane onto XY) and keeps x
        /// and y of the mapped points.
        /// </summary>
        public static Poly2 ConvertInPlane(Matrix34 matrix, Poly3 poly)
        {
            Poly2 result = new Poly2();
            foreach (Vector3 v in poly.Points)
                result.Points.Add(matrix.MultPointUV(v));
            result.Closed = poly.Closed;
            return result;
        }
    }
}
