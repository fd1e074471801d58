/*
 * Builds the closed outline of an arch-shaped opening inside a given bounding box, with an
 * optional arched bottom edge and arched top edge in one of three styles. Compute clears the
 * inherited contour, clamps the stored rises to fit the box, then traces the bottom edge left to
 * right and the top edge right to left into a temporary polygon, so vertices run counterclockwise.
 * When side distances are set, the arcs are laid out over a span widened by those distances, and
 * the excess is cut away by polygon difference before the result is copied into the contour. The
 * setters change only the stored parameters; the contour reflects them only after Compute runs
 * again.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D {
    /// <summary>
    /// The five fields survive Clone, CopyValuesTo and serialization. Compute reads them and may
    /// also write archRiseTop, in the default-rise step.
    /// </summary>
    [Serializable()]
    public class ShapeArch : Shape2 {
        #region Member Data
        /// <summary>
        /// The arch shape type
        /// </summary>
        protected ArchType archType;

        /// <summary>
        /// The arch top rise
        /// </summary>
        protected double archRiseTop;

        /// <summary>
        /// The arch bottom rise
        /// </summary>
        protected double archRiseBottom;

        /// <summary>
        /// The distance left
        /// </summary>
        protected double distanceLeft;

        /// <summary>
        /// The distance right
        /// </summary>
        protected double distanceRight;
        #endregion

        #region Private Constants
        // number of shape segments
        private const int SegmentCount = 32;

        // number of shape segments per side
        private const int SegmentsPerSide = 16;

        // approximate minimum interval for adding vertices
        private const double MinVertexInterval = 1e-3;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeArch"/> class.
        /// </summary>
        public ShapeArch() {
            // With every rise and distance at zero, the first Compute call applies the default top
            // rise and leaves the bottom edge flat.
            archType = ArchType.Segmental;
            archRiseTop = 0;
            archRiseBottom = 0;
            distanceLeft = 0;
            distanceRight = 0;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeArch"/> class.
        /// </summary>
        public ShapeArch(ShapeArch source)
            : base(source) {
            if (source == null) {
                throw new BaseArgumentNullException("source");
            }
            this.archType = source.archType;
            this.archRiseTop = source.archRiseTop;
            this.archRiseBottom = source.archRiseBottom;
            this.distanceLeft = source.distanceLeft;
            this.distanceRight = source.distanceRight;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ShapeArch"/> class.
        /// </summary>
        /// <param name="info">Object containing deserialized data</param>
        /// <param name="context">Context of deserialization</param>
        protected ShapeArch(SerializationInfo info, StreamingContext context)
            : base(info, context) {
            // These keys must match the ones written in GetObjectData exactly; SerializationInfo
            // throws when a requested key is absent.
            this.archType = (ArchType) info.GetValue("ArchType", typeof(ArchType));
            this.archRiseTop = info.GetDouble("ArchRiseTop");
            this.archRiseBottom = info.GetDouble("ArchRiseBottom");
            this.distanceLeft = info.GetDouble("DistanceLeft");
            this.distanceRight = info.GetDouble("DistanceRight");
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Creates and returns a new copy of this ShapeArch
        /// </summary>
        /// <returns>Newly created copy of this object</returns>
        public override object Clone() {
            return new ShapeArch(this);
        }

        /// <summary>
        /// Copies all data from this ShapeArch to another
        /// </summary>
        /// <param name="destination">Destination object</param>
        /// <exception cref="BaseArgumentNullException">thrown when <paramref name="destination"/> is null</exception>
        public override void CopyValuesTo(Shape2 destination) {
            // The base call throws on null and copies the contour. Its early return on self-copy
            // ends only the base method, so the self check is repeated here to skip the field
            // copy.
            base.CopyValuesTo(destination);
            if (destination == this) {
                return;
            }
            // This type check runs after the base has already overwritten the destination contour,
            // so a destination that is not an arch receives the contour before the exception is
            // thrown.
            ShapeArch asa = destination as ShapeArch;
            if (asa == null) {
                throw new BaseArgumentException("is not a ShapeArch", "destination");
            }
            asa.archType = this.archType;
            asa.archRiseTop = this.archRiseTop;
            asa.archRiseBottom = this.archRiseBottom;
            asa.distanceLeft = this.distanceLeft;
            asa.distanceRight = this.distanceRight;
        }

        /// <summary>
        /// Stores class data for serialization
        /// </summary>
        /// <param name="info">Data object in which to store data</param>
        /// <param name="context">Serialization context</param>
        [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context) {
            // Base data is stored first under the Contour key; the arch keys below must stay in
            // step with the deserialization constructor.
            base.GetObjectData(info, context);

            info.AddValue("ArchType", this.archType);
            info.AddValue("ArchRiseTop", this.archRiseTop);
            info.AddValue("ArchRiseBottom", this.archRiseBottom);
            info.AddValue("DistanceLeft", this.distanceLeft);
            info.AddValue("DistanceRight", this.distanceRight);
        }

        /// <summary>
        /// Computes shape contour
        /// </summary>
        /// <param name="leftBottom">Bounding box left-bottom corner</param>
        /// <param name="rightTop">Bounding box right-top corner</param>
        /// <exception cref="InvalidShapeException">thrown when <paramref name="leftBottom"/> and <paramref name="rightTop"/> do not define a valid bounding box</exception>
        public override void Compute(Vector2 leftBottom, Vector2 rightTop) {
            // Clearing first means a throw from the size checks below leaves the contour empty
            // rather than holding the previous outline.
            this.contour.Points.Clear();
            this.contour.Closed = true;
            double width = rightTop.x - leftBottom.x;
            double height = rightTop.y - leftBottom.y;
            // Both extents must exceed 1e-5, so a box given with its corners swapped yields
            // negative sizes and is rejected.
            if ((width < 1e-5) || (height < 1e-5)) {
                throw new InvalidShapeException(Resources.S_NoValidSize);
            }
            // Distances slightly below zero, down to -1e-5, pass as rounding noise.
            if ((this.distanceLeft < -1e-5) || (this.distanceRight < -1e-5)) {
                throw new InvalidShapeException(Resources.S_NoNegativeDistance);
            }
            // Arcs span this widened breadth. For example, width 4 with distances 1 and 1 gives
            // breadth 6, and the extra 1 on each side is clipped off at the end.
            double breadth = width + this.distanceLeft + this.distanceRight;
            // For example, one nonzero side distance gives 32 + 16 = 48 segments.
            int numberOfSegments = this.GetNumberOfSegments();
            // The exact-zero test writes the field, not a local, so the default persists: a later
            // Compute with a different width keeps this top rise. tan(60°)·breadth/2 is about
            // 0.866·breadth; breadth 2 gives about 1.732.
            if ((this.archRiseTop == 0) && (this.archRiseBottom == 0)) { // default mode - 60 degrees opening angle
                this.archRiseTop = Util.Tan(Math.PI / 3) * (0.5 * breadth);
            }
            // The clamping below works only on these locals, so the stored rises are never reduced
            // by a small box.
            double rt = this.archRiseTop;
            double rb = this.archRiseBottom;
            // Each rise is set to half the height only when both edges are arched and together
            // would reach the full height. For example, height 10 with rises 8 and 4 gives 5 and
            // 5. A single arched edge is clamped on its own below.
            if (!Util.NearZero(rt) && !Util.NearZero(rb) && ((rt + rb) > height - 1e-5)) { // reset rise
                rt = 0.5 * height;
                rb = 0.5 * height;
            }
            if (!Util.NearZero(rb)) {
                if (rb > height) { // avoid impossible shape
                    rb = height;
                }
                // Segmental and three-centered profiles are capped at half the breadth, where the
                // segmental arc becomes a semicircle; the pointed profile is exempt from this cap.
                if ((this.archType != ArchType.Pointed) && (rb > 0.5 * breadth)) { // avoid impossible shape
                    rb = 0.5 * breadth;
                }
            }
            if (!Util.NearZero(rt)) {
                if (rt > height) { // avoid impossible shape
                    rt = height;
                }
                if ((this.archType != ArchType.Pointed) && (rt > 0.5 * breadth)) { // avoid impossible shape
                    rt = 0.5 * breadth;
                }
            }
            Poly2 poly = new Poly2();
            poly.Closed = true;
            // Bottom vertices run from the left springing point to the right one, so the top edge
            // that follows runs back from right to left.
            if (Util.NearZero(rb)) { // flat bottom
                poly.AddPoint(new Vector2(leftBottom.x - this.distanceLeft, leftBottom.y));
                poly.AddPoint(new Vector2(rightTop.x + this.distanceRight, leftBottom.y));
            }
            else {
                switch (this.archType) {
                    case ArchType.Segmental: { // full circular arch
                        // Circle radius from chord and sagitta, r = s/2 + c²/(8s). For example,
                        // breadth 2 and rise 1 give r = 1 and arc = π, a semicircle whose lowest
                        // point lies on leftBottom.y because the center sits one radius above it.
                        double radius = 0.5 * rb + breadth * breadth / (8 * rb);
                        double arc = 2 * Util.ASin(0.5 * breadth / radius);
                        Vector2 center = new Vector2(leftBottom.x - this.distanceLeft + 0.5 * breadth, leftBottom.y + radius);
                        poly.AddPoint(new Vector2(leftBottom.x - this.distanceLeft, leftBottom.y + rb));
                        double delta = arc / numberOfSegments;
                        // Angles are centered on straight down (1.5π) and start one step past the
                        // left end. The loop therefore adds numberOfSegments - 1 interior
                        // vertices, and the two end points are added explicitly.
                        double alpha = 1.5 * Math.PI - 0.5 * arc + delta;
                        for (int i = 1; i < numberOfSegments; i++) {
                            poly.AddPoint(new Vector2(center.x + radius * Util.Cos(alpha), center.y + radius * Util.Sin(alpha)));
                            alpha += delta;
                        }
                        poly.AddPoint(new Vector2(rightTop.x + this.distanceRight, leftBottom.y + rb));
                        break;
                    }
                    case ArchType.ThreeCentered: {
                        // Each of the three arcs gets a quarter of the segment count as its vertex
                        // count, e.g. 8 when the count is 32.
                        double N = 0.25 * numberOfSegments;
                        double dist = 0.5 * breadth - rb;
                        Vector2 R = new Vector2(leftBottom.x - this.distanceLeft + 0.5 * breadth, leftBottom.y);
                        Vector2 T = new Vector2(leftBottom.x - this.distanceLeft, leftBottom.y + rb);
                        // theta is the slope angle of the line from the left springing point T
                        // down to the bottom midpoint R. The crown arc of radius rm is centered
                        // above R, and the two side arcs of radius rr are centered on the
                        // springing line at tm either side of R.
                        double theta = Util.Atan(rb / (0.5 * breadth));
                        double rm = (dist + 0.5 * (T.GetDistanceTo(R) - dist)) / Util.Sin(theta);
                        Vector2 R2 = new Vector2(R.x, R.y + rm);
                        double tm = (rm - rb) * Util.Tan(theta);
                        Vector2 L1 = new Vector2(R.x - tm, T.y);
                        Vector2 R1 = new Vector2(R.x + tm, T.y);
                        double rr = 0.5 * breadth - tm;
                        double alpha = Math.PI;
                        double beta = 0.5 * Math.PI - theta;
                        double delta = beta / N;
                        // The left side arc starts at angle π, which is exactly T, because L1 lies
                        // rr to the right of T. It sweeps π/2 - theta, the crown then covers
                        // 2·theta about straight down, and the right side arc stops one step short
                        // of the right springing point, which is added after the loop.
                        for (int i = 0; i < N; i++) {
                            poly.AddPoint(new Vector2(L1.x + Util.Cos(alpha) * rr, L1.y + Util.Sin(alpha) * rr));
                            alpha += delta;
                        }
                        alpha = 1.5 * Math.PI - theta;
                        beta = 2 * theta;
                        delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            poly.AddPoint(new Vector2(R2.x + Util.Cos(alpha) * rm, R2.y + Util.Sin(alpha) * rm));
                            alpha += delta;
                        }
                        beta = 0.5 * Math.PI - theta;
                        alpha = 2 * Math.PI - beta;
                        delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            poly.AddPoint(new Vector2(R1.x + Util.Cos(alpha) * rr, R1.y + Util.Sin(alpha) * rr));
                            alpha += delta;
                        }
                        poly.AddPoint(new Vector2(rightTop.x + this.distanceRight, leftBottom.y + rb));
                        break;
                    }
                    case ArchType.Pointed: { // two intersecting arcs with radius equal to shape width
                        // Each of the two arcs gets half the segment count as its vertex count.
                        double N = 0.5 * numberOfSegments;
                        Vector2 R = new Vector2(leftBottom.x - this.distanceLeft + 0.5 * breadth, leftBottom.y);
                        Vector2 T = new Vector2(leftBottom.x - this.distanceLeft, leftBottom.y + rb);
                        double theta = Util.Atan(rb / (0.5 * breadth));
                        // rm simplifies to ((breadth/2)² + rb²)/breadth, the radius of an arc
                        // centered on the springing line that runs from T through the bottom
                        // midpoint. Example: breadth 2 and rise 2 give rm = 2.5, tm = 1.5 and beta
                        // = atan(2/1.5) ≈ 0.927 rad. Sweeping beta about the center at T.x + 2.5
                        // from T reaches (T.x + 1, leftBottom.y), the apex.
                        double rm = 0.5 * T.GetDistanceTo(R) / Util.Cos(theta);
                        Vector2 L1 = new Vector2(T.x + rm, T.y);
                        double tm = 0.5 * breadth - (breadth - rm);
                        double alpha = Math.PI;
                        double beta = Util.Atan(rb / tm);
                        double delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            poly.AddPoint(new Vector2(L1.x + Util.Cos(alpha) * rm, L1.y + Util.Sin(alpha) * rm));
                            alpha += delta;
                        }
                        // R1 mirrors L1 about the midpoint, so the right arc starts at angle 2π -
                        // beta, exactly the apex, and climbs toward the right springing point.
                        Vector2 R1 = new Vector2(T.x + breadth - rm, T.y);
                        alpha = 2 * Math.PI - beta;
                        delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            // The MinVertexInterval argument is passed where a vertex may land on the previous
                            // one, at the arc joint and at the end point.
                            poly.AddPoint(new Vector2(R1.x + Util.Cos(alpha) * rm, R1.y + Util.Sin(alpha) * rm), (i == 0) ? MinVertexInterval : 0);
                            alpha += delta;
                        }
                        poly.AddPoint(new Vector2(rightTop.x + this.distanceRight, leftBottom.y + rb), MinVertexInterval);
                        break;
                    }
                }
            }
            // A flat top is added right to left, leading back toward the first bottom vertex when
            // the polygon closes.
            if (Util.NearZero(rt)) { // flat top
                poly.AddPoint(new Vector2(rightTop.x + this.distanceRight, rightTop.y), MinVertexInterval);
                poly.AddPoint(new Vector2(leftBottom.x - this.distanceLeft, rightTop.y), MinVertexInterval);
            }
            else {
                switch (this.archType) {
                    case ArchType.Segmental: {
                        // This uses the same sagitta formula as the bottom, but the center lies
                        // one radius below rightTop.y. The sweep is centered on straight up (π/2)
                        // and runs counterclockwise from right to left.
                        double radius = 0.5 * rt + breadth * breadth / (8 * rt);
                        double arc = 2 * Util.ASin(0.5 * breadth / radius);
                        Vector2 center = new Vector2(leftBottom.x - this.distanceLeft + 0.5 * breadth, rightTop.y - radius);
                        poly.AddPoint(new Vector2(rightTop.x + this.distanceRight, rightTop.y - rt), MinVertexInterval);
                        double delta = arc / numberOfSegments;
                        double alpha = 0.5 * Math.PI - 0.5 * arc + delta;
                        for (int i = 1; i < numberOfSegments; i++) {
                            poly.AddPoint(new Vector2(center.x + radius * Util.Cos(alpha), center.y + radius * Util.Sin(alpha)));
                            alpha += delta;
                        }
                        poly.AddPoint(new Vector2(leftBottom.x - this.distanceLeft, rightTop.y - rt), MinVertexInterval);
                        break;
                    }
                    case ArchType.ThreeCentered: {
                        // This mirrors the bottom three-centered case: the crown center R2 lies
                        // below the top midpoint, and the arcs are traced right, crown, then left,
                        // so the edge runs right to left.
                        double N = 0.25 * numberOfSegments;
                        double dist = 0.5 * breadth - rt;
                        Vector2 R = new Vector2(leftBottom.x - this.distanceLeft + 0.5 * breadth, rightTop.y);
                        Vector2 T = new Vector2(leftBottom.x - this.distanceLeft, rightTop.y - rt);
                        double theta = Util.Atan(rt / (0.5 * breadth));
                        double rm = (dist + 0.5 * (T.GetDistanceTo(R) - dist)) / Util.Sin(theta);
                        Vector2 R2 = new Vector2(R.x, R.y - rm);
                        double tm = (rm - rt) * Util.Tan(theta);
                        Vector2 L1 = new Vector2(R.x - tm, T.y);
                        Vector2 R1 = new Vector2(R.x + tm, T.y);
                        double rr = 0.5 * breadth - tm;
                        double alpha = 0;
                        double beta = 0.5 * Math.PI - theta;
                        double delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            // At angle 0 the right side arc gives the right springing point, which
                            // can coincide with the last bottom vertex when the two rises together
                            // equal the height.
                            poly.AddPoint(new Vector2(R1.x + Util.Cos(alpha) * rr, R1.y + Util.Sin(alpha) * rr), (i == 0) ? MinVertexInterval : 0);
                            alpha += delta;
                        }
                        alpha = 0.5 * Math.PI - theta;
                        beta = 2 * theta;
                        delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            poly.AddPoint(new Vector2(R2.x + Util.Cos(alpha) * rm, R2.y + Util.Sin(alpha) * rm));
                            alpha += delta;
                        }
                        beta = 0.5 * Math.PI - theta;
                        alpha = Math.PI - beta;
                        delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            poly.AddPoint(new Vector2(L1.x + Util.Cos(alpha) * rr, L1.y + Util.Sin(alpha) * rr));
                            alpha += delta;
                        }
                        poly.AddPoint(new Vector2(leftBottom.x - this.distanceLeft, rightTop.y - rt), MinVertexInterval);
                        break;
                    }
                    case ArchType.Pointed: {
                        // This mirrors the bottom pointed case, traced from the right springing
                        // point up to the apex and then down the left arc.
                        double N = 0.5 * numberOfSegments;
                        Vector2 R = new Vector2(leftBottom.x - this.distanceLeft + 0.5 * breadth, rightTop.y);
                        Vector2 T = new Vector2(leftBottom.x - this.distanceLeft, rightTop.y - rt);
                        double theta = Util.Atan(rt / (0.5 * breadth));
                        double rm = 0.5 * T.GetDistanceTo(R) / Util.Cos(theta);
                        // ML2 is the right arc's center, placed rm left of the right springing
                        // point, so angle 0 lands on that point.
                        Vector2 ML2 = new Vector2(T.x + breadth - rm, T.y);
                        double tm = 0.5 * breadth - (breadth - rm);
                        double alpha = 0;
                        // A zero tm would make rt/tm divide by zero, so the limiting 90° sweep is
                        // used instead.
                        double beta = (tm == 0) ? 0.5 * Math.PI : Util.Atan(rt / tm);
                        double delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            poly.AddPoint(new Vector2(ML2.x + Util.Cos(alpha) * rm, ML2.y + Util.Sin(alpha) * rm), (i == 0) ? MinVertexInterval : 0);
                            alpha += delta;
                        }
                        Vector2 L1 = new Vector2(T.x + rm, T.y);
                        alpha = Math.PI - beta;
                        delta = beta / N;
                        for (int i = 0; i < N; i++) {
                            // The last vertex can coincide with the closing springing point, so MinVertexInterval
                            // is applied there as well.
                            poly.AddPoint(new Vector2(L1.x + Util.Cos(alpha) * rm, L1.y + Util.Sin(alpha) * rm), (i == 0 || i == N - 1) ? MinVertexInterval : 0);
                            alpha += delta;
                        }
                        poly.AddPoint(new Vector2(leftBottom.x - this.distanceLeft, rightTop.y - rt), MinVertexInterval);
                        break;
                    }
                }
            }
            // Each clip rectangle reaches 1 unit past the widened outline below, above and
            // outward, and stops exactly at a box side. The difference therefore keeps only the
            // part between leftBottom.x and rightTop.x.
            if (!Util.NearZero(this.distanceLeft) || !Util.NearZero(this.distanceRight)) {
                Poly2List clipPolygons = new Poly2List(2);
                if (!Util.NearZero(this.distanceLeft)) {
                    Poly2 p = new Poly2();
                    p.Closed = true;
                    p.Points.Add(new Vector2(leftBottom.x - this.distanceLeft - 1, leftBottom.y - 1));
                    p.Points.Add(new Vector2(leftBottom.x, leftBottom.y - 1));
                    p.Points.Add(new Vector2(leftBottom.x, rightTop.y + 1));
                    p.Points.Add(new Vector2(leftBottom.x - this.distanceLeft - 1, rightTop.y + 1));
                    clipPolygons.Add(p);
                }
                if (!Util.NearZero(this.distanceRight)) {
                    Poly2 p = new Poly2();
                    p.Closed = true;
                    p.Points.Add(new Vector2(rightTop.x, leftBottom.y - 1));
                    p.Points.Add(new Vector2(rightTop.x + this.distanceRight + 1, leftBottom.y - 1));
                    p.Points.Add(new Vector2(rightTop.x + this.distanceRight + 1, rightTop.y + 1));
                    p.Points.Add(new Vector2(rightTop.x, rightTop.y + 1));
                    clipPolygons.Add(p);
                }
                // Only a single valid clipped polygon replaces the outline. A null result, or one
                // with zero or several polygons, or an invalid single polygon, leaves the widened
                // outline uncut in the contour.
                Poly2List polys = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(poly), clipPolygons);
                if (polys != null && polys.Count == 1) {
                    if (polys[0].IsValid) {
                        polys[0].Points.RemoveDuplicates(MinVertexInterval, true);
                        this.contour.Points.AddRange(polys[0].Points);
                    }
                    else {
                        this.contour.Points.AddRange(poly.Points);
                    }
                }
                else {
                    this.contour.Points.AddRange(poly.Points);
                }
            }
            else {
                this.contour.Points.AddRange(poly.Points);
            }
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets or sets shape type
        /// </summary>
        /// <value>The shape type</value>
        public ArchType Type {
            // A new type takes effect only at the next Compute.
            get { return this.archType; }
            set { this.archType = value; }
        }

        /// <summary>
        /// Gets or sets arch sagitta at the top
        /// </summary>
        /// <value>The shape sagitta at the top</value>
        public double ArchRiseTop {
            // Compute overwrites this with a default when both rises are exactly zero. Values too
            // large for the box are clamped only inside Compute, never here.
            get { return this.archRiseTop; }
            set { this.archRiseTop = value; }
        }

        /// <summary>
        /// Gets or sets arch sagitta at the bottom
        /// </summary>
        /// <value>The shape sagitta at the bottom</value>
        public double ArchRiseBottom {
            // Zero gives a flat bottom edge; any stored value is clamped only inside Compute.
            get { return this.archRiseBottom; }
            set { this.archRiseBottom = value; }
        }

        /// <summary>
        /// Gets or sets distance on the left
        /// </summary>
        /// <value>The distance on the left</value>
        public double DistanceLeft {
            // Values below -1e-5 are accepted here but make Compute throw.
            get { return this.distanceLeft; }
            set { this.distanceLeft = value; }
        }

        /// <summary>
        /// Gets or sets distance on the right
        /// </summary>
        /// <value>The distance on the right</value>
        public double DistanceRight {
            get { return this.distanceRight; }
            set { this.distanceRight = value; }
        }
        #endregion

        #region Protected Internal Methods
        /// <summary>
        /// Internal method that returns the number of segments that discretize the shape
        /// </summary>
        protected virtual int GetNumberOfSegments() {
            // With these constants the result is 32 with no side distances, 48 with one and 64
            // with both. The arcs span the widened breadth, so the added segments keep vertices in
            // the part left after clipping. An override changes every arc's vertex count, since
            // the three-centered and pointed cases divide this value by four and by two.
            int number = SegmentCount;
            if (!Util.NearZero(this.distanceLeft)) {
                number += SegmentsPerSide;
            }
            if (!Util.NearZero(this.distanceRight)) {
                number += SegmentsPerSide;
            }
            return number;
        }
        #endregion
    }
}
