using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D {
    /// <summary>
    /// Axis-aligned rectangle filling the bounding box exactly.
    /// </summary>
    [Serializable()]
    public class ShapeRect : Shape2 {
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeRect"/> class.
        /// </summary>
        public ShapeRect() {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeRect"/> class.
        /// </summary>
        public ShapeRect(ShapeRect source): base(source) {
            if (source == null) {
                throw new BaseArgumentNullException("source");
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeRect"/> class.
        /// </summary>
        /// <param name="info">Object containing deserialized data</param>
        /// <param name="context">Context of deserialization</param>
        protected ShapeRect(SerializationInfo info, StreamingContext context): base(info, context) {
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Creates and returns a new copy of this ShapeRect
        /// </summary>
        /// <returns>Newly created copy of this object</returns>
        public override object Clone() {
            return new ShapeRect(this);
        }

        /// <summary>
        /// Computes shape contour
        /// </summary>
        /// <param name="leftBottom">Bounding box left-bottom corner</param>
        /// <param name="rightTop">Bounding box right-top corner</param>
        public override void Compute(Vector2 leftBottom, Vector2 rightTop) {
            this.contour.Points.Clear();
            this.contour.Closed = true;
            // Four corners counter-clockwise from leftBottom. Unlike the other shapes, the size is
            // not checked here.
            int pointIndex = this.contour.Points.Add(new Vector2(leftBottom));
            pointIndex = this.contour.Points.Add(new Vector2(rightTop.x, leftBottom.y));
            pointIndex = this.contour.Points.Add(new Vector2(rightTop));
            pointIndex = this.contour.Points.Add(new Vector2(leftBottom.x, rightTop.y));
        }
        #endregion
    }
}
