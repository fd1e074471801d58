using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D {
    /// <summary>
    /// Base for shapes whose closed contour is generated to fit a bounding box by Compute.
    /// Transforms act on the last computed contour.
    /// </summary>
    [Serializable()]
    public abstract class Shape2 : IGeo2D, ITransformable, ICloneable, ISerializable {
        #region Member Data
        /// <summary>
        /// Shape contour
        /// </summary>
        protected Poly2 contour;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="Shape2"/> class.
        /// </summary>
        public Shape2() {
            this.contour = new Poly2();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Shape2"/> class.
        /// </summary>
        public Shape2(Shape2 source) {
            if (source == null) {
                throw new BaseArgumentNullException("source");
            }
            // The contour is copied through Poly2's copy constructor, so the new shape does not
            // share the source's Poly2 instance.
            this.contour = new Poly2(source.contour);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Shape2"/> class.
        /// </summary>
        /// <param name="info">Object containing deserialized data</param>
        /// <param name="context">Context of deserialization</param>
        protected Shape2(SerializationInfo info, StreamingContext context) {
            this.contour = (Poly2) info.GetValue("Contour", typeof(Poly2));
        }
        #endregion

        #region ITransformable Members
        /// <summary>
        /// Transforms this object using the given transformation
        /// </summary>
        /// <param name="matrix">Transformation matrix</param>
        public void Transform(Matrix4 matrix) {
            this.contour.Transform(matrix);
        }
        #endregion

        #region IGeo2D Members
        /// <summary>
        /// Gets the Bounding Box of this object
        /// </summary>
        /// <returns>This object's Bounding Box</returns>
        public BBox2 GetBBox() {
            return this.contour.GetBBox();
        }

        /// <summary>
        /// Translates this object by the given amounts
        /// </summary>
        /// <param name="dx">Distance by which to translate this object wrt x axis</param>
        /// <param name="dy">Distance by which to translate this object wrt y axis</param>
        public void Translate(double dx, double dy) {
            this.contour.Translate(dx, dy);
        }

        /// <summary>
        /// Translates this object by the given amounts
        /// </summary>
        /// <param name="translation">A vector where its x and y properties represent distances by which to translate wrt respective axes</param>
        public void Translate(Vector2 translation) {
            this.Translate(translation.x, translation.y);
        }

        /// <summary>
        /// Rotates this object by the given angle wrt the origin
        /// </summary>
        /// <param name="angle">Angle in degrees by which to rotate this object counter-clockwise</param>
        public void Rotate(double angle) {
            // Angles are in degrees, counter-clockwise about the origin.
            this.Rotate(Vector2.zeroVector, angle);
        }

        /// <summary>
        /// Rotates this object by the given angle wrt the given point
        /// </summary>
        /// <param name="center">Rotation center</param>
        /// <param name="angle">Angle in degrees by which to rotate this object counter-clockwise</param>
        public void Rotate(Vector2 center, double angle) {
            this.contour.Rotate(center, angle);
        }
        #endregion

        #region ICloneable Members
        /// <summary>
        /// Creates and returns a new copy of this object
        /// </summary>
        /// <returns>Newly created copy of this object</returns>
        public abstract object Clone();
        #endregion

        #region ISerializable Members
        /// <summary>
        /// Copies all data from this Shape2 to another
        /// </summary>
        /// <param name="destination">Destination object</param>
        /// <exception cref="BaseArgumentNullException">thrown when <paramref name="destination"/> is null</exception>
        public virtual void CopyValuesTo(Shape2 destination) {
            if (destination == null) {
                throw new BaseArgumentNullException("destination");
            }
            if (destination == this) {
                return;
            }
            // Derived classes call this first and then copy their own fields.
            this.contour.CopyValuesTo(destination.contour);
        }

        /// <summary>
        /// Copies all data from a Shape2 object to this one
        /// </summary>
        /// <param name="source">Source object</param>
        /// <exception cref="BaseArgumentNullException">thrown when <paramref name="source"/> is null</exception>
        public void CopyValuesFrom(Shape2 source) {
            if (source == null) {
                throw new BaseArgumentNullException("source");
            }
            if (source == this) {
                return;
            }
            // This goes through the virtual CopyValuesTo so that derived fields are copied as
            // well.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Stores class data for serialization
        /// </summary>
        /// <param name="info">Data object in which to store data</param>
        /// <param name="context">Serialization context</param>
        [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
            info.AddValue("Contour", this.contour);
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets this shape's contour
        /// </summary>
        /// <value>The shape's contour</value>
        public Poly2 Contour {
            get { return this.contour; }
        }

        /// <summary>
        /// Gets a value indicating if this shape is empty
        /// </summary>
        /// <value><c>true</c> if this shape is empty; otherwise, <c>false</c></value>
        public bool IsEmpty {
            // A missing contour counts as empty, as does one that Poly2 reports as invalid.
            get { return this.contour != null ? !this.contour.IsValid : true; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Computes this shape's contour
        /// </summary>
        /// <param name="leftBottom">this shape's left-bottom corner</param>
        /// <param name="rightTop">this shape's right-top corner</param>
        public abstract void Compute(Vector2 leftBottom, Vector2 rightTop);

        /// <summary>
        /// Creates and returns a new polygon that results from inflating this shape's contour by the specified amount
        /// </summary>
        /// <param name="xy">The radial distance desired</param>
        /// <returns>A polygon that is this shape's contour displaced along its normals by the specified amount, or null if the inflation fails</returns>
        public Poly2 CreateInflatedContour(double xy) {
            Poly2 result = new Poly2(this.contour);
            // The inflation works on a copy, so this shape's contour stays unchanged.
            bool ok = result.Inflate(xy, false, true);
            return ok ? result : null;
        }

        /// <summary>
        /// Gets shape's geometric center
        /// </summary>
        /// <returns>The shape's geometric center</returns>
        public Vector2 GetCenter() {
            // This is the bounding-box centre, not the area centroid.
            BBox2 box = this.GetBBox();
            return new Vector2(0.5 * (box.min.x + box.max.x), 0.5 * (box.min.y + box.max.y));
        }
        #endregion
    }
}
