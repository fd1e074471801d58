/*
 * Models an eaves cap: a crease tied to the first crease of its section, whose eaves height,
 * overhang and pitch are stored as offsets from that parent crease. The EavesHeight, Overhang and
 * PitchRelative properties convert between absolute values and these offsets, so the cap moves
 * along when the parent crease changes. Compute works only when the create flag is set. It adjusts
 * the offsets, sets the layer height through GetHeightAboutWall, finds the section width by
 * intersecting the cap's wall line with the parent's, and recomputes the battens. CreateRafterView
 * then traces the rafter outline from these values into a polygon.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.BatiRoof.SectionPair;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;

namespace Brivelin.AECPlus.BatiRoof {
    /// <summary>
    /// GetObjectData adds only the create flag to what the base writes; the eaves height and
    /// overhang offsets are not among the serialized values.
    /// </summary>
    [Serializable]
    public class EavesCap : Crease, ICloneable, ISerializable, ICyDialogDefaultsProvider {
        #region Variables (only in genCode region)

        /// <summary>
        /// Eaves tile available
        /// </summary>
        private bool mCreateEavesCap;

        /// <summary>
        /// Height of the eaves tile (z-Position)
        /// </summary>
        private double mEavesHeight = 0.0;

        /// <summary>
        /// length of tile (base area)
        /// </summary>
        private double mOverhang = 0.0;

        #endregion

        #region class lifecycle

        /// <summary>
        /// The setters below read ParentCrease, which is ParentSection.RoofCreases[0], so that
        /// crease must already exist here. They store offsets: with a parent eaves height of -0.5,
        /// setting EavesHeight to -0.7 keeps -0.2 in mEavesHeight.
        /// </summary>
        public EavesCap(Section parentSection)
            : base(parentSection) {
            PitchRelative = Util.DegreesToRadians(15.0);
            EavesHeight = -0.7;
            Overhang = 2.0;
        }

        /// <summary>
        /// The raw offsets are copied, not the absolute values, so the clone's absolute values are
        /// measured from the parent crease it resolves to.
        /// </summary>
        public EavesCap(EavesCap source)
            : base(source) {
            // CreateEavesCap and Tag are copied here, together with the relative offsets.
            CopyValues(this, source);
            mEavesHeight = source.mEavesHeight;
            mOverhang = source.mOverhang;
        }

        protected EavesCap(SerializationInfo info, StreamingContext context)
            : base(info, context) {
            mCreateEavesCap = (bool) info.GetValue("mCreateEavesCap", typeof(bool));
        }

        public override object Clone() {
            return (new EavesCap(this));
        }

        /// <summary>
        /// Reads the base defaults first, then the "Eaves Cap" sub-category. Height, overhang and
        /// pitch are set through the relative properties, so the absolute values from the config
        /// become offsets against the current parent crease. Absent or null options fall back to
        /// the constructor defaults, and the result is false only when there is no config category.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs) {
            base.ReadDefaults(eventArgs);
            var configCategory = eventArgs.ConfigCategory;
            var result = true;
            if (configCategory != null) {
                var subCategory = configCategory.FindCategory("Eaves Cap");
                if (subCategory != null) {
                    var option = subCategory.Options["CreateEavesCap"];
                    if (option != null && option.Value != null) {
                        mCreateEavesCap = (bool) option.Value;
                    }
                    else {
                        mCreateEavesCap = false;
                    }
                    option = subCategory.Options["EavesHeight"];
                    if (option != null && option.Value != null) {
                        EavesHeight = (double) option.Value;
                    }
                    else {
                        EavesHeight = -0.7;
                    }
                    option = subCategory.Options["Overhang"];
                    if (option != null && option.Value != null) {
                        Overhang = (double) option.Value;
                    }
                    else {
                        Overhang = 2.0;
                    }
                    option = subCategory.Options["PitchRelative"];
                    if (option != null && option.Value != null) {
                        PitchRelative = (double) option.Value;
                    }
                    else {
                        PitchRelative = Util.DegreesToRadians(15.0);
                    }
                }
            }
            else
                result = false;
            return result;
        }

        /// <summary>
        /// Writes the absolute values read through the properties, under the names that
        /// ReadDefaults reads back, after the base class has written its own defaults.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs) {
            var result = base.WriteDefaults(eventArgs);
            result = true;
            var configCategory = eventArgs.ConfigCategory;
            if (configCategory != null) {
                var subCategory = configCategory.FindCategory("Eaves Cap");
                if (subCategory == null) {
                    subCategory = new CyConfigCategory("Eaves Cap");
                    var index = configCategory.Categories.Add(subCategory);
                }
                var option = subCategory.Options["CreateEavesCap", true];
                if (option != null) option.Value = mCreateEavesCap;
                option = subCategory.Options["EavesHeight", true];
                if (option != null) option.Value = EavesHeight;
                option = subCategory.Options["Overhang", true];
                if (option != null) option.Value = Overhang;
                option = subCategory.Options["PitchRelative", true];
                if (option != null) option.Value = PitchRelative;
            }
            else
                result = false;
            return result;
        }

        #endregion

        #region ISerializable overrides (normally filled per genCode)

        public override void GetObjectData(SerializationInfo info, StreamingContext context) {
            base.GetObjectData(info, context);
            info.AddValue("mCreateEavesCap", mCreateEavesCap);
        }

        #endregion

        #region Events (only in genCode region)

        #endregion

        #region General Methods (only in genCode region)

        /// <summary>
        /// a is the destination and b the source. Only the flag and the tag are copied, and nothing
        /// happens when either is null; the overrides below pass null when the other crease is not
        /// an EavesCap.
        /// </summary>
        public static void CopyValues(EavesCap a, EavesCap b) {
            if ((a == null) || (b == null)) {
                return;
            }
            a.CreateEavesCap = b.CreateEavesCap;
            a.Tag = b.Tag;
        }

        /// <summary>
        /// Goes through src.CopyValuesTo, so both the base crease values and the cap values are
        /// copied by the override below.
        /// </summary>
        public void CopyValuesFrom(EavesCap src) {
            src.CopyValuesTo(this);
        }

        public override void CopyValuesTo(RoofCrease destination) {
            base.CopyValuesTo(destination);
            CopyValues(destination as EavesCap, this);
        }

        public override void CopyValuesFrom(RoofCrease source) {
            base.CopyValuesFrom(source);
            CopyValues(this, source as EavesCap);
        }

        /// <summary>
        /// Projects the eaves height along the cap pitch over the horizontal distance from the
        /// eaves point. Example: LayerDistance 0 (as Compute sets it), Overhang 2.0, Pitch 15° and
        /// EavesHeight -0.7 give L = -2.0 and a result of -0.7 - tan(15°)·(-2.0) ≈ -0.7 + 0.536 =
        /// -0.164.
        /// </summary>
        public override double GetHeightAboutWall() {
            var L = LayerDistance - Overhang;
            return (EavesHeight - (Util.Tan(Pitch) * L));
        }

        /// <summary>
        /// Returns false and leaves poly untouched when no cap is to be created. Otherwise poly is
        /// refilled with the rafter outline in this order: the foot point on the top line, the cut
        /// points at the foot, then the bottom and top points at the ridge end. The result is
        /// handed to PairMath.MirroringHor with bMirrow and dPos.
        /// </summary>
        public override bool CreateRafterView(double dPos, bool bMirrow, Poly2 poly, double deltaOverhang, Crease oppositeCrease) {
            if (mCreateEavesCap) {
                var dCos = Util.Cos(Pitch);
                var rasterHeight = 90.0;
                var lenSpike = 0.01;
                // The spike length is the rafter head distance, but 0.01 is used whenever the head
                // distance is 0.01 or less.
                if (Rafter.HeadDistance > 0.01) lenSpike = Rafter.HeadDistance;
                rasterHeight = GetCutAngle(Rafter.CutType1, Rafter.CutAngle1);
                long n = 0;
                var cMember = new Line2();
                var spikeLine = new Line2();
                var larrLineList3 = new Line2();
                var larrLineList4 = new Line2();
                var larrLineList5 = new Line2();
                // The foot adds at most three points and the ridge end at most two, so at most
                // five of the eight slots are used; n counts the filled ones.
                var larrPointList = new Vector2[8];
                // Top line of the rafter: it starts at the layer height at x 0 and runs 100 units
                // along the cap pitch, so it is long enough for the intersections below.
                cMember.p1.x = 0.0;
                cMember.p1.y = LayerHeight;
                cMember.p2.x = cMember.p1.x + 100.0 * Util.Cos(Pitch);
                cMember.p2.y = cMember.p1.y + 100.0 * Util.Sin(Pitch);
                spikeLine.p1.x = 0.0;
                // The bottom line runs parallel to the top line. Dividing the rafter depth by
                // cos(Pitch) turns it into a vertical offset: a depth of 0.2 at 30° gives 0.2 /
                // 0.866 ≈ 0.231.
                spikeLine.p1.y = LayerHeight - (Rafter.Height / dCos);
                spikeLine.p2.x = spikeLine.p1.x + 100.0 * Util.Cos(Pitch);
                spikeLine.p2.y = spikeLine.p1.y + 100.0 * Util.Sin(Pitch);
                var tmpLn3Start = new Vector2();
                // The foot lies at the end of the overhang, moved further by deltaOverhang; a
                // vertical line at that x, cut with the top line, gives the first point.
                var larrLn5Start = LayerDistance - Overhang - deltaOverhang;
                cMember.IntersectLine(new Line2(larrLn5Start, 1.0, larrLn5Start, 0.0), tmpLn3Start);
                larrPointList[0] = new Vector2(tmpLn3Start);
                n++;
                var d = new Vector2();
                d.x = larrPointList[0].x + lenSpike * Util.Cos(Util.DegreesToRadians(rasterHeight));
                d.y = larrPointList[0].y + lenSpike * Util.Sin(Util.DegreesToRadians(rasterHeight));
                larrLineList3 = new Line2(new Vector2(larrPointList[0]), new Vector2(d));
                // This is the signed distance of the spike end d from the top line, negated and
                // divided by 100; the check below compares it with the rafter height.
                var rasterSpikeLength = -cMember.GetDistanceTo(d);
                rasterSpikeLength = rasterSpikeLength / 100.0;
                // A second cut is drawn only when a second cut type is set, the first cut is not
                // horizontal, and more than 1e-3 of rafter depth remains below the spike.
                // Otherwise the spike itself is extended down to the bottom line.
                if ((Rafter.CutType2 != eRafterCutType.eNoCut) 
                    && (Rafter.CutType1 != eRafterCutType.eHorizontal)) {
                    if ((Rafter.Height - rasterSpikeLength) > 1e-3) {
                        double dRasterCutAngle;
                        if (Rafter.CutType2 == eRafterCutType.eHorizontal) {
                            dRasterCutAngle = 0.0;
                        }
                        else {
                            // Pitch minus the second cut angle; the value passes through degrees
                            // and back, so the result stays in radians.
                            dRasterCutAngle = Util.DegreesToRadians(Util.RadiansToDegrees(Pitch) - Util.RadiansToDegrees(Rafter.CutAngle2));
                        }
                        larrLineList4 = new Line2();
                        larrLineList4.p1.x = larrLineList3.p2.x;
                        larrLineList4.p1.y = larrLineList3.p2.y;
                        larrLineList4.p2.x = larrLineList4.p1.x + 1.0 * Util.Cos(dRasterCutAngle);
                        larrLineList4.p2.y = larrLineList4.p1.y + 1.0 * Util.Sin(dRasterCutAngle);
                        larrPointList[n] = new Vector2(larrLineList3.p2);
                        n++;
                        if (larrLineList4.IntersectLine(spikeLine, tmpLn3Start) != Line2.IntersectLineResult.None) {
                            larrPointList[n] = new Vector2(tmpLn3Start);
                            n++;
                        }
                    }
                    else {
                        if (larrLineList3.IntersectLine(spikeLine, tmpLn3Start) != Line2.IntersectLineResult.None) {
                            larrPointList[n] = new Vector2(tmpLn3Start);
                            n++;
                        }
                    }
                }
                else {
                    if (larrLineList3.IntersectLine(spikeLine, tmpLn3Start) != Line2.IntersectLineResult.None) {
                        larrPointList[n] = new Vector2(tmpLn3Start);
                        n++;
                    }
                }
                // For a vertical ridge, the end line starts where the top line meets the vertical
                // at LayerDistance + SectionWidth. Unless the parent pitch is close to 90°, that
                // line is then turned to follow the parent crease pitch.
                if (RafterRidgeType == eRafterRidgeType.eVertial) {
                    var larrLn5End = LayerDistance + SectionWidth;
                    larrLineList5 = new Line2(larrLn5End, 0.0, larrLn5End, 1.0);
                    var tmpLn4Start = new Vector2();
                    cMember.IntersectLine(larrLineList5, tmpLn4Start);
                    var tmpDouble = ParentCrease.Pitch;
                    if (Math.Abs(Util.Cos(tmpDouble)) > 1e-5) {
                        larrLineList5 = new Line2(tmpLn4Start, new Vector2(tmpLn4Start.x + 1.0 * Util.Cos(tmpDouble), tmpLn4Start.y + 1.0 * Util.Sin(tmpDouble)));
                    }
                }
                else {
                    // Any other ridge type is set to eNone on this crease as a side effect of
                    // drawing, and the end is a vertical line moved back by the section's ridge
                    // cut projection.
                    RafterRidgeType = eRafterRidgeType.eNone;
                    var larrLn5End = LayerDistance + SectionWidth - ParentSection.RafterRidgeCutProjection;
                    larrLineList5 = new Line2(larrLn5End, 0.0, larrLn5End, 100.0);
                }
                // The bottom point is added before the top point, so the outline runs back toward
                // the foot point.
                if (spikeLine.IntersectLine(larrLineList5, tmpLn3Start) != Line2.IntersectLineResult.None) {
                    larrPointList[n] = new Vector2(tmpLn3Start);
                    n++;
                }
                if (cMember.IntersectLine(larrLineList5, tmpLn3Start) != Line2.IntersectLineResult.None) {
                    larrPointList[n] = new Vector2(tmpLn3Start);
                    n++;
                }
                poly.Points.Clear();
                for (long i = 0; i < n; i++) {
                    var idx = poly.Points.Add(new Vector2(larrPointList[i].x, larrPointList[i].y));
                }
                // The first point is tagged with this cap and the second with the rafter's tag.
                poly.Points[0].Tag = this;
				poly.Points[1].Tag = Rafter.Tag;
                PairMath.MirroringHor(bMirrow, dPos, poly);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Works only when the create flag is set. A near-zero height offset is set to 0.0, and an
        /// overhang offset below 0.04 is raised to 0.05. Example: with a parent overhang of 0.5, an
        /// Overhang of 0.52 (offset 0.02) becomes 0.55.
        /// </summary>
        public void Compute() {
            if (mCreateEavesCap == true) {
                if (Math.Abs(mEavesHeight) < 1e-5) {
                    mEavesHeight = 0.0;
                }
                if (mOverhang < 0.04) {
                    mOverhang = 0.05;
                }
                // LayerDistance has to be zeroed before GetHeightAboutWall runs, because that
                // method uses it as the start of the slope distance.
                LayerDistance = 0.0;
                LayerHeight = GetHeightAboutWall();
                var cMember = GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false);
                var creaseOutsideWall = ParentCrease.GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false);
                var creaseWallIntersection = new Vector2();
                // The section width is the x coordinate where the cap's wall line meets the parent
                // crease's wall line, or 0.0 when the two lines do not intersect.
                if (cMember.IntersectLine(creaseOutsideWall, creaseWallIntersection) != Line2.IntersectLineResult.None) {
                    SectionWidth = creaseWallIntersection.x;
                }
                else {
                    SectionWidth = 0.0;
                }
                Battens.Compute();
            }
        }

        /// <summary>
        /// Intersect current crease with parent crease
        /// </summary>
        /// <returns></returns>
        public Vector2 IntersectOnCrease() {
            // Returns (0,0) when the eave lines of this crease and of the parent crease do not
            // intersect.
            var creaseEaveIntersection = new Vector2();
            var correspondingCrease = GetCreaseLine(eDirectionLineRefPoint.eEavePoint, false);
            if (ParentCrease.GetCreaseLine(eDirectionLineRefPoint.eEavePoint, false).IntersectLine(correspondingCrease, creaseEaveIntersection) != Line2.IntersectLineResult.None)
                return creaseEaveIntersection;
            else return new Vector2(0.0, 0.0);
        }

        public void Init(Section parentSection) {
            ParentSection = parentSection;
        }

        #endregion

        #region Internally used Methods (only in genCode region)

        #endregion

        #region Main Properties (only in genCode region)

        public bool CreateEavesCap {
            get { return mCreateEavesCap; }
            set { mCreateEavesCap = value; }
        }

        public double PitchRelative {
            // The value tells how much flatter the cap is than its parent: a parent pitch of 45°
            // with PitchRelative 15° gives a cap pitch of 30°.
            get { return ParentCrease.Pitch - Pitch; }
            set { Pitch = ParentCrease.Pitch - value; }
        }

        public double EavesHeight {
            get { return mEavesHeight + ParentCrease.EavesHeight; }
            set { mEavesHeight = value - ParentCrease.EavesHeight; }
        }

        public override double Overhang {
            get { return mOverhang + ParentCrease.Overhang; }
            set { mOverhang = value - ParentCrease.Overhang; }
        }
        #endregion

        #region Link Properties (only in genCode region)

        public Crease ParentCrease {
            // Resolved on every access from the section's first roof crease; the as-cast gives
            // null when that crease is not a Crease.
            get { return ParentSection.RoofCreases[0] as Crease; }
        }

        #endregion
    }
}
