/*
 * Holds a named plane given by a point and a normal and finds where a line crosses it. The default
 * plane passes through the origin with normal (0,0,1). Construction from a point and a normal
 * stores the normal normalized. The point, normal and name are written to and read from
 * serialization under the same keys.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyCore
{
    ///////////////////////////////////////////////////////////////////////////////
    [Serializable()]
    public class WorkingPlane : ISerializable
    {
        protected Vector3 p0;
        protected Vector3 normal;
        protected string name;

        public WorkingPlane(string name)
        {
            if (name == null)
            {
                throw new BaseArgumentNullException(A.UA.L(14028));
            }

            p0 = new Vector3(0.0, 0.0, 0.0);
            // A unit normal along +Z, so the default plane is z = 0.
            normal = new Vector3(0.0, 0.0, 1.0);
            this.name = name;
        }

        public WorkingPlane(string name, Vector3 planePoint, Vector3 normal)
        {
            if (name == null)
            {
                throw new BaseArgumentNullException(A.UA.L(14028));
            }

            if (planePoint == null)
            {
                throw new BaseArgumentNullException(A.UA.L(14037));
            }

            if (normal == null)
            {
                throw new BaseArgumentNullException(A.UA.L(14058));
            }

            p0 = planePoint;
            // Normalized so that Intersect's parallel test compares the angle to the line rather
            // than the normal's length.
            this.normal = normal.Normalized();
            this.name = name;
        }

        /// <summary>
        /// Point and normal come from their Clone calls; the name is the source's name.
        /// </summary>
        public WorkingPlane(WorkingPlane source)
        {
            p0 = (Vector3)source.p0.Clone();
            normal = (Vector3)source.normal.Clone();
            name = (string)source.name.Clone();
        }

        /// <summary>
        /// Takes the geometry of source but gives the plane the name that was passed in.
        /// </summary>
        public WorkingPlane(string name, WorkingPlane source)
        {
            p0 = (Vector3)source.p0.Clone();
            normal = (Vector3)source.normal.Clone();
            this.name = (string)name.Clone();
        }

        protected WorkingPlane(SerializationInfo info, StreamingContext context)
        {
            p0 = (Vector3)info.GetValue(A.UA.L(13994), typeof(Vector3));
            normal = (Vector3)info.GetValue(A.UA.L(14015), typeof(Vector3));
            name = (string)info.GetValue(A.UA.L(5478), typeof(string));

            return;
        }

        public string Name
        {
            get { return name; }

            set
            {
                // Setting null is ignored and keeps the current name.
                if(value != null)
                {
                    name = value;
                }
            }
        }

        public Vector3 PlanePoint
        {
            get { return p0; }
        }

        public Vector3 Normal
        {
            get { return normal; }
        }


        /// <summary>
        /// Solves for the point on the infinite line through p2 and p1, not only the segment.
        /// Example: plane z=0 with normal (0,0,1), p1=(1,0,3), p2=(1,0,-1): vector=(0,0,4),
        /// dotProd=4, factor=1/4, intersection=(1,0,0). A line nearly parallel to the plane, or one
        /// with p1 equal to p2, gives false and leaves intersection null.
        /// </summary>
        public bool Intersect(Line3 line, out Vector3 intersection)
        {
            intersection = null;

            Vector3 vector = line.p1 - line.p2;
            double dotProd = Vector3.DotProduct(normal, vector);

            // Compares squares to skip square roots: with a unit normal this fails when the cosine
            // between normal and line is below about 1e-5.
            if (dotProd * dotProd > 1.0000000000000002e-10 * Vector3.DotProduct(vector, vector))
            {
                double factor = Vector3.DotProduct(normal, p0 - line.p2) / dotProd;
                intersection = factor * vector + line.p2;

                return true;
            }
            else
            {
                return false;
            }
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(A.UA.L(13994), p0);
            info.AddValue(A.UA.L(14015), normal);
            info.AddValue(A.UA.L(5478), name);
            return;
        }
    }
}
