using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyNcStruct.Lib3D;

using GarmeZo;
using Brivelin.CyAEC.Elements.Openings;

namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// One crease (a break of the slope) of a roof section, from the eaves up: its type, height,
    /// pitch and overhang, the rafter, cornice and purlins on it, and the roof windows placed in
    /// it. The roof engine's crease built from it is kept in CreaseReference.
    /// </summary>
    [Serializable]
    public class RoofCrease : ICloneable, ISerializable, ICyDialogDefaultsProvider
    {
        #region Variables Definition

        eCreaseTyp mTyp = eCreaseTyp.Linear;
        double mHeight;
        // Pitch in radians; PI / 4 is 45 degrees.
        double mPitch = Math.PI / 4;
        double mOverhang = 0.5;
        double mProjection;
        double mFixWidth;
        double mConstructionThickness;
        double mRoofCladdingThickness;
        double mFloorHeightPreset;
        double mCentrePurlinHeightBE;
        double mCollarBeamHeightBE;
        double mCollarBeamWidth = 0.08;
        double mCollarBeamHeight = 0.16;
        eCollarBeamPos mCollarBeamOpt = eCollarBeamPos.BothSides;
        eRafterRidgeType mRafterRidgeType;
        // Components switched off (RoofComponentType values as bits); all are used by default.
        int mUnusedComponents;

        RafterProperties mRafter = new RafterProperties();
        PrincipalCorniceProperties mCornice = new PrincipalCorniceProperties();
        TemplatePurlinCollection mPurlins = new TemplatePurlinCollection();

        RoofSection mParentSection;
        [NonSerialized]
        GarmeZoCreaseBase mCreaseReference;
        [NonSerialized]
        BaseObjectCollList mRoofWindowList;
        [NonSerialized]
        RayXYZArray mRafterAxisField;
        // The crease's surfaces in crease coordinates (CalculatePolygons), from which the rafters are laid.
        [NonSerialized]
        Poly3List mLocalPolygons;

        #endregion

        #region Constructor Methods

        public RoofCrease(RoofSection parentSection)
        {
            mParentSection = parentSection;
        }

        /// <summary>
        /// Copies the values and the parent section; the engine crease, the window list and the
        /// rafter axes belong to the source's last computation and are not copied.
        /// </summary>
        public RoofCrease(RoofCrease source)
        {
            mParentSection = source.mParentSection;
            CopyFields(this, source);
        }

        /// <summary>
        /// Reads the keys written by GetObjectData. The parent section is not stored; the section
        /// sets it after loading.
        /// </summary>
        protected RoofCrease(SerializationInfo info, StreamingContext context)
        {
            mTyp = (eCreaseTyp)info.GetValue("Typ", typeof(eCreaseTyp));
            mHeight = info.GetDouble("Height");
            mPitch = info.GetDouble("Pitch");
            mOverhang = info.GetDouble("Overhang");
            mProjection = info.GetDouble("Projection");
            mFixWidth = info.GetDouble("FixWidth");
            mConstructionThickness = info.GetDouble("ConstructionThickness");
            mRoofCladdingThickness = info.GetDouble("RoofCladdingThickness");
            mFloorHeightPreset = info.GetDouble("FloorHeightPreset");
            mCentrePurlinHeightBE = info.GetDouble("CentrePurlinHeightBE");
            mCollarBeamHeightBE = info.GetDouble("CollarBeamHeightBE");
            mCollarBeamWidth = info.GetDouble("CollarBeamWidth");
            mCollarBeamHeight = info.GetDouble("CollarBeamHeight");
            mCollarBeamOpt = (eCollarBeamPos)info.GetValue("CollarBeamOpt", typeof(eCollarBeamPos));
            mRafterRidgeType = (eRafterRidgeType)info.GetValue("RafterRidgeType", typeof(eRafterRidgeType));
            mUnusedComponents = info.GetInt32("UnusedComponents");
            mRafter = (RafterProperties)info.GetValue("Rafter", typeof(RafterProperties));
            mCornice = (PrincipalCorniceProperties)info.GetValue("Cornice", typeof(PrincipalCorniceProperties));
            mPurlins = (TemplatePurlinCollection)info.GetValue("Purlins", typeof(TemplatePurlinCollection));
        }

        #endregion

        #region ICloneable Members

        public virtual object Clone()
        { return new RoofCrease(this); }

        #endregion

        #region ISerializable Members

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("Typ", mTyp);
            info.AddValue("Height", mHeight);
            info.AddValue("Pitch", mPitch);
            info.AddValue("Overhang", mOverhang);
            info.AddValue("Projection", mProjection);
            info.AddValue("FixWidth", mFixWidth);
            info.AddValue("ConstructionThickness", mConstructionThickness);
            info.AddValue("RoofCladdingThickness", mRoofCladdingThickness);
            info.AddValue("FloorHeightPreset", mFloorHeightPreset);
            info.AddValue("CentrePurlinHeightBE", mCentrePurlinHeightBE);
            info.AddValue("CollarBeamHeightBE", mCollarBeamHeightBE);
            info.AddValue("CollarBeamWidth", mCollarBeamWidth);
            info.AddValue("CollarBeamHeight", mCollarBeamHeight);
            info.AddValue("CollarBeamOpt", mCollarBeamOpt);
            info.AddValue("RafterRidgeType", mRafterRidgeType);
            info.AddValue("UnusedComponents", mUnusedComponents);
            info.AddValue("Rafter", mRafter);
            info.AddValue("Cornice", mCornice);
            info.AddValue("Purlins", mPurlins);
        }

        #endregion

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Reads the crease values from the given category; a missing or empty option keeps the
        /// current value. Rafter and cornice read their own sub-categories. Returns false when no
        /// category is given.
        /// </summary>
        public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
                return false;

            CyConfigOption option = category.Options["Typ"];
            if ((option != null) && (option.Value != null)) mTyp = (eCreaseTyp)option.Value;
            option = category.Options["Height"];
            if ((option != null) && (option.Value != null)) mHeight = (double)option.Value;
            option = category.Options["Pitch"];
            if ((option != null) && (option.Value != null)) mPitch = (double)option.Value;
            option = category.Options["Overhang"];
            if ((option != null) && (option.Value != null)) Overhang = (double)option.Value;
            option = category.Options["Projection"];
            if ((option != null) && (option.Value != null)) mProjection = (double)option.Value;
            option = category.Options["CollarBeamOpt"];
            if ((option != null) && (option.Value != null)) mCollarBeamOpt = (eCollarBeamPos)option.Value;
            option = category.Options["UnusedComponents"];
            if ((option != null) && (option.Value != null)) mUnusedComponents = (int)option.Value;

            bool b1 = mRafter.ReadDefaults(eventArgs);
            bool b2 = mCornice.ReadDefaults(eventArgs);
            return true;
        }

        /// <summary>
        /// Writes the crease values into the given category, creating missing options.
        /// </summary>
        public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
                return false;

            CyConfigOption option = category.Options["Typ", true];
            if (option != null) option.Value = (int)mTyp;
            option = category.Options["Height", true];
            if (option != null) option.Value = mHeight;
            option = category.Options["Pitch", true];
            if (option != null) option.Value = mPitch;
            option = category.Options["Overhang", true];
            if (option != null) option.Value = mOverhang;
            option = category.Options["Projection", true];
            if (option != null) option.Value = mProjection;
            option = category.Options["CollarBeamOpt", true];
            if (option != null) option.Value = (int)mCollarBeamOpt;
            option = category.Options["UnusedComponents", true];
            if (option != null) option.Value = mUnusedComponents;

            bool b1 = mRafter.WriteDefaults(eventArgs);
            bool b2 = mCornice.WriteDefaults(eventArgs);
            return true;
        }

        #endregion

        #region Fields Description

        public eCreaseTyp Typ
        {
            get { return mTyp; }
            set { mTyp = value; }
        }

        /// <summary>
        /// Height of the crease's lower end above the roof's level.
        /// </summary>
        public double Height
        {
            get { return mHeight; }
            set { mHeight = value; }
        }

        /// <summary>
        /// Pitch in radians; PI / 2 makes the crease a vertical gable (a verge).
        /// </summary>
        public double Pitch
        {
            get { return mPitch; }
            set { mPitch = value; }
        }

        /// <summary>
        /// Horizontal overhang beyond the crease's lower end.
        /// </summary>
        public virtual double Overhang
        {
            get { return mOverhang; }
            set { mOverhang = value; }
        }

        public double Projection
        {
            get { return mProjection; }
            set { mProjection = value; }
        }

        /// <summary>
        /// Eaves height: the height lowered by the overhang at the pitch; for example height 3,
        /// 45 degrees and overhang 0.5 give 2.5. A verge ignores the overhang. Setting it moves
        /// the overhang so the eaves reach the value (a verge or a flat crease keeps it).
        /// </summary>
        public virtual double EavesHeight
        {
            get
            {
                if (IsVerge)
                    return mHeight;
                return mHeight - Util.Tan(mPitch) * mOverhang;
            }
            set
            {
                double tan = Util.Tan(mPitch);
                if (IsVerge || Util.Abs(tan) < 1E-08)
                    return;
                Overhang = (mHeight - value) / tan;
            }
        }

        /// <summary>
        /// True for a vertical crease (cos of the pitch near 0), as the roof engine counts it.
        /// </summary>
        public bool IsVerge
        {
            get { return Util.Abs(Util.Cos(mPitch)) < 0.001; }
        }

        /// <summary>
        /// Fixed horizontal width of the crease (used by dormer wings and one-section roofs).
        /// </summary>
        public double FixWidth
        {
            get { return mFixWidth; }
            set { mFixWidth = value; }
        }

        public double ConstructionThickness
        {
            get { return mConstructionThickness; }
            set { mConstructionThickness = value; }
        }

        public double RoofCladdingThickness
        {
            get { return mRoofCladdingThickness; }
            set { mRoofCladdingThickness = value; }
        }

        public double FloorHeightPreset
        {
            get { return mFloorHeightPreset; }
            set { mFloorHeightPreset = value; }
        }

        public double CentrePurlinHeightBE
        {
            get { return mCentrePurlinHeightBE; }
            set { mCentrePurlinHeightBE = value; }
        }

        public double CollarBeamHeightBE
        {
            get { return mCollarBeamHeightBE; }
            set { mCollarBeamHeightBE = value; }
        }

        public eCollarBeamPos CollarBeamOpt
        {
            get { return mCollarBeamOpt; }
            set { mCollarBeamOpt = value; }
        }

        public eRafterRidgeType RafterRidgeType
        {
            get { return mRafterRidgeType; }
            set { mRafterRidgeType = value; }
        }

        public RafterProperties Rafter
        {
            get { return mRafter; }
            set { mRafter = value; }
        }

        public PrincipalCorniceProperties Cornice
        {
            get { return mCornice; }
            set { mCornice = value; }
        }

        /// <summary>
        /// The centre purlins on this crease, from the eaves up.
        /// </summary>
        public TemplatePurlinCollection Purlins
        {
            get { return mPurlins; }
        }

        public RoofSection ParentSection
        {
            get { return mParentSection; }
            set { mParentSection = value; }
        }

        /// <summary>
        /// The roof the parent section belongs to; null when the section has none yet.
        /// </summary>
        public AECRoofElement ParentRoof
        {
            get
            {
                if (mParentSection == null)
                    return null;
                return mParentSection.ParentObject as AECRoofElement;
            }
        }

        /// <summary>
        /// The roof engine's crease last built from this one (by CreateGarmeZoCrease); null before.
        /// </summary>
        public GarmeZoCreaseBase CreaseReference
        {
            get { return mCreaseReference; }
            set { mCreaseReference = value; }
        }

        /// <summary>
        /// The frame of the crease's roof plane (its roof engine crease's); null before one is built.
        /// </summary>
        public Matrix34 GetMatrix()
        {
            return mCreaseReference == null ? null : mCreaseReference.ComputeMatrix();
        }

        /// <summary>
        /// The normal of the crease's roof plane; null before the engine crease is built.
        /// </summary>
        public Vector3 GetCreaseNormal()
        {
            Matrix34 matrix = GetMatrix();
            return matrix == null ? null : matrix.MultNormal(new Vector3(0.0, 0.0, 1.0));
        }

        /// <summary>
        /// Moves the rafter axes with the roof.
        /// </summary>
        public void Transform(Matrix4 m)
        {
            if (mRafterAxisField == null)
                return;
            foreach (RayXYZ ray in mRafterAxisField.Rays)
            {
                Vector3 end = ray.End;
                ray.Org.Transform(m);
                end.Transform(m);
                ray.Dir = end - ray.Org;
            }
        }

        /// <summary>
        /// Takes the crease's surfaces into crease coordinates (x along the eaves, y up the slope),
        /// each point tagged with its roof edge, for the rafter layout.
        /// </summary>
        public void CalculatePolygons()
        {
            mLocalPolygons = null;
            Matrix34 matrix = GetMatrix();
            if (matrix == null)
                return;
            Matrix34 toLocal = Matrix34.Invert(matrix);
            mLocalPolygons = new Poly3List();
            for (int i = 0; i < mCreaseReference.GetSurfaceCount(); i++)
            {
                GarmeZoSurface surface = mCreaseReference.GetSurface(i);
                if (surface == null)
                    continue;
                Poly3 local = new Poly3();
                foreach (Vector3 point in surface.Points)
                {
                    Vector3 p = toLocal.MultPoint(point);
                    p.Tag = point as GarmeZoEdge;
                    local.Points.Add(p);
                }
                mLocalPolygons.Add(local);
            }
        }

        /// <summary>
        /// Lays the rafters (RafterAxisField): lines up the slope, at most the rafter's maximum
        /// distance apart, evenly spread over each surface between its sides less the head
        /// distance (at least half a rafter), clipped to the surface; each axis carries the pair of
        /// roof edges it ends at (A.BeamEndEdges).
        /// </summary>
        public void CalculateCreaseParts()
        {
            mRafterAxisField = null;
            Matrix34 matrix = GetMatrix();
            if (matrix == null || mLocalPolygons == null)
                return;
            mRafterAxisField = new RayXYZArray();
            double half = 0.5 * GetWoodDimension(RoofComponentType.Rafter, false);
            double spacing = (mRafter != null && mRafter.MaxDistance > half) ? mRafter.MaxDistance : 0.8;
            double head = Math.Max(half, mRafter != null ? mRafter.HeadDistance : 0.0);
            foreach (Poly3 poly in mLocalPolygons)
            {
                Vector3List points = poly.Points;
                if (points.Count < 3)
                    continue;
                double xmin = double.MaxValue, xmax = double.MinValue;
                foreach (Vector3 p in points)
                {
                    xmin = Math.Min(xmin, p.x);
                    xmax = Math.Max(xmax, p.x);
                }
                double a = xmin + head, b = xmax - head;
                int count = b > a ? (int)Math.Ceiling((b - a) / spacing - 1E-09) : 0;
                for (int i = 0; i <= count; i++)
                {
                    double x = count == 0 ? 0.5 * (xmin + xmax) : a + i * (b - a) / count;
                    AddRafters(matrix, points, x);
                }
            }
        }

        // The pieces of the line x = const inside the polygon, as rafter axes in world coordinates.
        private void AddRafters(Matrix34 matrix, Vector3List points, double x)
        {
            System.Collections.Generic.List<double> ys = new System.Collections.Generic.List<double>();
            System.Collections.Generic.List<GarmeZoEdge> edges = new System.Collections.Generic.List<GarmeZoEdge>();
            for (int i = 0; i < points.Count; i++)
            {
                Vector3 p = points[i], q = points[(i + 1) % points.Count];
                if ((p.x <= x && q.x > x) || (q.x <= x && p.x > x))
                {
                    double y = p.y + (x - p.x) * (q.y - p.y) / (q.x - p.x);
                    int k = 0;
                    while (k < ys.Count && ys[k] < y)
                        k++;
                    ys.Insert(k, y);
                    edges.Insert(k, p.Tag as GarmeZoEdge);
                }
            }
            for (int k = 0; k + 1 < ys.Count; k += 2)
            {
                RayXYZ ray = new RayXYZ(true, matrix.MultPoint(x, ys[k], 0.0), matrix.MultPoint(x, ys[k + 1], 0.0));
                ray.Tag = new A.BeamEndEdges(edges[k], edges[k + 1]);
                mRafterAxisField.Add(ray);
            }
        }

        /// <summary>
        /// The outline around a roof window for the timber replacement: here the window's hole in
        /// the crease's surfaces, taken through MInv (world to crease) and then M where given.
        /// Null if the crease has no such hole.
        /// </summary>
        public virtual Poly3 GetReplacementPoly(Matrix34 M, Matrix34 MInv, BaseRoofWindow win)
        {
            if (mCreaseReference == null || win == null)
            {
                return null;
            }
            for (int i = 0; i < mCreaseReference.GetSurfaceCount(); i++)
            {
                GarmeZoSurface surface = mCreaseReference.GetSurface(i);
                if (surface == null || surface.Holes == null)
                {
                    continue;
                }
                foreach (Poly3 hole in surface.Holes)
                {
                    C1Poly3W tagged = hole as C1Poly3W;
                    if (tagged == null || tagged.Tag != win)
                    {
                        continue;
                    }
                    Poly3 poly = new Poly3(hole);
                    if (MInv != null)
                    {
                        poly.Transform(new Matrix4(MInv));
                    }
                    if (M != null)
                    {
                        poly.Transform(new Matrix4(M));
                    }
                    return poly;
                }
            }
            return null;
        }

        /// <summary>
        /// Moves the window holes of the crease's local surfaces (MInv: world to crease) to the
        /// rafters given in crease-local coordinates; each hole tagged with its window in turn.
        /// </summary>
        public bool ReplacementHoleMoveCoordinatesNearRafters(Matrix34 MInv, Poly3List surfaces, RayXYZArray locAxisRays)
        {
            foreach (GarmeZoSurface surface in surfaces)
            {
                if (surface.Holes == null)
                    continue;
                foreach (GarmeZoSurface hole in surface.Holes)
                {
                    if (hole.Tag is BaseRoofWindow)
                        ReplacementHoleMoveCoordinatesNearRafter(hole, locAxisRays);
                }
            }
            return true;
        }

        /// <summary>
        /// One window hole moved to the rafters: the plain crease leaves it as it is.
        /// </summary>
        protected virtual void ReplacementHoleMoveCoordinatesNearRafter(GarmeZoSurface winHole, RayXYZArray locAxisRays)
        {
        }

        /// <summary>
        /// The points of poly appended to the hole as its edges (closed).
        /// </summary>
        public static void ReplacementHoleAddEdges(Poly3 poly, GarmeZoSurface hole)
        {
            foreach (Vector3 p in poly.Points)
                hole.Add(new GarmeZoEdge(p.x, p.y, p.z, new GarmeZoEdgeInfo(hole, 0)));
            hole.Closed = true;
        }

        /// <summary>
        /// True if a rafter axis along local Y (crease-local rays) runs through the hole's width.
        /// </summary>
        public bool IsInsideReplacementPoints(Poly3 hole, RayXYZArray locAxisRays)
        {
            BBox3 box = hole.GetBBox();
            for (int i = 0; i < locAxisRays.Count; i++)
            {
                RayXYZ ray = locAxisRays.Item(i);
                if (Math.Abs(ray.Dir.x) <= 0.0001 && ray.Org.x > box.min.x && ray.Org.x < box.max.x)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The extra room the trimmers need around a window for its reveals over the trimmer
        /// height (as the window's UpdateReveals widens its profile): angled sides by the sine of
        /// their angle, a horizontal top or vertical bottom by the crease's pitch.
        /// </summary>
        public static void GetTrimmerSpaces(BaseRoofWindow win, double height, ref double left, ref double right, ref double top, ref double bottom)
        {
            BaseRoofWindowProperties props = win.RoofWindowProps;
            int[] types = props.RevealTypes;
            double[] angles = props.RevealAngles;
            double pitch = win.ParentRoofCrease.Pitch;
            left = types[(int)BaseRoofWindowProperties.RevealSide.Left] == 1 ? Util.Sin(angles[(int)BaseRoofWindowProperties.RevealSide.Left]) * height : 0.0;
            right = types[(int)BaseRoofWindowProperties.RevealSide.Right] == 1 ? Util.Sin(angles[(int)BaseRoofWindowProperties.RevealSide.Right]) * height : 0.0;
            top = types[(int)BaseRoofWindowProperties.RevealSide.Top] == 1 ? Util.Sin(angles[(int)BaseRoofWindowProperties.RevealSide.Top]) * height : 0.0;
            if (props.RevealTopHorizontal)
                top = height / Util.Tan(pitch);
            bottom = types[(int)BaseRoofWindowProperties.RevealSide.Bottom] == 1 ? Util.Sin(angles[(int)BaseRoofWindowProperties.RevealSide.Bottom]) * height : 0.0;
            if (props.RevealBottomVertical)
                bottom = height * Util.Tan(pitch);
        }

        /// <summary>
        /// The crease's tie pieces (none here; the timber crease holds them).
        /// </summary>
        public virtual System.Collections.IEnumerable GetTiePieces()
        {
            return new object[0];
        }

        /// <summary>
        /// The saw planes of the rafter heads at the eaves by the rafter's first cut type, in world
        /// directions: the normal of the head plane (pointing out of the roof), and for cuts of two
        /// planes the offset from the first plane's point to the second's and the second normal
        /// (else null). No cut: square to the rafter; vertical; horizontal; pointed and rhombus
        /// cuts: vertical down to half the rafter height, then horizontal.
        /// </summary>
        public bool GetRafterHeadPlaneDirs(out Vector3 headNormal, out Vector3 offset, out Vector3 secondNormal)
        {
            headNormal = offset = secondNormal = null;
            Matrix34 matrix = GetMatrix();
            if (matrix == null || Rafter == null)
            {
                return false;
            }
            Vector3 down = Vector3.Normalize(matrix.MultNormalNotNormalize(new Vector3(0.0, -1.0, 0.0)));
            Vector3 outward = Vector3.Normalize(new Vector3(down.x, down.y, 0.0));
            offset = new Vector3(0.0, 0.0, 0.0);
            switch (Rafter.CutType1)
            {
                case eRafterCutType.eNoCut:
                    headNormal = down;
                    break;
                case eRafterCutType.eHorizontal:
                    headNormal = new Vector3(0.0, 0.0, -1.0);
                    break;
                case eRafterCutType.ePointedBoth:
                case eRafterCutType.ePointedUp:
                case eRafterCutType.ePointedDown:
                case eRafterCutType.eRombusBoth:
                case eRafterCutType.eRombusVariableBig:
                case eRafterCutType.eRombusVariableMedium:
                case eRafterCutType.eRombusVariableSmall:
                    headNormal = outward;
                    offset = Vector3.Normalize(matrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, -1.0))) * (0.5 * GetWoodDimension(RoofComponentType.Rafter, true));
                    secondNormal = new Vector3(0.0, 0.0, -1.0);
                    break;
                default:
                    headNormal = outward;
                    break;
            }
            return true;
        }

        /// <summary>
        /// The roof windows placed in this crease; null until the first is placed.
        /// </summary>
        public BaseObjectCollList RoofWindowList
        {
            get { return mRoofWindowList; }
        }

        /// <summary>
        /// The rafter axes computed for this crease; null until computed.
        /// </summary>
        public RayXYZArray RafterAxisField
        {
            get { return mRafterAxisField; }
            set { mRafterAxisField = value; }
        }

        #endregion

        #region Operations Description

        public void SetComponentUsed(RoofComponentType component, bool used)
        {
            int bit = 1 << (int)component;
            if (used)
                mUnusedComponents &= ~bit;
            else
                mUnusedComponents |= bit;
        }

        public bool IsComponentUsed(RoofComponentType component)
        {
            return (mUnusedComponents & (1 << (int)component)) == 0;
        }

        /// <summary>
        /// Cross-section of a timber of this crease: its height when height is true, else its
        /// width. Rafters and hip or valley rafters take the rafter's section; the centre purlin
        /// the first purlin's (0 if none); the ridge purlin the section's; collar beams and
        /// boards the crease's collar beam section.
        /// </summary>
        public double GetWoodDimension(RoofComponentType component, bool height)
        {
            switch (component)
            {
                case RoofComponentType.CentrePurlin:
                    if (mPurlins.Count < 1)
                        return 0.0;
                    TemplatePurlin purlin = (TemplatePurlin)mPurlins[0];
                    return height ? purlin.Size.y : purlin.Size.x;
                case RoofComponentType.RidgePurlin:
                    if (mParentSection == null || mParentSection.RidgePurlin == null)
                        return 0.0;
                    return height ? mParentSection.RidgePurlin.Size.y : mParentSection.RidgePurlin.Size.x;
                case RoofComponentType.CollarBeam:
                case RoofComponentType.CollarBoard:
                    return height ? mCollarBeamHeight : mCollarBeamWidth;
                default:
                    return height ? mRafter.Height : mRafter.Width;
            }
        }

        /// <summary>
        /// Level of the parent roof (0 when the crease has no roof yet).
        /// </summary>
        public double GetLevelZ()
        {
            AECRoofElement roof = ParentRoof;
            if (roof == null)
                return 0.0;
            return roof.GetLevelZ();
        }

        /// <summary>
        /// Builds the roof engine's crease of this crease's type in the given section, with this
        /// crease's height, pitch, overhang and width.
        /// </summary>
        public virtual GarmeZoCreaseBase CreateGarmeZoCrease(GarmeZoSection parentSection)
        {
            GarmeZoCreaseBase crease;
            switch (mTyp)
            {
                case eCreaseTyp.WingArc:
                    crease = new C1DormerCreaseArc(parentSection);
                    break;
                case eCreaseTyp.WingEyebrow:
                    crease = new C1DormerCreaseEyebrow(parentSection);
                    break;
                case eCreaseTyp.WingTrapezoidal:
                    crease = new C1DormerCreaseTrapezoidal(parentSection);
                    break;
                case eCreaseTyp.WingTriangle:
                    crease = new C1DormerCreaseTriangle(parentSection);
                    break;
                case eCreaseTyp.Shed:
                    crease = new C1DormerCreaseShed(parentSection);
                    break;
                default:
                    crease = new GarmeZoCrease();
                    crease.ParentSection = parentSection;
                    break;
            }
            crease.Height = mHeight;
            crease.Pitch = mPitch;
            crease.Overhang = mOverhang;
            crease.Width = mFixWidth;
            return crease;
        }

        /// <summary>
        /// The surfaces the roof engine made for this crease; empty before it was computed.
        /// </summary>
        public Poly3List GetSurfaces()
        {
            Poly3List surfaces = new Poly3List();
            if (mCreaseReference != null)
            {
                int count = mCreaseReference.GetSurfaceCount();
                for (int i = 0; i < count; i++)
                {
                    GarmeZoSurface surface = mCreaseReference.GetSurface(i);
                    if (surface != null)
                        surfaces.Add(surface);
                }
            }
            return surfaces;
        }

        /// <summary>
        /// The surfaces of the given roof layer (e.g. the cladding's bottom) that belong to this
        /// crease; empty without a roof.
        /// </summary>
        public Poly3List GetSurfaces(GarmeZoStyle layer)
        {
            Poly3List surfaces = new Poly3List();
            AECRoofElement roof = ParentRoof;
            if (roof == null || layer == null)
                return surfaces;
            foreach (Poly3 polygon in roof.GetRoofPolygons(layer))
            {
                if (GetCreaseDataRef(polygon) == this)
                    surfaces.Add(polygon);
            }
            return surfaces;
        }

        /// <summary>
        /// The crease whose engine crease made the given roof surface; null for other polygons.
        /// </summary>
        public static RoofCrease GetCreaseDataRef(Poly3 polygon)
        {
            GarmeZoSurface surface = polygon as GarmeZoSurface;
            if (surface == null || surface.Crease == null)
                return null;
            return surface.Crease.CreaseDataReference as RoofCrease;
        }

        /// <summary>
        /// Lists the window in this crease. Returns true when it was listed here already (its
        /// hole is known, so the roof's solids only need recreating), false when it was newly
        /// added (the roof must be rebuilt to cut it).
        /// </summary>
        public virtual bool PlaceWindow(BaseRoofWindow win)
        {
            if (mRoofWindowList == null)
                mRoofWindowList = new BaseObjectCollList();
            if (mRoofWindowList.Contains(win))
                return true;
            int index = mRoofWindowList.Add(win);
            win.SetParentRoofCrease(this);
            return false;
        }

        public void MoveZ(double z)
        {
            mHeight += z;
        }

        /// <summary>
        /// Points the purlins back at this crease (after loading or copying).
        /// </summary>
        internal void ReconnectPurlins()
        {
            foreach (TemplatePurlin purlin in mPurlins)
                purlin.ParentCrease = this;
        }

        /// <summary>
        /// Called by the section after loading, once the parent is set; derived creases repair
        /// their own back-references here.
        /// </summary>
        public virtual void OnReconstructReferences()
        {
        }

        private static void CopyFields(RoofCrease target, RoofCrease source)
        {
            target.mTyp = source.mTyp;
            target.mHeight = source.mHeight;
            target.mPitch = source.mPitch;
            target.mOverhang = source.mOverhang;
            target.mProjection = source.mProjection;
            target.mFixWidth = source.mFixWidth;
            target.mConstructionThickness = source.mConstructionThickness;
            target.mRoofCladdingThickness = source.mRoofCladdingThickness;
            target.mFloorHeightPreset = source.mFloorHeightPreset;
            target.mCentrePurlinHeightBE = source.mCentrePurlinHeightBE;
            target.mCollarBeamHeightBE = source.mCollarBeamHeightBE;
            target.mCollarBeamWidth = source.mCollarBeamWidth;
            target.mCollarBeamHeight = source.mCollarBeamHeight;
            target.mCollarBeamOpt = source.mCollarBeamOpt;
            target.mRafterRidgeType = source.mRafterRidgeType;
            target.mUnusedComponents = source.mUnusedComponents;
            target.mRafter = source.mRafter.Clone() as RafterProperties;
            target.mCornice = source.mCornice.Clone() as PrincipalCorniceProperties;
            target.mPurlins = source.mPurlins.Clone() as TemplatePurlinCollection;
            target.ReconnectPurlins();
        }

        /// <summary>
        /// Copies the values (not the parent section or the engine crease) onto destination.
        /// </summary>
        public virtual void CopyValuesTo(RoofCrease destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("Destination");
            if (destination == this)
                return;
            CopyFields(destination, this);
        }

        public virtual void CopyValuesFrom(RoofCrease source)
        {
            if (source == null)
                throw new BaseArgumentNullException("Source");
            if (source == this)
                return;
            CopyFields(this, source);
        }

        #endregion
    }
}
