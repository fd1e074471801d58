using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.V2D
{
    /// <summary>Used to compute and manage bounding boxes, which are used to
    /// limit selection and culling for 2D geometry. Overloaded to perform 2D operations.
    /// </summary>
    [Serializable]
    public class V2DBoundingBox : BBox2
    {
        //	*****
        //	*	PROTECTED
        protected V2DBoundingBox(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        //	*****
        //	*	PUBLIC
        public V2DBoundingBox()
        {
        }
        public V2DBoundingBox(BBox2 boundingBox) : base(boundingBox)
        {
        }
        public V2DBoundingBox(V2DBoundingBox source) : base(source)
        {
        }

        /// <summary>Add a point to the bounding box.</summary>
        /// <param name="point">Point to add to the box.</param>
        public new void Add (Vector2 point)
        {
            // Only grows the box; a point already inside leaves min and max unchanged.
            if (min.x > point.x) min.x = point[0];
            if (min.y > point.y) min.y = point[1];
            if (max.x < point.x) max.x = point[0];
            if (max.y < point.y) max.y = point[1];
        }
        /// <summary>Add a 2D point to the bounding box.</summary>
        public void Add (double x, double y)
        {
            if (min.x > x) min.x = x;
            if (min.y > y) min.y = y;
            if (max.x < x) max.x = x;
            if (max.y < y) max.y = y;
        }
        /// <summary>Adds a bounding box to this bounding box.</summary>
        public void Add (V2DBoundingBox bBox)
        {
            // Adding another box's two corners is enough to enclose it, since the box is axis
            // aligned.
            Add(bBox.min);
            Add(bBox.max);
        }
        /// <summary> 
        /// Returns the result from adding the specified bounding box to this bounding box.
        /// </summary>
        public V2DBoundingBox Added (V2DBoundingBox bBox)
        {
            // Works on a copy so this box stays unchanged.
            V2DBoundingBox added = new V2DBoundingBox(this);
            added.Add(bBox);
            return added;
        }

        /// <summary>Returns <b>true</b> if the point is inside or on the boundary of the bounding box.</summary>
        /// <param name="point">The point to test.</param>
        /// <returns>True if the point is contained in this bounding box.</returns>
        public bool PointInside(Vector2 point)
        {
            if (point == null)
                throw (new BaseArgumentNullException(KeyManager.Key(1), KeyManager.Key(51)));

            // The strict test misses points on an edge; the tolerant checks below catch those.
            bool inside = (min.x < point.x) && (point.x < max.x) && (min.y < point.y) && (point.y < max.y);

            if (!inside)
            {
                // Corner case: near-equal on one x edge and one y edge, e.g. min (0,0), max
                // (10,10) and point (10, 1e-12) counts as inside.
                if ((Util.NearEqual(min.x, point.x) || Util.NearEqual(max.x, point.x)) && 
                    (Util.NearEqual(min.y, point.y) || Util.NearEqual(max.y, point.y)))
                    inside = true;
            }
            if (!inside)
            {
                // Check boundaries!
                if (Util.NearEqual(min.x, point.x) && 
                    (point.y > min.y) && (point.y < max.y))
                {
                    inside = true;
                }
                if (Util.NearEqual(max.x, point.x) && 
                    (point.y > min.y) && (point.y < max.y))
                {
                    inside = true;
                }
                if (Util.NearEqual(min.y, point.y) && 
                    (point.x > min.x) && (point.x < max.x))
                {
                    inside = true;
                }
                if (Util.NearEqual(max.y, point.y) && 
                    (point.x > min.x) && (point.x < max.x))
                {
                    inside = true;
                }
            }
            return inside;
        }

        /// <exclude />
        [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
    }
}
