/*
 * Holds the shape parameters of window sills and builds sill solids for an opening. SillData keeps
 * one sill's type, sizes, angle, flags, texture transform and offset; it copies, serializes and
 * reads or writes configuration defaults, and turns a depth into a closed profile polygon.
 * SillProperties owns an inside and an outside SillData and hands both to serialization, copying
 * and defaults handling. CreateSolids scales a clone of the opening contour and keeps only its
 * edges whose x decreases as the run for each sill. Each run is extended, trimmed by rabbets,
 * raised into 3D and given mitre factors; each sill's profile is then swept along its run, moved
 * into the wall depth and cut at mitre planes.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;

using Brivelin.CyGUI.Base;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Materials;

namespace Brivelin.CyAEC.Elements.Openings
{
    /// <summary>
    /// The SillData class defines data for the SillProperties class.
    /// </summary>
    [Serializable]
    public class SillData : CyDialogData, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Private data:
        /// - type: The type.
        /// - thickness: The thickness in meters.
        /// - angle: The angle relative to the horizontal axis of a wall if SillType::Massive is used or relative to the vertical axis for SillType::Profile, in radians.
        /// - extendDepth: The extend depth in meters.
        /// - extendLeft: The extend left in meters.
        /// - extendRight: The extend right in meters.
        /// - bottomUsesAngle: True if the bottom uses the angle.
        /// - frontOrthogonalToTop: True if the front is orthogonal to the top if SillType::Massive is used or perpendicular if SillType::Profile is used.
        /// - texTransform: The texture transformation matrix.
        /// - posOffset: The positional offset in meters.
        /// </summary>
        private SillType type;
        private double thickness;
        private double angle;
        private double extendDepth;
        private double extendLeft;
        private double extendRight;
        private bool bottomUsesAngle;
        private bool frontOrthogonalToTop;
        /// <summary>
        /// CopyData and ReadDefaults write into the existing texTransform and posOffset instances
        /// rather than replacing them, so every constructor assigns both before they are used.
        /// </summary>
        private Transform3D texTransform;
        private Vector3 posOffset;

        /// <summary>
        /// Constants:
        /// - ProfileFraction: The fraction in meters used to build the profile.
        /// - CurrentDataVersion: The current data version.
        /// </summary>
        private const double ProfileFraction = 0.003;
        /// <summary>
        /// Stamped into DataVersion on construction and again in GetObjectData; the deserialization
        /// constructor reads the texture transform and offset only when the stored version is at
        /// least this value.
        /// </summary>
        private const int CurrentDataVersion = 1;

        /// <summary>
        /// The standard SillData constructor.
        /// </summary>
        public SillData()
        {
            // With type None, CreateProfile returns null, so a default-constructed sill produces
            // no solid; the 90 degree angle gives alpha = 0 there, an untilted profile.
            type = SillType.None;
            thickness = 30 * Constants.MM2M;
            angle = 90.0 * Constants.DEG2RAD;
            extendDepth = 30 * Constants.MM2M;
            extendLeft = 30 * Constants.MM2M;
            extendRight = 30 * Constants.MM2M;
            bottomUsesAngle = false;
            frontOrthogonalToTop = false;
            base.DataVersion = CurrentDataVersion;
            texTransform = new Transform3D();
            posOffset = new Vector3();
        }
        /// <summary>
        /// The overloaded SillData constructor.
        /// </summary>
        /// <param name="type">The sill type</param>
        public SillData(SillType type)
        {
            this.type = type;

            // Massive and None share 30 mm and 90 degrees; Profile uses 40 mm and 96 degrees,
            // which CreateProfile turns into alpha = 6 degrees, a sloped profile. Any other enum
            // value leaves thickness and angle at 0.
            switch (type)
            {
                case SillType.None:
                case SillType.Massive:
                    {
                        thickness = 30 * Constants.MM2M;
                        angle = 90 * Constants.DEG2RAD;
                    }
                    break;
                case SillType.Profile:
                    {
                        thickness = 40 * Constants.MM2M;
                        angle = 96 * Constants.DEG2RAD;
                    }
                    break;
                default:
                    break;
            }

            extendDepth = 30 * Constants.MM2M;
            extendLeft = 30 * Constants.MM2M;
            extendRight = 30 * Constants.MM2M;
            bottomUsesAngle = false;
            frontOrthogonalToTop = false;
            base.DataVersion = CurrentDataVersion;
            texTransform = new Transform3D();
            posOffset = new Vector3();
        }
        /// <summary>
        /// The SillData copy constructor.
        /// </summary>
        /// <param name="source">The source SillData object to copy from</param>
        public SillData(SillData source)
            : base(source)
        {
            if (source == null)
                throw new BaseArgumentNullException(C.Strings.UTIL_SRC);
            // CopyData copies values into the target's existing transform and offset objects, so
            // they must be created here first.
            texTransform = new Transform3D();
            posOffset = new Vector3();

            source.CopyData(this);
        }
        /// <summary>
        /// The SillData deserialization constructor.
        /// </summary>
        /// <param name="info">The SerializationInfo containing information about the stored object</param>
        /// <param name="context">The StreamingContext containing contextual information about the serialization information</param>
        protected SillData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            type = (SillType)info.GetValue(Cy.Type, typeof(SillType));
            thickness = (double)info.GetValue(Cy.Thickness, typeof(double));
            angle = (double)info.GetValue(Cy.Angle, typeof(double));
            extendDepth = (double)info.GetValue(Cy.ExtendDepth, typeof(double));
            extendLeft = (double)info.GetValue(Cy.ExtendLeft, typeof(double));
            extendRight = (double)info.GetValue(Cy.ExtendRight, typeof(double));
            bottomUsesAngle = (bool)info.GetValue(Cy.BottomUsesAngle, typeof(bool));
            frontOrthogonalToTop = (bool)info.GetValue(Cy.FrontOrthogonalToTop, typeof(bool));
            // Data stored before version 1 carries no texture transform or offset keys, so new
            // objects are made instead of reading them.
            if (base.DataVersion >= CurrentDataVersion)
            {
                texTransform = (Transform3D)info.GetValue(Cy.TextureTransform, typeof(Transform3D));
                posOffset = (Vector3)info.GetValue(Cy.PositionalOffset, typeof(Vector3));
            }
            else
            {
                texTransform = new Transform3D();
                posOffset = new Vector3();
            }
        }
        /// <summary>
        /// Copies the value of this object into another CyDialogData object, the destination.
        /// </summary>
        /// <param name="destination">The destination CyDialogData  object</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // Copying onto itself is a no-op; a destination of another CyDialogData type is
            // rejected rather than partly copied.
            if (destination == null)
                throw new BaseArgumentNullException(C.Strings.UTIL_DEST);
            if (destination == this)
                return;
            SillData dest = destination as SillData;
            if (dest == null)
                throw new BaseArgumentException(C.Strings.AEC_DEST_SILLDATA, C.Strings.UTIL_DEST);
            CopyData(dest);
        }

        #region Defaults handling

        /// <summary>
        /// Read default values from default controller.
        /// </summary>                
        public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Each option is applied only when it exists and has a non-null value, so absent keys
            // leave the current value in place; the sill type is never read. The texture transform
            // and offset are the exceptions: when absent they are reset to the identity matrix and
            // the zero vector.
            Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory as Brivelin.PrilaZo.Configuration.CyConfigCategory;
            if (category == null) return false;

            CyConfigOption option;

            option = category.Options[Cy.Thickness];
            if (option != null) { if (option.Value != null) thickness = (double)option.Value; }
            option = category.Options[Cy.Angle];
            if (option != null) { if (option.Value != null) angle = (double)option.Value; }
            option = category.Options[Cy.ExtendDepth];
            if (option != null && option.Value != null)
                extendDepth = (double)option.Value;
            option = category.Options[Cy.ExtendLeft];
            if (option != null && option.Value != null)
                extendLeft = (double)option.Value;
            option = category.Options[Cy.ExtendRight];
            if (option != null && option.Value != null)
                extendRight = (double)option.Value;
            option = category.Options[Cy.BottomUsesAngle];
            if (option != null) { if (option.Value != null) bottomUsesAngle = (bool)option.Value; }
            option = category.Options[Cy.FrontOrthogonalToTop];
            if (option != null && option.Value != null)
                frontOrthogonalToTop = (bool)option.Value;

            // These keys (TexTransform, PosOffset) differ from the ones used for serialization
            // (TextureTransform, PositionalOffset).
            option = category.Options[Cy.TexTransform];
            if (option != null && option.Value != null)
            {
                Matrix4 t = (Matrix4)option.Value;
                texTransform.Matrix = t;
            }
            else
                texTransform.Matrix = Matrix4.identityMatrix;

            option = category.Options[Cy.PosOffset];
            if (option != null)
            {
                if (option.Value != null)
                {
                    Vector3 v = (Vector3)option.Value;
                    // Copies into the existing posOffset, so references already obtained through
                    // PositionalOffset see the new values.
                    posOffset.CopyValuesFrom(v);
                }
                else
                    posOffset.CopyValuesFrom(Vector3.zeroVector);
            }
            else
                posOffset.CopyValuesFrom(Vector3.zeroVector);

            return true;
        }
        /// <summary>
        /// Write default values to default controller.
        /// </summary>                
        public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Every lookup passes true as the second indexer argument, unlike ReadDefaults; any
            // option that still comes back null is skipped. The type is not written. The result is
            // whatever PersistChanges reports.
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null) return false;

            CyConfigOption option;

            option = category.Options[Cy.Thickness, true];
            if (option != null)
                option.Value = thickness;
            option = category.Options[Cy.Angle, true];
            if (option != null)
                option.Value = angle;
            option = category.Options[Cy.ExtendDepth, true];
            if (option != null)
                option.Value = extendDepth;
            option = category.Options[Cy.ExtendLeft, true];
            if (option != null)
                option.Value = extendLeft;
            option = category.Options[Cy.ExtendRight, true];
            if (option != null)
                option.Value = extendRight;
            option = category.Options[Cy.BottomUsesAngle, true];
            if (option != null)
                option.Value = bottomUsesAngle;
            option = category.Options[Cy.FrontOrthogonalToTop, true];
            if (option != null)
                option.Value = frontOrthogonalToTop;
            option = category.Options[Cy.TexTransform, true];
            if (option != null)
                option.Value = texTransform.Matrix;
            option = category.Options[Cy.PosOffset, true];
            if (option != null)
                option.Value = posOffset;
            return category.Configuration.PersistChanges();
        }

        #endregion

        #region ICloneable members

        /// <summary>
        /// Goes through the copy constructor, so the clone gets its own transform and offset
        /// objects.
        /// </summary>
        public override object Clone()
        {
            return new SillData(this);
        }

        #endregion

        #region ISerializable members

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Stamping the version before writing makes the deserialization constructor take the
            // branch that reads the transform and offset.
            base.DataVersion = CurrentDataVersion;
            base.GetObjectData(info, context);
            info.AddValue(Cy.Type, type);
            info.AddValue(Cy.Thickness, thickness);
            info.AddValue(Cy.Angle, angle);
            info.AddValue(Cy.ExtendDepth, extendDepth);
            info.AddValue(Cy.ExtendLeft, extendLeft);
            info.AddValue(Cy.ExtendRight, extendRight);
            info.AddValue(Cy.BottomUsesAngle, bottomUsesAngle);
            info.AddValue(Cy.FrontOrthogonalToTop, frontOrthogonalToTop);
            info.AddValue(Cy.TextureTransform, texTransform);
            info.AddValue(Cy.PositionalOffset, posOffset);
        }

        #endregion

        #region Properties
        /// <summary>
        /// Setters do no validation; thickness and the extend values are in meters and Angle is in
        /// radians, as used by CreateProfile.
        /// </summary>
        public double Thickness
        {
            get { return thickness; }
            set { thickness = value; }
        }
        public double Angle
        {
            get { return angle; }
            set { angle = value; }
        }
        public double ExtendDepth
        {
            get { return extendDepth; }
            set { extendDepth = value; }
        }
        public double ExtendRight
        {
            get { return extendRight; }
            set { extendRight = value; }
        }
        public double ExtendLeft
        {
            get { return extendLeft; }
            set { extendLeft = value; }
        }
        public bool FrontOrthogonalToTop
        {
            get { return frontOrthogonalToTop; }
            set { frontOrthogonalToTop = value; }
        }
        public bool BottomUsesAngle
        {
            get { return bottomUsesAngle; }
            set { bottomUsesAngle = value; }
        }
        public SillType Type
        {
            get { return type; }
            set { type = value; }
        }
        /// <summary>
        /// Returns the live instance; changing it changes this sill's data.
        /// </summary>
        public Transform3D TextureTransform
        {
            get { return texTransform; }
        }
        /// <summary>
        /// Returns the live instance; ReadDefaults and CopyData update it in place.
        /// </summary>
        public Vector3 PositionalOffset
        {
            get { return posOffset; }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Creates the profile for this SillData.
        /// </summary>
        /// <param name="depth">The depth in meters</param>
        /// <returns>The profile if successful; null otherwise</returns>
        public Poly3 CreateProfile(double depth)
        {
            // Points lie in the XY plane with z = 0: x runs across the sill thickness and y along
            // depth + extendDepth. alpha = angle - 90 degrees, clamped at 0, so angles below 90
            // degrees give an untilted profile. Example: 96 degrees gives alpha = 6 degrees,
            // tan(alpha) ≈ 0.1051.
            Poly3 prf = null;
            Vector3 v = new Vector3();
            // Restriction: Never 'in' the opening cut
            double alpha = Util.Max(angle - Constants.PI_HALF, 0.0);
            // Massive with alpha = 0, thickness 0.03, depth 0.2 and extendDepth 0.03 yields (0,0),
            // (0.03,0), (0.03,0.23) and, from the else branch, (0,0.23): a 30 by 230 mm rectangle.
            switch (type)
            {
                case SillType.Massive:
                    {
                        prf = new Poly3();
                        prf.Closed = true;

                        int d = prf.Points.Add(new Vector3(v));
                        // The bottom corner is pushed out by tan(alpha) * (depth + extendDepth) so
                        // the edge up to (thickness, depth + extendDepth) leans by alpha.
                        int id = prf.Points.Add(new Vector3(thickness + Util.Tan(alpha) * (depth + extendDepth), 0.0, 0.0));
                        int ie = prf.Points.Add(new Vector3(thickness, depth + extendDepth, 0.0));
                        // With a tilt and bottomUsesAngle, the far corner is shifted back by
                        // tan(alpha) * extendDepth and a fifth point (0, depth) is added. When the
                        // front is orthogonal to the top, the corner is also lowered by tan(alpha)
                        // * thickness. If that drop reaches extendDepth, same is set; the corner
                        // then keeps x = 0 and the fifth point is omitted.
                        if (!Util.NearZero(alpha) && bottomUsesAngle)
                        {
                            double offset = Util.Tan(alpha) * thickness;
                            bool same = false;
                            if (frontOrthogonalToTop && offset >= extendDepth)
                                same = true;

                            v.y += depth;
                            v.y += extendDepth;
                            if (frontOrthogonalToTop)
                                v.y -= offset;
                            if (!same)
                                v.x -= Util.Tan(alpha) * extendDepth;
                            int ird = prf.Points.Add(new Vector3(v));
                            if (!same)
                            {
                                v.x = 0.0;
                                v.y = depth;
                                int icd = prf.Points.Add(new Vector3(v));
                            }
                        }
                        else
                        {
                            v.y += depth;
                            v.y += extendDepth;
                            if (!Util.NearZero(alpha) && frontOrthogonalToTop)
                                v.y -= Util.Tan(alpha) * thickness;
                            // Without bottomUsesAngle this closes a four-point profile; a tilted,
                            // front-orthogonal sill lowers the far corner by tan(alpha) *
                            // thickness.
                            int ied = prf.Points.Add(new Vector3(v));
                        }

                        // Removes repeated points, which arise for example when thickness and
                        // alpha are both zero, making the first two points coincide.
                        prf.RemoveDuplicates();
                    }
                    break;
                case SillType.Profile:
                    {
                        // Builds a 3 mm strip sloped by alpha with a 3 mm high nose of width
                        // thickness at its far end. Trace with thickness 0.04, alpha 6 degrees,
                        // depth 0.2, extendDepth 0.03: about (0.0242,0), (0.0272,0),
                        // (0.0029,0.2315), (-0.0371,0.2315), (-0.0371,0.2285), (0.0002,0.2285).
                        prf = new Poly3();
                        prf.Closed = true;

                        // Start with first point
                        v.x = Util.Tan(alpha) * (depth + extendDepth);
                        int ihii = prf.Points.Add(new Vector3(v));

                        // Next point
                        v.x += (SillData.ProfileFraction / Util.Cos(alpha));
                        // Dividing by cos(alpha) widens the horizontal step so that the strip
                        // measures ProfileFraction at right angles to its sloped edges.
                        int icib = prf.Points.Add(new Vector3(v));

                        // Next point
                        v.y = depth + extendDepth + 1.5 * Constants.MM2M;
                        // Moving x back by tan(alpha) * y keeps this point on the same slope line
                        // as the previous one, at 1.5 mm past depth + extendDepth.
                        v.x -= Util.Tan(alpha) * v.y;
                        int iecb = prf.Points.Add(new Vector3(v));

                        // Next point
                        v.x -= thickness;
                        // The nose extends thickness back in x; together with the next point at
                        // 1.5 mm below depth + extendDepth it is 3 mm high.
                        int irecb = prf.Points.Add(new Vector3(v));

                        // Next point
                        v.y = depth + extendDepth - 1.5 * Constants.MM2M;
                        int iecb2 = prf.Points.Add(new Vector3(v));

                        // Last point
                        v.x = Util.Tan(alpha) * (depth + extendDepth);
                        // Returns to the inner slope line at the lower nose height; the closed
                        // polygon then joins back to the first point.
                        v.x -= Util.Tan(alpha) * v.y;
                        int irecb2 = prf.Points.Add(new Vector3(v));
                    }
                    break;
                case SillType.None:
                default:
                    break;
            }
            // Null for None and any unhandled type; CreateSolids then builds no solid for that
            // side.
            return prf;
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Scalar fields are assigned; the transform and offset are copied by value into the
        /// target's existing objects, which the constructors guarantee are present.
        /// </summary>
        private void CopyData(SillData target)
        {
            target.type = type;
            target.thickness = thickness;
            target.angle = angle;
            target.extendDepth = extendDepth;
            target.extendLeft = extendLeft;
            target.extendRight = extendRight;
            target.bottomUsesAngle = bottomUsesAngle;
            target.frontOrthogonalToTop = frontOrthogonalToTop;
            texTransform.CopyValuesTo(target.texTransform);
            posOffset.CopyValuesTo(target.posOffset);
        }

        #endregion
    }
    /// <summary>
    /// The SillProperties class defines the datamembers and processing functionality for sill properties.
    /// </summary>
    [Serializable]
    public class SillProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewUpdater
    {
        /// <summary>
        /// Private data:
        /// - previewProvider: The provider of the preview.
        /// </summary>
        private ICyDialogPreviewProvider previewProvider;

        /// <summary>
        /// Protected data:
        /// - inside: The inside SillData object.
        /// - outside: The outside SillData object.
        /// </summary>
        protected SillData inside;
        /// <summary>
        /// Both are created by the public constructors; the deserialization constructor takes them
        /// from the stored Inside and Outside values.
        /// </summary>
        protected SillData outside;

        /// <summary>
        /// The overloaded SillProperties constructor.
        /// </summary>
        /// <param name="baseObjectType">The Type of the base object</param>
        /// <param name="subType">The sub type</param>
        public SillProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
            // New properties get a flat massive sill inside and a sloped profile sill outside.
            inside = new SillData(SillType.Massive);
            outside = new SillData(SillType.Profile);
        }
        /// <summary>
        /// The SillProperties copy constructor.
        /// </summary>
        /// <param name="source">The source SillProperties object to copy from</param>
        public SillProperties(SillProperties source)
            : base(source)
        {
            if (source == null)
                throw new BaseArgumentNullException(C.Strings.UTIL_SRC);
            // Deep copies through the SillData copy constructor, so source and copy never share
            // sill data.
            inside = new SillData(source.inside);
            outside = new SillData(source.outside);
        }
        /// <summary>
        /// The SillProperties deserialization constructor.
        /// </summary>
        /// <param name="info">The SerializationInfo containing information about the stored object</param>
        /// <param name="context">The StreamingContext containing contextual information about the serialization information</param>
        protected SillProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            inside = (SillData)info.GetValue(Cy.Inside, typeof(SillData));
            outside = (SillData)info.GetValue(Cy.Outside, typeof(SillData));
        }

        /// <summary>
        /// Base values are copied first, then each sill copies into the destination's existing
        /// SillData objects.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException(C.Strings.UTIL_DEST);
            if (destination == this)
                return;
            SillProperties dest = destination as SillProperties;
            if (dest == null)
                throw new BaseArgumentException(C.Strings.AEC_DEST_SILLTPROPERTIES, C.Strings.UTIL_DEST);
            base.CopyValuesTo(destination);
            inside.CopyValuesTo(dest.inside);
            outside.CopyValuesTo(dest.outside);
        }

        #region Defaults handling

        /// <summary>
        /// Read default values from default controller.
        /// </summary>                
        public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // The sub-data defaults are read only when a category is given. The return value is
            // true only in that case. Both sills write the same keys, the outside one last, so
            // the stored values are the outside sill's and the inside sill keeps its own.
            bool global = true;

            if (eventArgs.ConfigCategory != null)
            {
                bool r2 = outside.ReadDefaults(eventArgs);
            }
            else
                global = false;

            // Runs whether or not a category was given, and only when no materials exist, so
            // materials already assigned are kept.
            if (this.materials.Count == 0)
                this.CreateDefaultMaterials();

            return global;
        }
        /// <summary>
        /// Write default values to default controller.
        /// </summary>
        public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Both sills write to the same category and each persists on its own; their results
            // are discarded, so true here only means a category was present.
            if (eventArgs.ConfigCategory == null)
                return false;

            bool r = inside.WriteDefaults(eventArgs);
            bool r2 = outside.WriteDefaults(eventArgs);

            return true;
        }

        #endregion

        #region ICy.DialogPageProvider Members

        /// <summary>
        /// Adds no pages itself; subscribers to the adding and added events contribute them. It
        /// always returns true.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

            base.FireAddingDialogPages(eventArgs);

            base.FireAddedDialogPages(eventArgs);

            return true;
        }

        #endregion

        #region ICyDialogPreviewUpdater Members

        public ICyDialogPreviewProvider PreviewProvider
        {
            get { return previewProvider; }
            set { previewProvider = value; }
        }

        /// <summary>
        /// Refreshes only when a provider, a 3D view and an AECElement preview object all exist.
        /// The result of ApplyDataToObject is ignored; the scene is then cleared and rebuilt from
        /// the element's visualization object. Preview3D is cast to a Windows Forms Control to
        /// repaint, so it must be one.
        /// </summary>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            if (previewProvider != null)
            {
                if (previewProvider.Preview3D != null)
                {
                    if (previewProvider.PreviewObject != null)
                    {
                        AECElement element = previewProvider.PreviewObject as AECElement;
                        if (element == null) return;
                        bool ret = ((BaseObject)element).ApplyDataToObject(this, eventArgs);

                        previewProvider.Preview3D.Scene.ClearScene();
                        previewProvider.Preview3D.Scene.AddObject(element.GetVisualizationObject());
                        ((Control)previewProvider.Preview3D).Refresh();
                    }
                }
            }
        }

        #endregion

        #region ICloneable members

        public override object Clone()
        {
            return new SillProperties(this);
        }

        #endregion

        #region ISerializable members

        /// <summary>
        /// Base data first, then both sills under the Inside and Outside keys, which the
        /// deserialization constructor reads back.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(Cy.Inside, inside);
            info.AddValue(Cy.Outside, outside);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the inside SillData.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strSillInside", AssignablePropertyType.ReadOnly)]
        public SillData Inside
        {
            get { return inside; }
        }
        /// <summary>
        /// Gets the outside SillData.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strSillOutside", AssignablePropertyType.ReadOnly)]
        public SillData Outside
        {
            get { return outside; }
        }

        /// <summary>
        /// Gets the inside material.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strMaterialInside", AssignablePropertyType.Visible)]
        public IAECMaterial InsideMaterial
        {
            get
            {
                // Index 0 is the first material added by CreateDefaultMaterials. If the LIME_PUTTY
                // material could not be created, the LIME_STUCCO one moves to index 0 instead.
                if (this.Materials.Count > 0)
                    return this.Materials[0];

                return AECMaterial.Default;
            }
        }
        /// <summary>
        /// Gets the outside material.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strMaterialOutside", AssignablePropertyType.Visible)]
        public IAECMaterial OutsideMaterial
        {
            get
            {
                // With fewer than two materials the default material is returned, for example when
                // either default material failed to be created.
                if (this.Materials.Count > 1)
                    return this.Materials[1];

                return AECMaterial.Default;
            }
        }

        #endregion

        #region Public methods

        public override void CreateDefaultMaterials()
        {
            // Existing visualization materials are disposed before the list is cleared. Only
            // materials that CreateMaterial actually returns are added, so the list can end up
            // with zero, one or two entries.
            if (this.materials.Count > 0)
            {
                this.materials.DisposeVisuMaterials();
                this.materials.Clear();
            }

            AECMaterial m = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(C.Names.LIME_PUTTY), false, true);
            if (m != null)
                this.materials.Add(m);
            m = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(C.Names.LIME_STUCCO), false, true);
            if (m != null)
                this.materials.Add(m);
        }
        /// <summary>
        /// Creates solids for the sill.
        /// </summary>
        /// <param name="solids">The solidcollection to add this in to</param>
        /// <param name="opening">The opening</param>
        /// <param name="openingProps">The opening properties</param>
        /// <param name="elementContour">The element contour of the opening</param>
        /// <param name="insideMatID">The inside material identifier</param>
        /// <param name="outsideMatID">The outside material identifier</param>
        public void CreateSolids(
            SolidCollList solids,
            BaseOpening opening, BaseOpeningProperties openingProps, BaseOpeningElementContour elementContour,
            int insideMatID, int outsideMatID)
        {
            if (solids == null)
                throw new BaseArgumentNullException(C.Strings.AEC_SOLIDS);
            if (opening == null)
                throw new BaseArgumentNullException(C.Strings.OPENING);
            if (openingProps == null)
                throw new BaseArgumentNullException(C.Strings.OPENINGPROPS);
            if (elementContour == null)
                throw new BaseArgumentNullException(C.Strings.AEC_ELEMENTCONTOUR);

            // No sill selected
            if (this.inside.Type == SillType.None && this.outside.Type == SillType.None)
                return;

            // Scale the opening
            BaseOpeningElementContour element = (BaseOpeningElementContour)elementContour.Clone();
            // Works on a clone so the caller's contour is not rescaled.
            element.ScaleTo(opening.Width, opening.Height);
            Poly2 openingPoly = element.GetPolygon();
            // ProcessProfilesHorizontalRange keeps edges by their direction, so fixing the winding
            // fixes which side of the contour becomes the sill run.
            openingPoly.Winding = Util.WindingRule.Clockwise;

            if (!Util.NearZero(opening.RefNormalRotation))
            {
                openingPoly.Rotate(opening.RefNormalRotation);
            }

            // Copied before processing because ProcessProfilesHorizontalRange overwrites its
            // argument; openingPoly becomes the inside run and openingPoly2 the outside run.
            Poly2 openingPoly2 = new Poly2(openingPoly);

            ProcessProfilesHorizontalRange(openingPoly, true);

            // Negative extends shorten the run by the rabbet widths; an outside rabbet trims the
            // inside run and an inside rabbet trims the outside run.
            if (openingProps.RabbetType == RabbetType.Outside)
                openingPoly.Extend(-openingProps.RabbetRight, -openingProps.RabbetLeft);

            ProcessProfilesHorizontalRange(openingPoly2, false);

            if (openingProps.RabbetType == RabbetType.Inside)
                openingPoly2.Extend(-openingProps.RabbetRight, -openingProps.RabbetLeft);

            // The 2D run is raised into 3D and left open, so it serves as an open sweep path
            // rather than a loop.
            Poly3 openingPoly3 = openingPoly.Raise(Util.AxisType.Y, Plane.planeXZ);
            openingPoly3.Closed = false;

            Poly3 openingPoly23 = openingPoly2.Raise(Util.AxisType.Y, Plane.planeXZ);
            openingPoly23.Closed = false;

            // The left mitre passes factors (0, 1) and the right mitre (1, 0);
            // ProcessProfilesMitre changes a path only when it has exactly one edge.
            if (openingProps.MitreInfoLeft != null)
            {
                ProcessProfilesMitre(openingPoly3, 0.0, 1.0);
                ProcessProfilesMitre(openingPoly23, 0.0, 1.0);
            }
            if (openingProps.MitreInfoRight != null)
            {
                ProcessProfilesMitre(openingPoly3, 1.0, 0.0);
                ProcessProfilesMitre(openingPoly23, 1.0, 0.0);
            }

            Solid outsideSolid = null;

            // Based on opening
            double depth = opening.GetNicheDepth(false);
            // The outside sill uses GetNicheDepth(false) as its depth; it is rotated half a turn
            // about Z (negating x and y), swept along the outside run, then moved to half the wall
            // depth minus the rabbet depth.
            Poly3 profilePoly = this.outside.CreateProfile(depth);
            if (profilePoly != null)
            {
                outsideSolid = new Solid();

                profilePoly.Rotate(Vector3.zeroVector, Vector3.unitZ, Constants.PI);
                outsideSolid.Sweep(profilePoly, openingPoly23, outsideMatID, outsideMatID, outsideMatID, outsideMatID);
                outsideSolid.Translate(0.0, (0.5 * opening.ParentDepth) - openingProps.RabbetDepth, 0.0);
            }

            Solid insideSolid = null;

            // The inside sill uses the niche depth, which also enters its final Y placement
            // together with the element thickness and inside.ExtendDepth.
            double nicheDepth = opening.GetNicheDepth(true);
            profilePoly = this.inside.CreateProfile(nicheDepth);
            if (profilePoly != null)
            {
                insideSolid = new Solid();

                // The bounding box is taken before mirroring so that any negative minimum of the
                // original profile can be restored after re-anchoring.
                BBox3 boundConstr = profilePoly.GetBBox();
                Vector3 pos0 = profilePoly.GetCenter();
                
                // Mirrors in y about the profile centre; Revert then reverses the point order,
                // which the mirror had flipped.
                Matrix4 mat = Matrix4.Mirror(new Plane(Vector3.unitY, pos0));
                profilePoly.Transform(mat);
                profilePoly.Revert();

                // Moves the mirrored box's minimum to the origin, then re-applies original
                // negative minima. For example, a Massive profile with bottomUsesAngle has a point
                // at x = -tan(alpha) * extendDepth, which keeps its offset.
                Vector3 min = -profilePoly.GetBBox().min;
                if (boundConstr.min.x < 0.0)
                    min.x += boundConstr.min.x;
                if (boundConstr.min.y < 0.0)
                    min.y += boundConstr.min.y;
                profilePoly.Translate(min);

                profilePoly.Rotate(Vector3.zeroVector, Vector3.unitZ, Constants.PI);

                insideSolid.Sweep(profilePoly, openingPoly3, insideMatID, insideMatID, insideMatID, insideMatID );
                insideSolid.Translate(
                    0.0,
                    (0.5 * opening.ParentDepth) - openingProps.RabbetDepth - elementContour.ElementThickness - nicheDepth - inside.ExtendDepth,
                    0.0);
            }

            // The mitred axis is computed only when at least one side has mitre info; its p1
            // positions the left mitre plane and its p2 the right one.
            Line2 axl = null;
            if (openingProps.MitreInfoLeft != null || openingProps.MitreInfoRight != null)
            {
                axl = WallMitreInfo.GetAxisWithMitre(openingProps.MitreInfoLeft, openingProps.MitreInfoRight, opening.Width, opening.ParentDepth, openingProps.RabbetDepth);
            }

            // The plane is placed at the axis end by copying the mitre info and setting its axis
            // position; both solids are cut with the same plane.
            if (openingProps.MitreInfoLeft != null && axl != null)
            {
                WallMitreInfo mi = new WallMitreInfo(openingProps.MitreInfoLeft);
                mi.PosAxis.CopyValuesFrom(Vector3.zeroVector);
                mi.PosAxis.x = axl.p1.x;
                mi.PosAxis.y = axl.p1.y;
                Plane pln = mi.CreateMitrePlane(true);

                ProcessMitre(ref insideSolid, pln);
                ProcessMitre(ref outsideSolid, pln);
            }
            if (openingProps.MitreInfoRight != null)
            {
                if (axl != null)
                {
                    WallMitreInfo mi = new WallMitreInfo(openingProps.MitreInfoRight);
                    mi.PosAxis.CopyValuesFrom(Vector3.zeroVector);
                    mi.PosAxis.x = axl.p2.x;
                    mi.PosAxis.y = axl.p2.y;
                    Plane pln = mi.CreateMitrePlane(false);

                    ProcessMitre(ref insideSolid, pln);
                    ProcessMitre(ref outsideSolid, pln);
                }
            }

            // The texture matrix is built from the first two points of the run the solid was swept
            // along. The outside solid is added before the inside one.
            if (outsideSolid != null)
            {
                // Texture transform
                outsideSolid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(openingPoly23.Points[0], openingPoly23.Points[1]);

                solids.Add(outsideSolid);
            }
            if (insideSolid != null)
            {
                // Texture transform
                insideSolid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(openingPoly3.Points[0], openingPoly3.Points[1]);

                int r = solids.Add(insideSolid);
            }
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Keeps only edges whose x decreases (p2.x &lt; p1.x); vertical edges are dropped. For
        /// edges (1,0)-&gt;(0,0) and (0,0)-&gt;(0,1), only the first survives. The kept edges
        /// replace the profile and are extended by the chosen sill's right and left values. If none
        /// qualify, the profile is left unchanged and unextended. The bool parameter shadows the
        /// field, hence this.inside.
        /// </summary>
        private void ProcessProfilesHorizontalRange(Poly2 profile, bool inside)
        {
            if (profile.EdgeCount < 1)
                return;

            Line2List edges = profile.GetEdges();
            Line2List li = new Line2List();
            for (int n = 0; n < edges.Count; n++)
            {
                if ((edges[n].p2.x - edges[n].p1.x) < 0.0)
                    li.Add(edges[n]);
            }
            Poly2 pof = new Poly2(li);
            if (pof.EdgeCount > 0)
            {
                profile.CopyValuesFrom(pof);

                if (inside)
                    profile.Extend(this.inside.ExtendRight, this.inside.ExtendLeft);
                else
                    profile.Extend(this.outside.ExtendRight, this.outside.ExtendLeft);
            }
        }
        /// <summary>
        /// Only single-edge paths are handled; the extended edge's end points are copied back into
        /// the first two path points in place.
        /// </summary>
        private static void ProcessProfilesMitre(Poly3 profile3, double factorL, double factorR)
        {
            if (profile3.EdgeCount != 1)
                return;

            Line3 edge3 = profile3.GetEdge(0);
						
            edge3.Extend(factorL, factorR);

            profile3.Points[0].CopyValuesFrom(edge3.p1);
            profile3.Points[1].CopyValuesFrom(edge3.p2);
        }
        /// <summary>
        /// Splits the solid at the plane and keeps the rest part, disposing the original and the
        /// mitre part. If the rest part is empty, the copy taken beforehand replaces it, so a plane
        /// that misses the solid leaves it whole. A null solid is left as is.
        /// </summary>
        private static void ProcessMitre(ref Solid s, Plane b)
        {
            if (s == null)
                return;
            Solid sC = new Solid(s);
            Solid mitreSolid = new Solid();
            Solid restSolid = new Solid();

            s.Split(b, mitreSolid, restSolid, -1);
            s.Dispose();
            mitreSolid.Dispose();

            if (!restSolid.IsEmpty)
            {
                sC.Dispose();
                s = restSolid;
            }
            else
            {
                restSolid.Dispose();
                s = sC;
            }
        }

        #endregion
    }
}
