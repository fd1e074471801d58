using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D {
    /// <summary>
    /// Circle or ellipse inscribed in the bounding box.
    /// </summary>
    [Serializable()]
    public class ShapeCircle : Shape2 {
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeCircle"/> class.
        /// </summary>
        public ShapeCircle() {}

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeCircle"/> class.
        /// </summary>
        public ShapeCircle(ShapeCircle source): base(source) {
            if (source == null) {
                throw new BaseArgumentNullException("source");
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeCircle"/> class.
        /// </summary>
        /// <param name="info">Object containing deserialized data</param>
        /// <param name="context">Context of deserialization</param>
        protected ShapeCircle(SerializationInfo info, StreamingContext context): base(info, context) {}
        #endregion

        #region Public Methods
        /// <summary>
        /// Creates and returns a new copy of this ShapeCircle
        /// </summary>
        /// <returns>Newly created copy of this object</returns>
        public override object Clone() {
            return new ShapeCircle(this);
        }

        /// <summary>
        /// Computes shape contour
        /// </summary>
        /// <param name="leftBottom">Bounding box left-bottom corner</param>
        /// <param name="rightTop">Bounding box right-top corner</param>
        /// <exception cref="InvalidShapeException">thrown when <paramref name="leftBottom"/> and <paramref name="rightTop"/> do not define a valid bounding box</exception>
        public override void Compute(Vector2 leftBottom, Vector2 rightTop) {
            this.contour.Points.Clear();
            this.contour.Closed = true;
            double width = rightTop.x - leftBottom.x;
            double height = rightTop.y - leftBottom.y;
            if (width < 1e-5 || height < 1e-5) {
                throw new InvalidShapeException(Resources.S_NoValidSize);
            }
            // The centre of the box; the semi-axes are half the width and half the height.
            Vector2 c = new Vector2(leftBottom.x + 0.5 * width, leftBottom.y + 0.5 * height);
            DiscretizationParams parameters = new DiscretizationParams(false);
            Poly2 contourPoly;
            // A nearly square box gives a true circle; any other box gives an ellipse.
            if (Util.NearEqual(width,height)) { // circle
                Circle2 circle = new Circle2(c, 0.5 * width);
                contourPoly = circle.Discretize(parameters);
            }
            else { // ellipse
                Ellipse2 ellipse = new Ellipse2(c, 0.5 * width, 0.5 * height);
                contourPoly = ellipse.Discretize(parameters);
            }
            // If discretization fails, the contour stays cleared, so IsEmpty reports true.
            if (contourPoly != null && contourPoly.IsValid) {
                this.contour.Points.AddRange(contourPoly.Points);
            }
        }
        #endregion
    }
}
