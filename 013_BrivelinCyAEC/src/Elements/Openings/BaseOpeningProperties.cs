/*
 * Holds mitre and rabbet settings for opening objects and uses them to reshape opening outlines in
 * 2D and 3D. Values move between instances through CopyValuesToBaseOpeningProperties, which the
 * copy constructor, CopyValuesTo and Clone share. They are saved and restored through
 * GetObjectData and the serialization constructor, and read from or written to configuration
 * through ReadDefaults and WriteDefaults. After fresh construction or deserialization,
 * InitBaseOpeningProperties marks mitre and rabbet disabled when the owner type is BaseRoofWindow.
 * The geometry methods change the given polygon in place. ApplyLayerInfo and ApplyDepthLimit
 * adjust rabbetDepth against the parent's layers or a wall depth.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Openings
{
    /// <summary>Represents the properties for <see cref="BaseOpening"/>
    /// based <see cref="BaseObject">objects</see>.</summary>
    [Serializable]
    public class BaseOpeningProperties : BaseProperties,
                                         ICyDialogPageProvider,
                                         ICyDialogDefaultsProvider
    {
        #region Constructors
        /// <summary>Constructs a new instance of the <see cref="BaseOpeningProperties"/> class.</summary>
        /// <param name="baseObjectType">The type of the <see cref="BaseObject"/> to which the
        /// properties will belong.</param>
        /// <param name="subType">An integer identifying the object's sub-type.</param>
        public BaseOpeningProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
            // Passing true means a new roof-window instance also has both mitre flags cleared,
            // rabbet type None and depth 0, replacing the field initializer values.
            InitBaseOpeningProperties(true);
        }

        /// <summary>Construct a new instance of the <see cref="BaseOpeningProperties"/> class, copying
        /// existing properties from a specified instance, deeply similar to deep copy, but specific
        /// to the <see cref="BaseOpeningProperties"/> class.</summary>
        /// <param name="source">The instance that needs to be copied.</param>
        public BaseOpeningProperties(BaseOpeningProperties source)
            : base(source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source");

            // Copies every field from source into this instance, including the disabled flags, so
            // InitBaseOpeningProperties is not needed here.
            source.CopyValuesToBaseOpeningProperties(this);
        }

        /// <summary>A serialization constructor.</summary>
        /// <param name="info">The who's content to deserialize.</param>
        /// <param name="context">The deserialization context.</param>
        protected BaseOpeningProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The key names must match those written in GetObjectData exactly. The disabled flags
            // are not stored, so they are rebuilt at the end of this constructor.
            mitreLeftAllowed = (bool)info.GetValue("mitreLeftAllowed", typeof(bool));
            mitreRightAllowed = (bool)info.GetValue("mitreRightAllowed", typeof(bool));
            mitreLeftInfo = (WallMitreInfo)info.GetValue("mitreLeftInfo", typeof(WallMitreInfo));
            mitreRightInfo = (WallMitreInfo)info.GetValue("mitreRightInfo", typeof(WallMitreInfo));

            rabbetType = (RabbetType)info.GetValue("rabbetType", typeof(RabbetType));
            rabbetDepth = (double)info.GetValue("rabbetDepth", typeof(double));
            rabbetTop = (double)info.GetValue("rabbetTop", typeof(double));
            rabbetLeft = (double)info.GetValue("rabbetLeft", typeof(double));
            rabbetRight = (double)info.GetValue("rabbetRight", typeof(double));
            rabbetBottom = (double)info.GetValue("rabbetBottom", typeof(double));

            // Passing false only restores the roof-window disabled flags and keeps the
            // deserialized mitre and rabbet values.
            InitBaseOpeningProperties(false);
        }
        #endregion

        #region Methods
        /// <summary>Copy <see cref="BaseOpeningProperties"/> specific values from this instance
        /// to a specified <see cref="CyDialogData"/> instance.</summary>
        /// <param name="destination">The destination property instance.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            // Copying onto itself does nothing.
            if (destination == this)
                return;

            BaseOpeningProperties baseOpeningProperties = destination as BaseOpeningProperties;

            // The destination must be a BaseOpeningProperties or a subclass of it; any other
            // CyDialogData throws with a localized message.
            if (baseOpeningProperties == null)
                throw new BaseArgumentException(ResourceHelper.GetString("strResDialogPropsTypeMismatch"), "destination");

            CopyValuesToBaseOpeningProperties(baseOpeningProperties);
        }
        #endregion

        #region ICyDialogPageProvider Members
        /// <summary>Adds dialog pages to a specified <see cref="CyDialogPageArgs"/> instance.</summary>
        /// <param name="args">The dialog page information.</param>
        /// <returns><b>True</b> if successful.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Both events receive the same args object, in "adding" then "added" order, so
            // handlers of the second event see any pages added by the first. The method returns
            // true whatever the handlers do.
            AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(e);
            FireAddedDialogPages(e);

            return true;
        }
        #endregion

        #region ICyDialogDefaultsProvider Members
        /// <summary>Read the defaults to the dialog.</summary>
        /// <param name="eventArgs">The dialog information.</param>
        /// <returns><b>True</b> if successful.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // A missing category returns false and leaves every field unchanged.
            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category == null)
                return false;

            // Opening
            // Mitre
            CyConfigOption option = category.Options["MitreLeftAllowed"];

            // Each option is applied only when it exists and has a non-null value, so absent keys
            // keep the current field value. The value is cast directly, so a stored value of
            // another type throws. Mitre info objects and disabled flags are not read from
            // defaults.
            if (option != null)
                if (option.Value != null)
                    mitreLeftAllowed = (bool)option.Value;

            option = category.Options["MitreRightAllowed"];

            if (option != null)
                if (option.Value != null)
                    mitreRightAllowed = (bool)option.Value;

            // Rabbet
            option = category.Options["RabbetType"];

            if (option != null)
                if (option.Value != null)
                    rabbetType = (RabbetType)option.Value;

            option = category.Options["RabbetDepth"];

            if (option != null)
                if (option.Value != null)
                    rabbetDepth = (double)option.Value;

            option = category.Options["RabbetTop"];

            if (option != null)
                if (option.Value != null)
                    rabbetTop = (double)option.Value;

            option = category.Options["RabbetLeft"];

            if (option != null)
                if (option.Value != null)
                    rabbetLeft = (double)option.Value;

            option = category.Options["RabbetRight"];

            if (option != null)
                if (option.Value != null)
                    rabbetRight = (double)option.Value;

            option = category.Options["RabbetBottom"];

            if (option != null)
                if (option.Value != null)
                    rabbetBottom = (double)option.Value;

            // Returns true even when none of the options were found.
            return true;
        }

        /// <summary>Write the dialog's values as defaults.</summary>
        /// <param name="eventArgs">The dialog information.</param>
        /// <returns><b>True</b> if successful.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category == null)
                return false;

            // Opening
            // Mitre
            CyConfigOption option = category.Options["MitreLeftAllowed", true];

            // The same eight keys are written here that ReadDefaults reads, so a value written
            // here is read back there. Any option lookup returning null is skipped silently.
            if (option != null)
                option.Value = mitreLeftAllowed;

            option = category.Options["MitreRightAllowed", true];

            if (option != null)
                option.Value = mitreRightAllowed;

            // Rabbet
            option = category.Options["RabbetType", true];

            if (option != null)
                option.Value = rabbetType;

            option = category.Options["RabbetDepth", true];

            if (option != null)
                option.Value = rabbetDepth;

            option = category.Options["RabbetTop", true];

            if (option != null)
                option.Value = rabbetTop;

            option = category.Options["RabbetLeft", true];

            if (option != null)
                option.Value = rabbetLeft;

            option = category.Options["RabbetRight", true];

            if (option != null)
                option.Value = rabbetRight;

            option = category.Options["RabbetBottom", true];

            if (option != null)
                option.Value = rabbetBottom;

            // Runs only after all options are assigned; its result becomes this method's result.
            return category.Configuration.PersistChanges();
        }
        #endregion

        #region ICloneable Members
        /// <summary>Generates a clone of this instance.</summary>
        /// <returns>The cloned object.</returns>
        public override object Clone()
        {
            // The copy constructor creates new WallMitreInfo instances from the originals, so the
            // clone does not hold this instance's mitre info references.
            return new BaseOpeningProperties(this);
        }
        #endregion

        #region ISerializable Members
        /// <summary>Implementation of <see cref="ISerializable"/>.</summary>
        /// <param name="info">The who's content to be serialized.</param>
        /// <param name="context">The serialization context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base data is written first. Each key is paired with a read in the serialization
            // constructor, so renaming one side breaks loading of existing data.
            base.GetObjectData(info, context);

            info.AddValue("mitreLeftAllowed", mitreLeftAllowed);
            info.AddValue("mitreRightAllowed", mitreRightAllowed);
            // The mitre info values may be null and are stored as null.
            info.AddValue("mitreLeftInfo", mitreLeftInfo);
            info.AddValue("mitreRightInfo", mitreRightInfo);

            info.AddValue("rabbetType", rabbetType);
            info.AddValue("rabbetDepth", rabbetDepth);
            info.AddValue("rabbetTop", rabbetTop);
            info.AddValue("rabbetLeft", rabbetLeft);
            info.AddValue("rabbetRight", rabbetRight);
            info.AddValue("rabbetBottom", rabbetBottom);
        }
        #endregion

        #region Properties
        /// <summary>Determines if mitred is disabled.</summary>
        public bool MitreDisabled { get { return mitreDisabled; } }

        /// <summary>Determines if mitre is allowed on the left side.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strMitreLeftAllowed",
                            AssignablePropertyType.Dialog)]
        public bool MitreLeftAllowed
        {
            get { return mitreLeftAllowed; }
            set { mitreLeftAllowed = value; }
        }

        /// <summary>Determines if mitre is allowed on the right side.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strMitreRightAllowed",
                            AssignablePropertyType.Dialog)]
        public bool MitreRightAllowed
        {
            get { return mitreRightAllowed; }
            set { mitreRightAllowed = value; }
        }

        /// <summary>Gets or sets the mitre info on the left side.</summary>
        public WallMitreInfo MitreInfoLeft
        {
            // The setter stores the reference as given, so later changes to that WallMitreInfo
            // show here. A null value gives a zero mitre offset on that side in ApplyMitre2D and
            // leaves points untouched in ApplyMitre3D.
            get { return mitreLeftInfo; }
            set { mitreLeftInfo = value; }
        }

        /// <summary>Gets or sets the mitre info on the right side.</summary>
        public WallMitreInfo MitreInfoRight
        {
            get { return mitreRightInfo; }
            set { mitreRightInfo = value; }
        }

        /// <summary>Determines if rabbet is disabled.</summary>
        public bool RabbetDisabled { get { return rabbetDisabled; } }

        /// <summary>Gets or sets the type of the rabbet.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strRabbetType",
                            AssignablePropertyType.Dialog)]
        public RabbetType RabbetType
        {
            // The setter does not clamp rabbetDepth; ApplyDepthLimit must be called to bring the
            // depth into range for the new type.
            get { return rabbetType; }
            set { rabbetType = value; }
        }

        /// <summary>Gets or sets the rabbet depth.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strRabbetDepth",
                            AssignablePropertyType.Dialog)]
        public double RabbetDepth
        {
            // Any value is accepted here, including negative ones. Limits come only from
            // ApplyDepthLimit and snapping only from ApplyLayerInfo.
            get { return rabbetDepth; }
            set { rabbetDepth = value; }
        }

        /// <summary>Gets or sets the rabbet top.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strRabbetTop",
                            AssignablePropertyType.Dialog)]
        public double RabbetTop
        {
            get { return rabbetTop; }
            set { rabbetTop = value; }
        }

        /// <summary>Gets or sets the rabbet left.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strRabbetLeft",
                            AssignablePropertyType.Dialog)]
        public double RabbetLeft
        {
            get { return rabbetLeft; }
            set { rabbetLeft = value; }
        }

        /// <summary>Gets or sets the rabbet right.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strRabbetRight",
                            AssignablePropertyType.Dialog)]
        public double RabbetRight
        {
            get { return rabbetRight; }
            set { rabbetRight = value; }
        }

        /// <summary>Gets or sets the rabbet bottom.</summary>
        [AssignableProperty(typeof(ResourceHelper),
                            "strRabbetBottom",
                            AssignablePropertyType.Dialog)]
        public double RabbetBottom
        {
            get { return rabbetBottom; }
            set { rabbetBottom = value; }
        }
        #endregion

        #region Internal Properties Members
        /// <summary>Applies the rabbet on a 2D polygon.</summary>
        /// <param name="poly">The 2D poly geometry.</param>
        internal void ApplyRabbet2D(Poly2 poly)
        {
            // A polygon with no edges is left unchanged.
            if (poly.EdgeCount < 1)
                return;

            Line2 line = new Line2();

            // One offset per edge, indexed in the same order as GetEdge.
            double[] distanceArray = new double[poly.EdgeCount];

            for (int i = 0; i < poly.EdgeCount; i++)
            {
                // The single Line2 is reused and filled for each edge.
                poly.GetEdge(i, line);

                double dx = line.p2.x - line.p1.x;
                double dy = line.p2.y - line.p1.y;

                // Edges are sorted by their main direction. Mostly upward edges (dy greater than
                // |dx|) get rabbetLeft, mostly rightward get rabbetTop, mostly downward get
                // rabbetRight, and all others get rabbetBottom. For the rectangle
                // (0,0),(0,1),(1,1),(1,0), the edges get left, top, right and bottom in turn.
                // Exact 45-degree diagonals and zero-length edges match no test and fall through
                // to rabbetBottom.
                if (dx < 0 && dy > 0 && dy > Util.Abs(dx) ||
                    dx >= 0 && dy > 0 && dy > dx)
                {
                    distanceArray[i] = rabbetLeft;
                    continue;
                }

                if (dx > 0 && dy > 0 && dx > dy ||
                    dx > 0 && dy <= 0 && dx > Util.Abs(dy))
                {
                    distanceArray[i] = rabbetTop;
                    continue;
                }

                if (dx > 0 && dy < 0 && dx < Util.Abs(dy) ||
                    dx <= 0 && dy < 0 && Util.Abs(dx) < Util.Abs(dy))
                {
                    distanceArray[i] = rabbetRight;
                    continue;
                }

                distanceArray[i] = rabbetBottom;
            }

            // Passes the per-edge distances to MoveEdgesParallelEx, which shifts the polygon's
            // edges in place.
            bool ok = poly.MoveEdgesParallelEx(distanceArray);
        }

        /// <summary>Calculates a poly based on a mitre specification.</summary>
        internal void ApplyMitre2D(Poly2 poly, bool dependOnHeight, double rabbetOffset, double height)
        {
            // A polygon with no edges is left unchanged.
            if (poly.EdgeCount < 1)
                return;

            double leftOffset = 0;
            double rightOffset = 0;

            // A null mitre info leaves that side's offset at 0. When dependOnHeight is false, 0 is
            // passed as the first argument instead of height.
            if (mitreLeftInfo != null)
                leftOffset = mitreLeftInfo.GetMitreOffset(dependOnHeight == true ? height : 0, rabbetOffset, height);

            if (mitreRightInfo != null)
                rightOffset = mitreRightInfo.GetMitreOffset(dependOnHeight == true ? height : 0, rabbetOffset, height);

            BBox2 bb = poly.GetBBox();

            // Both offsets are added, so a positive left offset moves the left boundary right and
            // a positive right offset moves the right boundary right.
            bb.min.x += leftOffset;
            bb.max.x += rightOffset;

            // Find points on the left and right sides and stretch them
            for (int i = 0; i < poly.PointCount; i++)
            {
                // The modulo wraps the last point to the first so the closing edge is also
                // checked.
                int closePoint = (i + 1) % poly.PointCount;

                double diffX = poly.Points[closePoint].x - poly.Points[i].x;
                double diffY = poly.Points[closePoint].y - poly.Points[i].y;

                // Edges whose y change is near zero, within 0.0001, are horizontal and are
                // skipped. Only rising or falling edges are snapped.
                if (Util.NearZero(diffY, 0.0001))
                    continue;

                // Together the two tests reduce to diffY > 0. Both endpoints of a rising edge move
                // to the shifted left x, and those of a falling edge to the shifted right x. In
                // the clockwise rectangle used above, the left side rises and the right side
                // falls. Slanted sides become vertical. The box is taken before the loop, so later
                // edges still use the original bounds.
                if (diffX < 0 && diffY > 0 ||
                    diffX >= 0 && diffY > 0)
                {
                    poly.Points[i].x = bb.min.x;
                    poly.Points[closePoint].x = bb.min.x;
                }
                else
                    if (diffX > 0 && diffY < 0 ||
                        diffX <= 0 && diffY < 0)
                {
                    poly.Points[i].x = bb.max.x;
                    poly.Points[closePoint].x = bb.max.x;
                }
            }
        }

        /// <summary>Calculates a poly based on a mitre specification.</summary>
        internal void ApplyMitre3D(Poly3 poly)
        {
            if (poly.EdgeCount < 1)
                return;

            // The box is taken once before any point moves, so every point uses the original
            // extents.
            BBox3 bb = poly.GetBBox();

            for (int i = 0; i < poly.PointCount; i++)
            {
                // localDepth counts from the box's minimum y. With a depth of 0.3 and a point at
                // min y plus 0.1, GetMitreOffset receives 0.2 as remaining depth.
                double localDepth = poly.Points[i].y - bb.min.y;

                // The side is chosen by the sign of x alone. Points at x = 0 or greater count as
                // right.
                if (poly.Points[i].x < 0) // Left
                {
                    if (mitreLeftInfo != null)
                    {
                        double mitreOffset = mitreLeftInfo.GetMitreOffset(bb.Depth - localDepth, rabbetDepth, bb.Depth);
                        // The point's x is replaced by the box's left edge plus the offset, so
                        // left points at the same depth end at the same x.
                        poly.Points[i].x = bb.min.x + mitreOffset;
                    }
                }
                else // Right
            {
                    if (mitreRightInfo != null)
                    {
                        double mitreOffset = mitreRightInfo.GetMitreOffset(bb.Depth - localDepth, rabbetDepth, bb.Depth);
                        poly.Points[i].x = bb.max.x + mitreOffset;
                    }
                }
            }
        }

        /// <summary>Applies layer info to openings that are wall on a wall.</summary>
        internal void ApplyLayerInfo(BaseOpening modifiedOpening)
        {
            // Only a parent that is an AECElement is considered; otherwise nothing changes.
            AECElement parent = modifiedOpening.Parent as AECElement;

            if (parent != null)
            {
                // Find the "correct" wall depth
                BaseLayoutProperties layoutProps = null;

                // Uses the first BaseLayoutProperties found among the parent's properties.
                foreach (var props in parent.Properties)
                {
                    layoutProps = props as BaseLayoutProperties;
                    if (layoutProps != null)
                        break;
                }

                if (layoutProps != null)
                {
                    double layerDepth = 0;

                    // Layer widths are summed in order. If RabbetDepth lies within 0.0001 of any
                    // running total, it is set exactly to that total and the search stops. With
                    // widths 0.1 and 0.2, a depth of 0.29995 becomes 0.3. Depths not near any
                    // boundary stay as they are.
                    foreach (BaseLayer layer in layoutProps.Layers)
                    {
                        layerDepth += layer.Width;

                        if (Math.Abs(this.RabbetDepth - layerDepth) < 0.0001)
                        {
                            this.RabbetDepth = layerDepth;
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Clamps rabbetDepth to the wall depth so that at least MinClosedSideThickness remains on the closed side.
        /// Inside keeps the value between MinClosedSideThickness and depth. Outside keeps it between 0 and depth - MinClosedSideThickness.
        /// For example, with depth 0.3, Outside caps at 0.299. Other rabbet types are left
        /// unchanged.
        /// </summary>
        internal void ApplyDepthLimit(double depth)
        {
            switch (rabbetType)
            {
                default:
                    break;
                case RabbetType.Inside:
                    // With depth 0.3, an Inside rabbet depth of 0.5 becomes 0.3, and a depth of 0
                    // becomes 0.001.
                    if (rabbetDepth > depth)
                        rabbetDepth = depth;

                    // The lower bound is checked last, so if depth is below MinClosedSideThickness, Inside ends at MinClosedSideThickness,
                    // which is greater than depth.
                    if (rabbetDepth < MinClosedSideThickness)
                        rabbetDepth = MinClosedSideThickness;

                    break;
                case RabbetType.Outside:
                    // With depth 0.3, an Outside rabbet depth of -0.05 passes the first test and
                    // is raised to 0 by the second.
                    if (rabbetDepth > depth - MinClosedSideThickness)
                        rabbetDepth = depth - MinClosedSideThickness;

                    // The lower bound is checked last, so a depth below MinClosedSideThickness gives 0 rather than a
                    // negative value.
                    if (rabbetDepth < 0)
                        rabbetDepth = 0;

                    break;
            }
        }
        #endregion

        #region Private Members
        /// <summary>
        /// Shared by the copy constructor and CopyValuesTo. It copies every field, including the
        /// disabled flags that serialization does not store.
        /// </summary>
        private void CopyValuesToBaseOpeningProperties(BaseOpeningProperties destination)
        {
            destination.mitreDisabled = mitreDisabled;
            destination.mitreLeftAllowed = mitreLeftAllowed;
            destination.mitreRightAllowed = mitreRightAllowed;

            // An existing destination WallMitreInfo is updated through CopyValuesFrom rather than
            // replaced, so other holders of that object see the new values. A null source clears
            // the destination.
            if (mitreLeftInfo != null)
            {
                if (destination.mitreLeftInfo == null)
                    destination.mitreLeftInfo = new WallMitreInfo(mitreLeftInfo);
                else
                    destination.mitreLeftInfo.CopyValuesFrom(mitreLeftInfo);
            }
            else
                destination.mitreLeftInfo = null;

            if (mitreRightInfo != null)
            {
                if (destination.mitreRightInfo == null)
                    destination.mitreRightInfo = new WallMitreInfo(mitreRightInfo);
                else
                    destination.mitreRightInfo.CopyValuesFrom(mitreRightInfo);
            }
            else
                destination.mitreRightInfo = null;

            destination.rabbetDisabled = rabbetDisabled;
            destination.rabbetType = rabbetType;
            destination.rabbetDepth = rabbetDepth;
            destination.rabbetTop = rabbetTop;
            destination.rabbetLeft = rabbetLeft;
            destination.rabbetRight = rabbetRight;
            destination.rabbetBottom = rabbetBottom;
        }

        private void InitBaseOpeningProperties(bool init)
        {
            // The comparison is on the exact type, so subclasses of BaseRoofWindow are not
            // matched.
            if (this.BaseObjectType == typeof(BaseRoofWindow))
            {
                this.mitreDisabled = true;
                this.rabbetDisabled = true;

                // Only fresh construction resets values. rabbetTop, rabbetLeft, rabbetRight and
                // rabbetBottom keep their initializer values even for roof windows.
                if (init)
                {
                    this.mitreLeftAllowed = false;
                    this.mitreRightAllowed = false;

                    this.rabbetType = RabbetType.None;
                    this.rabbetDepth = 0;
                }
            }
        }

        /// <summary>
        /// Used only by ApplyDepthLimit.
        /// </summary>
        private const double MinClosedSideThickness = 0.001;
        #endregion

        #region Fields
        /// <summary>
        /// Not serialized; set from the owner type in InitBaseOpeningProperties or copied from
        /// another instance.
        /// </summary>
        bool mitreDisabled;
        
        /// <summary>
        /// Both default to true for new instances, except roof windows, which
        /// InitBaseOpeningProperties clears.
        /// </summary>
        bool mitreLeftAllowed = true;
        bool mitreRightAllowed = true;

        WallMitreInfo mitreLeftInfo;
        WallMitreInfo mitreRightInfo;

        bool rabbetDisabled;

        RabbetType rabbetType;

        /// <summary>
        /// These initializers apply to every constructor but are overwritten by copying or
        /// deserialization.
        /// </summary>
        double rabbetDepth = 0.1;

        double rabbetTop = 0.0625;
        double rabbetLeft = 0.0625;
        double rabbetRight = 0.0625;
        /// <summary>
        /// Defaults to 0, so edges classed as bottom in ApplyRabbet2D are given a distance of 0
        /// unless set.
        /// </summary>
        double rabbetBottom;
        #endregion
    }
}
