using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D {
    /// <summary>
    /// Closed polygon that a path places at its current point, with offsets measured from the
    /// polygon's min corner.
    /// </summary>
    [Serializable()]
    public class PathShape : PathElement, ISerializable {
        #region Member Data
        /// <summary>
        /// The polygon
        /// </summary>
        private readonly Poly2 polygon;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="PathShape"/> class.
        /// </summary>
        /// <param name="polygon">The polygon</param>
        public PathShape(Poly2 polygon) {
            // The caller's polygon is copied and moved so its bounding box starts at the origin.
            // Every vertex then becomes an offset from the insertion point.
            this.polygon = (Poly2) polygon.Clone();
            this.polygon.Closed = true;
            BBox2 box = this.polygon.GetBBox();
            this.polygon.Translate(-box.min.x, -box.min.y);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PathShape"/> class.
        /// </summary>
        public PathShape(PathShape source) {
            if (source == null) {
                throw new BaseArgumentNullException("source");
            }
            this.polygon = (Poly2) source.polygon.Clone();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PathShape"/> class.
        /// </summary>
        /// <param name="info">Object containing deserialized data</param>
        /// <param name="context">Context of deserialization</param>
        protected PathShape(SerializationInfo info, StreamingContext context) {
            this.polygon = (Poly2) info.GetValue("Polygon", typeof(Poly2));
        }
        #endregion

        #region ISerializable Members
        /// <summary>
        /// Stores class data for serialization
        /// </summary>
        /// <param name="info">Data object in which to store data</param>
        /// <param name="context">Serialization context</param>
        [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
            info.AddValue("Polygon", this.polygon);
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Creates and returns a new copy of this PathShape
        /// </summary>
        /// <returns>Newly created copy of this object</returns>
        public override object Clone() {
            return new PathShape(this);
        }

        /// <summary>
        /// Updates the given collection of points to account for this path element
        /// </summary>
        /// <param name="points">A collection of points, presumed to represent the end of the path segment defined so far</param>
        /// <returns><c>true</c> if the points were added; <c>false</c> otherwise</returns>
        public override bool AddPoints(Vector2List points) {
            // Exactly one point, the insertion point, is expected. It is replaced by the shape's
            // vertices.
            if (points.Count != 1) {
                return false;
            }
            Vector2 c = new Vector2(points[0]);
            points.RemoveAt(0);
            for (int i = 0; i < this.polygon.PointCount; i++) { // generate shape
                int pointIndex = points.Add(new Vector2(c.x + this.polygon[i].x, c.y + this.polygon[i].y));
            }
            return true;
        }

        /// <summary>
        /// Updates the given polygon to account for the bounding box of this element
        /// </summary>
        /// <param name="pathContour">Current path contour</param>
        /// <param name="points">A collection of points, presumed to represent the end of the path segment defined so far</param>
        /// <returns><c>true</c> if the points were added; <c>false</c> otherwise</returns>
        public override bool AddBounds(Poly2 pathContour, Vector2List points) {
            if (pathContour == null || points.Count < 1) {
                return false;
            }
            // The last point is the box's bottom-left corner. The three remaining corners are
            // appended after it.
            Vector2 c = new Vector2(points[points.Count - 1]);
            BBox2 box = this.polygon.GetBBox();
            int pointIndex = points.Add(new Vector2(c.x + box.Width, c.y));
            pointIndex = points.Add(new Vector2(c.x + box.Width, c.y + box.Height));
            pointIndex = points.Add(new Vector2(c.x, c.y + box.Height));
            return true;
        }

        /// <summary>
        /// Scales this element by the given amounts
        /// </summary>
        /// <param name="sx">Scale factor wrt x axis</param>
        /// <param name="sy">Scale factor wrt y axis</param>
        public override void Scale(double sx, double sy) {
            // Scaling is about the origin, which is the polygon's min corner, so the insertion
            // corner stays in place.
            foreach (Vector2 p in this.polygon.Points) {
                p.x = p.x*sx;
                p.y = p.y*sy;
            }
            BBox2 box = this.polygon.GetBBox();
            this.polygon.Translate(-box.min.x, -box.min.y);
        }
        #endregion
    }
}
