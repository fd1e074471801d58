/*
 * Holds the display settings for an opening symbol and moves them between instances, serialized
 * streams and configuration defaults. The settings are a representation type, width and depth
 * scaling modes with their fixed values, five line and fill style sets, a 2D offset and two
 * sill-text flags. Copying goes through CopyValuesTo into a private Copy. Copy assigns scalar
 * fields and pushes the style objects and offset through their own CopyValuesTo, so the target
 * keeps its own sub-objects. ReadDefaults and WriteDefaults walk the same option names in the same
 * order. GetSymbolScaleTransformation turns the scaling settings plus the offset into a matrix for
 * a symbol.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyAEC;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;

namespace Brivelin.CyAEC.Elements.Openings
{
    #region OpeningRepresentationProperties

    /// <summary>
    /// Abstract base: a subclass supplies the element type and subtype handed to BaseProperties,
    /// and may tighten the type check in CopyValuesTo before delegating here.
    /// </summary>
    [Serializable()]
    public abstract class OpeningRepresentationProperties : BaseProperties, ICyDialogDefaultsProvider
    {
        #region Public Constants & Enums

        /// <summary>
        /// Bit values combined in the single flags field; each is read and toggled through its own
        /// bool property, and the combined value is what gets serialized and written to defaults.
        /// </summary>
        [Flags]
        public enum OpeningRepresentationFlags
        {
            ShowSillText = 0x0001,
            ShowSillTextDimension = 0x0002
        }

        /// <summary>
        /// Chooses what GetSymbolScaleTransformation scales the symbol's bounding-box width to:
        /// nothing (factor 1), the opening width passed in, or scaleWidthValue.
        /// </summary>
        public enum ScaleWidthType
        {
            None,
            OpeningWidth,
            UseValue
        }

        /// <summary>
        /// Chooses what GetSymbolScaleTransformation scales the symbol's bounding-box height to:
        /// nothing (factor 1), the parent depth passed in, or scaleDepthValue.
        /// </summary>
        public enum ScaleDepthType
        {
            None,
            ParentDepth,
            UseValue
        }

        #endregion // Public Constants & Enums

        #region Constructors & Destructors

        /// <summary>
        /// Starts with no scaling, a zero offset, no flags and fresh style objects; the style
        /// objects and offset are created here because the fields are readonly and later copies
        /// write into them instead of replacing them.
        /// </summary>
        public OpeningRepresentationProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
            // Marks a new instance as current format, the same value GetObjectData stamps before
            // writing.
            DataVersion = Version;

            representationType = OpeningRepresentationType.Default;

            scaleWidth = ScaleWidthType.None;
            scaleWidthValue = 0;

            scaleDepth = ScaleDepthType.None;
            scaleDepthValue = 0;

            topViewLineProps = new LineProperties();
            topViewFillProps = new FillProperties();
            sectionLineProps = new LineProperties();
            innerEdgeLineProps = new LineProperties();
            outerEdgeLineProps = new LineProperties();

            offset = new Vector2();

            flags = 0;
        }

        public OpeningRepresentationProperties(OpeningRepresentationProperties source)
            : base(source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            // The destination's own style objects and offset must exist before Copy runs, because
            // Copy writes values into them rather than assigning new ones.
            topViewLineProps = new LineProperties();
            topViewFillProps = new FillProperties();
            sectionLineProps = new LineProperties();
            innerEdgeLineProps = new LineProperties();
            outerEdgeLineProps = new LineProperties();

            offset = new Vector2();

            // Copy is private but callable on source because it is the same class; it fills every
            // field, including representation type, scaling and flags.
            source.Copy(this);
        }

        #endregion // Constructors & Destructors

        #region Serialization Constructor

        /// <summary>
        /// Fields present in every stored version are read unconditionally; Offset and Flags are
        /// only attempted when DataVersion is at least Version (10), and anything lower gets a zero
        /// offset and no flags.
        /// </summary>
        protected OpeningRepresentationProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            representationType = (OpeningRepresentationType)info.GetValue("RepresentationType", typeof(OpeningRepresentationType));

            scaleWidth = (ScaleWidthType)info.GetValue("ScaleWidth", typeof(ScaleWidthType));
            scaleWidthValue = (double)info.GetValue("ScaleWidthValue", typeof(double));

            scaleDepth = (ScaleDepthType)info.GetValue("ScaleDepth", typeof(ScaleDepthType));
            scaleDepthValue = (double)info.GetValue("ScaleDepthValue", typeof(double));

            topViewLineProps = (LineProperties)info.GetValue("TopViewLineProps", typeof(LineProperties));
            topViewFillProps = (FillProperties)info.GetValue("TopViewFillProps", typeof(FillProperties));
            sectionLineProps = (LineProperties)info.GetValue("SectionLineProps", typeof(LineProperties));
            innerEdgeLineProps = (LineProperties)info.GetValue("InnerEdgeLineProps", typeof(LineProperties));
            outerEdgeLineProps = (LineProperties)info.GetValue("OuterEdgeLineProps", typeof(LineProperties));

            if (DataVersion >= Version)
            {
                // A missing entry makes GetValue throw SerializationException, which is logged at
                // debug level before falling back. Example: Offset read but Flags missing keeps
                // the read offset and only resets flags to 0; Offset missing leaves offset null,
                // so a new one is created.
                try
                {
                    offset = (Vector2)info.GetValue("Offset", typeof(Vector2));
                    flags = (OpeningRepresentationFlags)info.GetValue("Flags", typeof(OpeningRepresentationFlags));
                }
                catch (SerializationException ex)
                {
                    Logging.Log(this, "CD002028", ex.Message, LoggingType.Debug);

                    if (offset == null)
                    {
                        offset = new Vector2();
                    }

                    flags = 0;
                }
            }
            else
            {
                offset = new Vector2();
                flags = 0;
            }
        }

        #endregion // Serialization Constructor

        #region CyDialogData Members overrides

        /// <summary>
        /// Copying onto itself returns early, and a destination that is not an
        /// OpeningRepresentationProperties throws, so Copy always gets a usable target. A subclass
        /// overrides this to demand its own type before calling here.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            OpeningRepresentationProperties d = destination as OpeningRepresentationProperties;
            if (d == null)
            {
                throw new BaseArgumentException("DB012064", "destination");
            }

            Copy(d);
        }

        #endregion // CyDialogData Members overrides

        #region ICyDialogDefaultsProvider Members overrides

        /// <summary>
        /// Each option overrides the current value only when it exists and its value is non-null,
        /// so absent options leave constructor or earlier values untouched. Values are cast
        /// straight to the field types, so a double option holding another boxed type throws
        /// InvalidCastException.
        /// </summary>
        public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
            {
                return false;
            }

            CyConfigOption option;

            option = category.Options[@"RepresentationType"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    representationType = (OpeningRepresentationType)option.Value;
                }
            }

            option = category.Options[@"ScaleWidth"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    scaleWidth = (ScaleWidthType)option.Value;
                }
            }
            option = category.Options[@"ScaleWidthValue"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    scaleWidthValue = (double)option.Value;
                }
            }

            option = category.Options[@"ScaleDepth"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    scaleDepth = (ScaleDepthType)option.Value;
                }
            }
            option = category.Options[@"ScaleDepthValue"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    scaleDepthValue = (double)option.Value;
                }
            }

            // Offset has no setter, so its components are written in place on the existing
            // Vector2.
            option = category.Options[@"OffsetX"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    offset.x = (double)option.Value;
                }
            }
            option = category.Options[@"OffsetY"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    offset.y = (double)option.Value;
                }
            }

            option = category.Options[@"Flags"];
            if (option != null)
            {
                if (option.Value != null)
                {
                    flags = (OpeningRepresentationFlags)option.Value;
                }
            }

            bool ok = true;

            // The top-view line and fill sets are read with whatever PrefixIndex eventArgs arrived
            // with.
            ok = topViewLineProps.ReadDefaults(eventArgs);
            ok = topViewFillProps.ReadDefaults(eventArgs);

            // The three remaining line sets share one eventArgs, so PrefixIndex (0, 1, 2) is the
            // only thing that differs between their calls; it is set back to -1 afterwards. The ok
            // results are not used: once a category exists the method returns true.
            eventArgs.PrefixIndex = 0;
            ok = sectionLineProps.ReadDefaults(eventArgs);
            eventArgs.PrefixIndex = 1;
            ok = innerEdgeLineProps.ReadDefaults(eventArgs);
            eventArgs.PrefixIndex = 2;
            ok = outerEdgeLineProps.ReadDefaults(eventArgs);
            eventArgs.PrefixIndex = -1;

            return true;
        }

        /// <summary>
        /// Mirrors ReadDefaults with the same option names and PrefixIndex sequence, so values
        /// written here are found by the next read. The result comes only from PersistChanges on
        /// the category's configuration, or is false when there is no category.
        /// </summary>
        public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
            {
                return false;
            }

            CyConfigOption option;

            option = category.Options[@"RepresentationType", true];
            if (option != null)
            {
                option.Value = representationType;
            }

            option = category.Options[@"ScaleWidth", true];
            if (option != null)
            {
                option.Value = scaleWidth;
            }
            option = category.Options[@"ScaleWidthValue", true];
            if (option != null)
            {
                option.Value = scaleWidthValue;
            }

            option = category.Options[@"ScaleDepth", true];
            if (option != null)
            {
                option.Value = scaleDepth;
            }
            option = category.Options[@"ScaleDepthValue", true];
            if (option != null)
            {
                option.Value = scaleDepthValue;
            }

            option = category.Options[@"OffsetX", true];
            if (option != null)
            {
                option.Value = offset.x;
            }
            option = category.Options[@"OffsetY", true];
            if (option != null)
            {
                option.Value = offset.y;
            }

            option = category.Options[@"Flags", true];
            if (option != null)
            {
                // Flags is stored as a plain int rather than as the enum value.
                option.Value = (int)flags;
            }

            bool ok = true;

            ok = topViewLineProps.WriteDefaults(eventArgs);
            ok = topViewFillProps.WriteDefaults(eventArgs);

            eventArgs.PrefixIndex = 0;
            ok = sectionLineProps.WriteDefaults(eventArgs);
            eventArgs.PrefixIndex = 1;
            ok = innerEdgeLineProps.WriteDefaults(eventArgs);
            eventArgs.PrefixIndex = 2;
            ok = outerEdgeLineProps.WriteDefaults(eventArgs);
            eventArgs.PrefixIndex = -1;

            return category.Configuration.PersistChanges();
        }

        #endregion // ICyDialogDefaultsProvider Members overrides

        #region ISerializable Members overrides

        /// <summary>
        /// DataVersion is stamped with Version before the base writes its data, so the stored
        /// version tells the serialization constructor that Offset and Flags follow.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            DataVersion = Version;

            base.GetObjectData(info, context);

            info.AddValue("RepresentationType", representationType);

            info.AddValue("ScaleWidth", scaleWidth);
            info.AddValue("ScaleWidthValue", scaleWidthValue);

            info.AddValue("ScaleDepth", scaleDepth);
            info.AddValue("ScaleDepthValue", scaleDepthValue);

            info.AddValue("TopViewLineProps", topViewLineProps);
            info.AddValue("TopViewFillProps", topViewFillProps);
            info.AddValue("SectionLineProps", sectionLineProps);
            info.AddValue("InnerEdgeLineProps", innerEdgeLineProps);
            info.AddValue("OuterEdgeLineProps", outerEdgeLineProps);

            info.AddValue("Offset", offset);
            info.AddValue("Flags", flags);
        }

        #endregion // ISerializable Members overrides

        #region Public Properties

        public OpeningRepresentationType RepresentationType
        {
            get
            {
                return representationType;
            }
            set
            {
                representationType = value;
            }
        }

        public bool ShowSillText
        {
            get
            {
                return FlagSet.AllFlagsSet(flags, OpeningRepresentationFlags.ShowSillText);
            }
            set
            {
                // Works on an int copy of flags because the FlagSet helpers take an int by ref;
                // the result is cast back to the enum afterwards.
                int temp = (int)flags;

                if (value)
                {
                    FlagSet.SetFlag(ref temp, (int)OpeningRepresentationFlags.ShowSillText);
                }
                else
                {
                    FlagSet.RemoveFlag(ref temp, (int)OpeningRepresentationFlags.ShowSillText);
                }

                flags = (OpeningRepresentationFlags)temp;
            }
        }

        public bool ShowSillTextDimension
        {
            get
            {
                return FlagSet.AllFlagsSet(flags, OpeningRepresentationFlags.ShowSillTextDimension);
            }
            set
            {
                // Same int round trip as ShowSillText, acting on the dimension bit.
                int temp = (int)flags;

                if (value)
                {
                    FlagSet.SetFlag(ref temp, (int)OpeningRepresentationFlags.ShowSillTextDimension);
                }
                else
                {
                    FlagSet.RemoveFlag(ref temp, (int)OpeningRepresentationFlags.ShowSillTextDimension);
                }

                flags = (OpeningRepresentationFlags)temp;
            }
        }

        public ScaleWidthType ScaleWidth
        {
            get { return scaleWidth; }
            set { scaleWidth = value; }
        }

        public double ScaleWidthValue
        {
            get { return scaleWidthValue; }
            set { scaleWidthValue = value; }
        }

        public ScaleDepthType ScaleDepth
        {
            get { return scaleDepth; }
            set { scaleDepth = value; }
        }

        public double ScaleDepthValue
        {
            get { return scaleDepthValue; }
            set { scaleDepthValue = value; }
        }

        /// <summary>
        /// Get-only, but it returns the live Vector2, so a caller changing its components changes
        /// this object's offset.
        /// </summary>
        public Vector2 Offset
        {
            get { return offset; }
        }

        /// <summary>
        /// The style objects are exposed directly and never replaced, so edits made through these
        /// properties stay on this instance and are what Copy pushes to other instances.
        /// </summary>
        public LineProperties TopViewLineProps
        {
            get
            {
                return topViewLineProps;
            }
        }

        public FillProperties TopViewFillProps
        {
            get
            {
                return topViewFillProps;
            }
        }

        public LineProperties SectionLineProps
        {
            get
            {
                return sectionLineProps;
            }
        }

        public LineProperties InnerEdgeLineProps
        {
            get
            {
                return innerEdgeLineProps;
            }
        }

        public LineProperties OuterEdgeLineProps
        {
            get
            {
                return outerEdgeLineProps;
            }
        }

        #endregion // Public Properties

        #region Public Helpers

        /// <summary>
        /// Builds an X scale from the symbol's bounding-box width and a Y scale from its height,
        /// then adds the offset as a translation. The scale stays 1 unless the symbol is non-null,
        /// non-empty and has positive width and height, which also keeps the divisions away from
        /// zero. Example: bbox 2 × 0.5, OpeningWidth with objectWidth 0.9 gives scaleX 0.45;
        /// UseValue with scaleDepthValue 0.3 gives scaleY 0.6.
        /// </summary>
        public Matrix4 GetSymbolScaleTransformation(V2DObjectList symbol, double objectWidth, double parentDepth)
        {
            double scaleX = 1;
            double scaleY = 1;

            if (symbol != null)
            {
                if (symbol.Count > 0)
                {
                    V2DBoundingBox symbolBbox = symbol.GetBoundingBox();
                    if (symbolBbox.Width > 0)
                    {
                        if (symbolBbox.Height > 0)
                        {
                            switch (scaleWidth)
                            {
                                case ScaleWidthType.OpeningWidth:
                                    scaleX = objectWidth / symbolBbox.Width;
                                    break;
                                case ScaleWidthType.UseValue:
                                    scaleX = scaleWidthValue / symbolBbox.Width;
                                    break;
                                case ScaleWidthType.None:
                                    break;
                            }

                            switch (scaleDepth)
                            {
                                case ScaleDepthType.ParentDepth:
                                    scaleY = parentDepth / symbolBbox.Height;
                                    break;
                                case ScaleDepthType.UseValue:
                                    scaleY = scaleDepthValue / symbolBbox.Height;
                                    break;
                                case ScaleDepthType.None:
                                    break;
                            }
                        }
                    }
                }
            }

            // With both modes None, or a degenerate symbol, this is the identity scale and only
            // the offset translation remains; Z is always left at 1.
            Matrix4 m = Matrix4.Scaling(scaleX, scaleY, 1);

            // The 2D offset is widened to a Vector3 and applied with PostTranslate once the scale
            // matrix is built.
            m.PostTranslate(new Vector3(offset));

            return m;
        }

        #endregion // Public Helpers

        #region Private Helpers

        /// <summary>
        /// Scalars and flags are assigned, while the five style sets and the offset are copied
        /// value by value into the destination's own objects, so the two instances never share
        /// them.
        /// </summary>
        private void Copy(OpeningRepresentationProperties dest)
        {
            dest.representationType = representationType;
            dest.scaleWidth = scaleWidth;
            dest.scaleWidthValue = scaleWidthValue;
            dest.scaleDepth = scaleDepth;
            dest.scaleDepthValue = scaleDepthValue;
            topViewLineProps.CopyValuesTo(dest.topViewLineProps);
            topViewFillProps.CopyValuesTo(dest.topViewFillProps);
            sectionLineProps.CopyValuesTo(dest.sectionLineProps);
            innerEdgeLineProps.CopyValuesTo(dest.innerEdgeLineProps);
            outerEdgeLineProps.CopyValuesTo(dest.outerEdgeLineProps);
            offset.CopyValuesTo(dest.offset);
            dest.flags = flags;
        }

        #endregion // Private Helpers

        #region Private Data

        private OpeningRepresentationType representationType;

        /// <summary>
        /// scaleWidthValue is the target width used only in UseValue mode, and scaleDepthValue is
        /// the target depth likewise.
        /// </summary>
        private ScaleWidthType scaleWidth;
        private double scaleWidthValue;

        private ScaleDepthType scaleDepth;
        private double scaleDepthValue;

        /// <summary>
        /// Set once in each constructor and afterwards only changed in place.
        /// </summary>
        private readonly LineProperties topViewLineProps;
        private readonly FillProperties topViewFillProps;

        private readonly LineProperties sectionLineProps;
        private readonly LineProperties innerEdgeLineProps;
        private readonly LineProperties outerEdgeLineProps;

        private readonly Vector2 offset;

        private OpeningRepresentationFlags flags;

        /// <summary>
        /// The serialization constructor treats a stored DataVersion below this value as lacking
        /// the Offset and Flags entries.
        /// </summary>
        private const int Version = 10; // DataVersion

        #endregion // Private Data
    }

    #endregion // OpeningRepresentationProperties
}
