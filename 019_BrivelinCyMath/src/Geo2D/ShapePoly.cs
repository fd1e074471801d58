using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D {
    /// <summary>
    /// Free polygon whose existing contour is refitted to the box rather than rebuilt.
    /// </summary>
    [Serializable()]
    public class ShapePoly : Shape2 {
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="ShapePoly"/> class.
        /// </summary>
        public ShapePoly() {}

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapePoly"/> class.
        /// </summary>
        public ShapePoly(ShapePoly source)
            : base(source) {
            if (source == null) {
                throw new BaseArgumentNullException("source");
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapePoly"/> class.
        /// </summary>
        /// <param name="info">Object containing deserialized data</param>
        /// <param name="context">Context of deserialization</param>
        protected ShapePoly(SerializationInfo info, StreamingContext context): base(info, context) {}
        #endregion

        #region Public Methods
        /// <summary>
        /// Creates and returns a new copy of this ShapePoly
        /// </summary>
        /// <returns>Newly created copy of this object</returns>
        public override object Clone() {
            return new ShapePoly(this);
        }

        /// <summary>
        /// Computes shape contour
        /// </summary>
        /// <param name="leftBottom">Bounding box left-bottom corner</param>
        /// <param name="rightTop">Bounding box right-top corner</param>
        public override void Compute(Vector2 leftBottom, Vector2 rightTop) {
            // The contour is not cleared here. It must already hold points, because its current
            // bounding box drives the fit.
            double newWidth = rightTop.x - leftBottom.x;
            double newHeight = rightTop.y - leftBottom.y;
            BBox2 bbox = this.contour.GetBBox();
            if (!Util.NearEqual(bbox.Width, newWidth) || !Util.NearEqual(bbox.Height, newHeight)) {
                // shape needs to be scaled
                this.contour.Translate(-bbox.min);
                this.contour.Scale(bbox.Width == 0.0 ? 1.0 : newWidth / bbox.Width, bbox.Height == 0.0 ? 1.0 : newHeight / bbox.Height);
                this.contour.Translate(leftBottom);
            }
            else {
                // When the size already matches, only a translation is needed.
                if (!leftBottom.NearEqual(bbox.min)) {
                    // shape needs to be translated
                    this.contour.Translate(leftBottom - bbox.min);
                }
            }
        }
        #endregion
    }
}
