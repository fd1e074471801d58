/*
 * Stores a guide, which is a construction line, rectangle, circle, ellipse or arc held by a
 * document, and draws it into 2D and 3D views. The guide type and line type are not fields; they
 * are read from and written to the GuideProperties entry in objectProps, so that entry must exist
 * before either is set. The constructors chain to the properties-cloning constructor, and the
 * shape-specific ones then fill in points, radii and angle. Move, Rotate and Mirror edit the
 * points in place and record undo entries first. Insert2DRep chooses a view-manager call by type.
 * Insert3DRep caches a scene node for lines, which IsSelected keeps in sync and Dispose releases.
 */
#region Using directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Text;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;

#endregion

namespace Brivelin.CyCore.Guides
{
    /// <summary>
    /// Serialized through GetObjectData and the protected serialization constructor, whose key
    /// names must match one for one.
    /// </summary>
    [Serializable]
    public class BGuide : BaseObject
    {
        #region Public methods

        /// <summary>
        /// Produces a line guide with zeroed points and radii, infinite extension and vertical line
        /// type.
        /// </summary>
        public BGuide(Document doc)
            : base(doc)
        {
            ObjectVersion = 1;
            // Must come before the Type and LineType assignments, because both setters write into
            // Props, which looks this entry up in objectProps.
            objectProps.Add(new GuideProperties());
            Type = GuideType.Line;
            m_startPoint = new Vector3();
            m_endPoint = new Vector3();
            extensionType = GuideLineExtensionType.Infinite;
            LineType = GuideLineType.Vertical;
            m_centerPoint = new Vector3();
            m_radius1 = 0.0;
            m_radius2 = 0.0;
            m_angle = 0.0;
        }

        /// <summary>
        /// Base constructor for all shape-specific constructors; it gives every guide its own
        /// GuideProperties and the default line geometry.
        /// </summary>
        public BGuide(Document doc, bool viewSpecific, GuideType guideType, GuideProperties properties)
            : base(doc)
        {
            ObjectVersion = 1;

            // create copy of passed properties
            GuideProperties props = (GuideProperties)properties.Clone();
            
            // The clone is what gets stored, so the later Type and LineType setters change this
            // guide's copy and not the caller's properties object.
            int indexProp = objectProps.Add(props);
            Type = guideType;
            m_startPoint = new Vector3();
            m_endPoint = new Vector3();
            extensionType = GuideLineExtensionType.Infinite;
            LineType = GuideLineType.Vertical;
            m_centerPoint = new Vector3();
            m_radius1 = 0.0;
            m_radius2 = 0.0;
            m_angle = 0.0;
            // Insert2DRep compares this flag with the view manager's PrefersViewSpecific to decide
            // whether the guide is drawn there.
            objectViewSpecific = viewSpecific;
        }

        /// <summary>
        /// Line guide between p1 and p2 with an explicit extension type and line type.
        /// </summary>
        public BGuide(Document doc, bool viewSpecific, GuideType guideType, GuideLineExtensionType guideLineExtensionType, GuideLineType guideLineType, GuideProperties properties, Vector3 p1, Vector3 p2)
            : this(doc, viewSpecific, guideType, properties)
        {
            ObjectVersion = 1;
            extensionType = guideLineExtensionType;
            LineType = guideLineType;
            m_startPoint = p1;
            m_endPoint = p2;
        }

        /// <summary>
        /// Two-point guide such as a rectangle, where p1 and p2 are opposite corners; extension and
        /// line type keep the Infinite and Vertical defaults.
        /// </summary>
        public BGuide(Document doc, bool viewSpecific, GuideType guideType, GuideProperties properties, Vector3 p1, Vector3 p2)
            : this(doc, viewSpecific, guideType, properties)
        {
            ObjectVersion = 1;
            m_startPoint = p1;
            m_endPoint = p2;
            m_radius1 = 0.0;
            m_radius2 = 0.0;
            m_angle = 0.0;
        }

        /// <summary>
        /// Circle guide: the center goes into m_startPoint and the radius into m_radius1, which is
        /// where Insert2DRep reads them; the circle's plane normal is taken from the view's Z axis
        /// when drawing.
        /// </summary>
        public BGuide(Document doc, bool viewSpecific, GuideType guideType, GuideProperties properties, Vector3 p1, double radius, Vector3 normal)
            : this(doc, viewSpecific, guideType, properties)
        {
            ObjectVersion = 1;
            m_startPoint = p1;
            m_radius1 = radius;
            m_radius2 = 0.0;
            m_angle = 0.0;
            m_endPoint = new Vector3();
        }

        /// <summary>
        /// Ellipse guide: the center goes into m_startPoint, the two radii into m_radius1 and
        /// m_radius2, and the rotation into m_angle, matching what Insert2DRep passes to Ellipse3.
        /// </summary>
        public BGuide(Document doc, bool viewSpecific, GuideType guideType, GuideProperties properties, Vector3 p1, double radiusX, double radiusY, double angle, Vector3 normal)
            : this(doc, viewSpecific, guideType, properties)
        {
            ObjectVersion = 1;
            m_startPoint = p1;
            m_radius1 = radiusX;
            m_radius2 = radiusY;
            m_angle = angle;
            m_endPoint = new Vector3();
        }

        /// <summary>
        /// Arc guide: unlike circle and ellipse guides, the center is kept in m_centerPoint, and
        /// m_startPoint and m_endPoint hold the arc's ends, which are snapped onto the curve before
        /// the constructor returns.
        /// </summary>
        public BGuide(Document doc, bool viewSpecific, GuideType guideType, GuideProperties properties, Vector3 cp, double radiusX, double radiusY, Vector3 sp, Vector3 ep, Vector3 normal)
            : this(doc, viewSpecific, guideType, properties)
        {
            ObjectVersion = 1;
            m_centerPoint = cp;
            m_radius1 = radiusX;
            m_radius2 = radiusY;
            m_angle = 0.0;

            // the start and end points may lie off the ellipse or circle,
            // so they are moved onto it here.
            m_startPoint = sp;
            m_endPoint = ep;

            // 2D form of the center used for both the circle correction and the ellipse projection
            // below.
            Vector2 cp2d = new Vector2(cp);

            // for circles the start point can lie outside the radius after creation so we correct it here
            double distSp = cp.GetDistanceTo(m_startPoint);
            // The correction applies only when both radii are nearly equal, and only to a start
            // point lying outside the radius. Example: center (0,0), radius 5, start (6,8) is at
            // distance 10, the unit direction is (0.6,0.8), and the point becomes (3,4).
            if (Util.NearEqual(m_radius1, m_radius2))
            {
                if (distSp > m_radius1)
                {
                    var sp2d = new Vector2(m_startPoint);
                    var toCenter = sp2d.SubtractNormalized(cp2d);
                    var v2dp = cp2d.AddedToPoint(m_radius1, toCenter);
                    // Only x and y are replaced; the start point keeps its own z.
                    m_startPoint.x = v2dp.x;
                    m_startPoint.y = v2dp.y;
                }
            }
            // Runs for every arc, whatever its radii, and moves both end points onto the
            // discretized ellipse along their directions from the center.
            ProjectPointsOnEllipse(cp2d);
        }

        /// <summary>
        /// Copy constructor used by Clone and CloneUndo. The points are cloned because Move, Rotate
        /// and Mirror change them in place, and a shared point would move both guides. The 3D node
        /// is not copied; the copy builds its own on the next Insert3DRep.
        /// </summary>
        public BGuide(BGuide source)
            : base(source)
        {
            ObjectVersion = 1;
            Type                 = source.Type;
            m_startPoint         = (Vector3)source.m_startPoint.Clone();
            m_endPoint           = (Vector3)source.m_endPoint.Clone();
            extensionType        = source.extensionType;
            LineType             = source.LineType;
            m_centerPoint        = (Vector3)source.m_centerPoint.Clone();
            m_radius1            = source.m_radius1;
            m_radius2            = source.m_radius2;
            m_angle              = source.m_angle;
        }

        /// <summary>
        /// Reads back the keys written by GetObjectData; visuContainer stays null, so the 3D node
        /// is rebuilt on the next Insert3DRep.
        /// </summary>
        protected BGuide(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            Type              = (GuideType)info.GetValue("m_guideType", typeof(GuideType));
            m_startPoint      = (Vector3)info.GetValue("m_startPoint", typeof(Vector3));
            m_endPoint        = (Vector3)info.GetValue("m_endPoint", typeof(Vector3));
            extensionType     = (GuideLineExtensionType)info.GetValue("extensionType", typeof(GuideLineExtensionType));
            LineType          = (GuideLineType)info.GetValue("m_lineType", typeof(GuideLineType));
            m_centerPoint     = (Vector3)info.GetValue("m_centerPoint", typeof(Vector3));
            m_radius1         = (double)info.GetValue("m_radius1", typeof(double));
            m_radius2         = (double)info.GetValue("m_radius2", typeof(double));
            m_angle           = (double)info.GetValue("m_angle", typeof(double));


        }

        /// <summary>
        /// Implementation of the System.Object.Dispose method (referring to
        /// IDisposable)
        /// </summary>
        /// <seealso cref="IDisposable.Dispose">IDisposable.Dispose</seealso>
        /// <param name="disposing">A Boolean value indicating whether the method has been called
        /// by the Dispose method (indicated by value true) or from the runtime during
        /// finalization (indicated by value false)
        /// </param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Managed members are touched only on an explicit Dispose, not during
                // finalization.
                if (disposing)
                {
                    // Important: Make all Dispose-able members private so we can control the disposing.
                    //            If not, "somebody" could say that a member is disposed and we are not
                    //            able to control the behavior that results from this.

                    // Release managed resources

                    // Free other state (managed objects). 
                    if (visuContainer != null)
                    {
                        // Insert3DRep sets LockDispose to true when it builds the node; it is
                        // cleared here before the node is handed to DisposeSceneNode.
                        visuContainer.LockDispose = false;
                        // Release managed resources of visuContainer	
                        SceneManager.DisposeSceneNode(visuContainer);
                        // Cleared so that a repeated Dispose and the IsSelected setter both skip
                        // the released node.
                        visuContainer = null;
                    }
                }
            }
            finally
            {
                // we always have to call the base function
                base.Dispose(disposing);
            }
        }

        #endregion // Public methods

        #region Overrides

        /// <summary>
        /// Reports true only for Copy and Delete; every other modification kind yields false.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (modification == Modifications.Copy || modification == Modifications.Delete)
                return true;
            else
                return false;
        }

        /// <summary>
        /// The body is empty, so change notifications leave the guide unchanged.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        /// <summary>
        /// Translates start, end and center point for every guide type, so whichever of them the
        /// type uses moves with it.
        /// </summary>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                // Recorded before the points change, so the undo entry is made from the guide as
                // it was before the move.
                bool bOK = Document.DocUndoManager.AddElement(this);
            }
            m_startPoint.Translate(translation);
            m_endPoint.Translate(translation);
            m_centerPoint.Translate(translation);
        }

        /// <summary>
        /// Rotates all three points about center with RotateZ and adds the same angle to m_angle so
        /// an ellipse's orientation turns with its center; for example, an ellipse at 0.3 rotated
        /// by 0.5 ends at 0.8.
        /// </summary>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                bool bOK = Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.Rotated, this, ResourceHelper.GetString("strUndoGuide"));
            }
            // The guide leaves the view manager before its geometry changes and is inserted again
            // afterwards, so the view holds the rotated shape.
            Document.ViewManRemove(this, true); // no undo needed, we are inside a undo-entry
            m_startPoint.RotateZ(center, angle);
            m_endPoint.RotateZ(center, angle);
            m_centerPoint.RotateZ(center, angle);
            m_angle += angle;
            Document.ViewManInsert(this, true); // no undo needed, we are inside a undo-entry
        }

        /// <summary>
        /// Mirrors the three points with a matrix built from center and axis; m_angle and the radii
        /// are left as they are.
        /// </summary>
        public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                bool bOK = Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.Mirrored, this, ResourceHelper.GetString("strUndoGuide"));
            }
            Matrix4 m4 = new Matrix4();
            m4.InitMirrored(center, axis);
            // Removed before and reinserted after the change, as in Rotate.
            Document.ViewManRemove(this, true); // no undo needed, we are inside a undo-entry
            m_startPoint.Transform(m4);
            m_endPoint.Transform(m4);
            m_centerPoint.Transform(m4);
            // Lines, rectangles and arcs get their start and end exchanged after mirroring;
            // circles and ellipses keep them as transformed.
            if (Type != GuideType.Circle && Type != GuideType.Ellipse)
            {
                // A copy of the old start point, kept while the two ends are exchanged.
                Vector3 p = new Vector3(m_startPoint);
                m_startPoint = m_endPoint;
                m_endPoint = p;
            }
            Document.ViewManInsert(this, true); // no undo needed, we are inside a undo-entry
        }
        /// <summary>
        /// Both bodies are empty, so plane mirroring and matrix transforms leave the guide
        /// unchanged.
        /// </summary>
        public override void Mirror(Plane plane, bool createUndoEntry)
        {
        }
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
        }

        /// <summary>
        /// Inserts the objects 2D representation in the passed viewmanager.
        /// </summary>
        /// <param name="viewMan">the view manager</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // Section view managers draw every guide. Any other manager draws only guides whose
            // view-specific flag matches its preference: a manager preferring view-specific
            // objects skips a guide that is not view-specific, and the reverse.
            if (!(viewMan is ViewManSection))
            {
                if (viewMan.PrefersViewSpecific && !this.IsViewSpecific || !viewMan.PrefersViewSpecific && this.IsViewSpecific)
                    return;
            }
            // A global setting that hides every guide in 2D.
            if (!Application.Settings.Common.ShowGuides)
                return;
            switch (Type)
            {
                case GuideType.Line:
                    {
                        // A line whose two points coincide has no direction, so nothing is
                        // inserted for it.
                        if (Util.NearZero(m_startPoint.GetDistanceTo(m_endPoint)))
                        {
                            break;
                        }

                        // Only infinite lines get the Infinite behavior flag. Section managers
                        // receive the NoClip variants of each insert call, for lines and for every
                        // other type below.
                        if (extensionType == GuideLineExtensionType.Infinite)
                        {
                            if (viewMan is ViewManSection)
                                (viewMan as ViewManSection).InsertInfiniteLineNoClip(this, m_startPoint, m_endPoint,
                                    Props.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable | V2DObjectBehaviorFlags.Infinite | V2DObjectBehaviorFlags.SupportObject);
                            else
                                viewMan.InsertInfiniteLine(this, m_startPoint, m_endPoint,
                                    Props.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable | V2DObjectBehaviorFlags.Infinite | V2DObjectBehaviorFlags.SupportObject);
                        }
                        else
                        {
                            if (viewMan is ViewManSection)
                                (viewMan as ViewManSection).InsertLineSegmentNoClip(this, m_startPoint, m_endPoint,
                                    Props.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable | V2DObjectBehaviorFlags.SupportObject);
                            else
                                viewMan.InsertLineSegment(this, m_startPoint, m_endPoint,
                                    Props.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable | V2DObjectBehaviorFlags.SupportObject);
                        }
                        break;
                    }
                // Corners are built in view-manager coordinates so the rectangle is axis-aligned
                // in the view, then mapped back to world coordinates. Example: p1 (0,0) and p2
                // (4,2) give p3 (4,0) and p4 (0,2), and the world corners are passed in the order
                // (0,0), (4,0), (4,2), (0,2), going around the rectangle.
                case GuideType.Rectangle:
                    {
                        var p1 = new Vector2(viewMan.WCtoViewManC(m_startPoint));
                        var p2 = new Vector2(viewMan.WCtoViewManC(m_endPoint));

                        Brivelin.CyMath.Vector2 p3 = new Brivelin.CyMath.Vector2(p2.x, p1.y);
                        Brivelin.CyMath.Vector2 p4 = new Brivelin.CyMath.Vector2(p1.x, p2.y);

                        Brivelin.CyMath.Vector3 pp1 = viewMan.ViewManCtoWC(new Vector3(p1));
                        Brivelin.CyMath.Vector3 pp2 = viewMan.ViewManCtoWC(new Vector3(p3));
                        Brivelin.CyMath.Vector3 pp3 = viewMan.ViewManCtoWC(new Vector3(p2));
                        Brivelin.CyMath.Vector3 pp4 = viewMan.ViewManCtoWC(new Vector3(p4));

                        if (viewMan is ViewManSection)
                            (viewMan as ViewManSection).InsertRectNoClip(this, pp1, pp2, pp3, pp4, this.Props.LineProps, 
                                FillProperties.Empty, 
                                V2DObjectBehaviorFlags.Visible | 
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        else
                            viewMan.InsertRect(this, pp1, pp2, pp3, pp4, this.Props.LineProps, 
                                FillProperties.Empty, 
                                V2DObjectBehaviorFlags.Visible | 
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        break;
                    }
                // Centered at m_startPoint with radius m_radius1, in the plane whose normal is the
                // view's Z axis, and inserted as a discretized polyline without fill.
                case GuideType.Circle:
                    {
                        var circle3 = new Circle3(m_startPoint, m_radius1, viewMan.Transform.ZAxis);
                        var discretized = circle3.Discretize();
                        if (viewMan is ViewManSection)
                            (viewMan as ViewManSection).InsertPoly3NoClip(this, discretized, this.Props.LineProps, 
                                FillProperties.Empty, 
                                V2DObjectBehaviorFlags.Visible | 
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        else
                            viewMan.InsertPoly3(this, discretized, this.Props.LineProps, 
                                FillProperties.Empty,
                                V2DObjectBehaviorFlags.Visible | 
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        break;
                    }

                // Centered at m_startPoint and turned by m_angle; like the circle, it is inserted
                // as a discretized polyline.
                case GuideType.Ellipse:
                    {
                        var ellipse3 = new Ellipse3(m_startPoint, m_radius1, m_radius2, viewMan.Transform.ZAxis, m_angle);
                        var discretized = ellipse3.Discretize();
                        if (viewMan is ViewManSection)
                            (viewMan as ViewManSection).InsertPoly3NoClip(this, discretized, this.Props.LineProps, 
                                FillProperties.Empty,
                                V2DObjectBehaviorFlags.Visible | 
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        else
                            viewMan.InsertPoly3(this, discretized, this.Props.LineProps, 
                                FillProperties.Empty, 
                                V2DObjectBehaviorFlags.Visible | 
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        break;
                    }

                // The only type that uses m_centerPoint; the curve runs between m_startPoint and
                // m_endPoint around it.
                case GuideType.Arc:
                    {
                        var arc3 = new Arc3(m_centerPoint, m_radius1, m_radius2, m_startPoint, m_endPoint, viewMan.Transform.ZAxis, m_angle);
                        var discretized = arc3.Discretize(false);
                        if (viewMan is ViewManSection)
                            (viewMan as ViewManSection).InsertPoly3NoClip(this, discretized, this.Props.LineProps, 
                                FillProperties.Empty,
                                V2DObjectBehaviorFlags.Visible |
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        else
                            viewMan.InsertPoly3(this, discretized, this.Props.LineProps, 
                                FillProperties.Empty,
                                V2DObjectBehaviorFlags.Visible | 
                                V2DObjectBehaviorFlags.Selectable | 
                                V2DObjectBehaviorFlags.Snapable | 
                                V2DObjectBehaviorFlags.SupportObject);
                        break;
                    }
            }
        }

        /// <summary>
        /// Inserts the objects 3D representation in the passed viewmanager.
        /// </summary>
        /// <param name="viewMan">the view manager</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
            if (!Application.Settings.Common.ShowGuides)
                return;
            // The node is built once and then reused on later calls. Only line guides build one,
            // so other types add nothing to a 3D view.
            if (visuContainer == null)
            {
                switch (Type)
                {
                    case GuideType.Line:
                        {
                            // Degenerate lines return before anything is inserted.
                            if (Util.NearZero(m_startPoint.GetDistanceTo(m_endPoint)))
                            {
                                return;
                            }


                            visuContainer = SceneManager.CreateGroupNode();
                            // Ties the scene node to this guide's identity.
                            visuContainer.GUID = ObjectGuid;
                            // Held until Dispose clears it again before releasing the node.
                            visuContainer.LockDispose = true;

                            ColoredLine3 line = new ColoredLine3();
                            line.Color = new Brivelin.MeltaBex.Color4(Props.LineProps.LineColor);
                            line.Line.p1.CopyValuesFrom(m_startPoint);
                            line.Line.p2.CopyValuesFrom(m_endPoint);
                            line.Endless = extensionType == GuideLineExtensionType.Infinite;
                            // Captures selection at creation; afterwards the IsSelected setter
                            // keeps the line in step.
                            line.Selected = IsSelected;

                            line.ParentNode = visuContainer;
                            visuContainer.Lines3D.Add(line);

                            break;
                        }
                }
            }
            // Runs for a freshly built node and for a cached one alike.
            if (visuContainer != null)
                viewMan.InsertVisualizationObject(this, visuContainer);
        }

        /// <summary>
        /// Setting selection also marks every 3D line in the cached node, when there is one.
        /// </summary>
        public override bool IsSelected
        {
            get
            {
                return base.IsSelected;
            }
            set
            {
                base.IsSelected = value;
                if (visuContainer != null)
                {
                    // set multiple
                    foreach (var item in visuContainer.Lines3D)
                    {
                        item.Selected = value;
                    }
                }
            }
        }

        /// <summary>
        /// For infinite lines, returns a hull around the part of the line inside the viewport of
        /// the first view map, in that map's coordinates. Other types and range lines use the base
        /// implementation. A null manager, an empty one, or one whose first entry is not a
        /// ViewMap2D yields null.
        /// </summary>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            if (viewMan == null)
                return null;

            if ((Type != GuideType.Line) || (extensionType == GuideLineExtensionType.Range))
                return base.GetPoly2D(viewMan);

            if (viewMan.Count == 0)
                return null;

            var viewMan2D = viewMan[0] as ViewMap2D;
            if (viewMan2D == null)
                return null;


            var localStarP = viewMan2D.WorldCtoViewManC(m_startPoint);
            var localEndP = viewMan2D.WorldCtoViewManC(m_endPoint);

            // The direction is used only to detect lines parallel to an axis, in either sense.
            var lDir = localEndP.SubtractNormalized(localStarP);

            var guideLine = new Line2(localStarP, localEndP);

            Vector2 localVspMinP = null;
            Vector2 localVspMaxP = null;


            Vector2 localVspMin;
            Vector2 localVspMax;


            // Fills in the viewport's minimum and maximum corners in view-manager coordinates.
            viewMan2D.ViewPortViewManC(out localVspMin, out localVspMax);


            // For a vertical line, the viewport's y range is kept and the line's x is used.
            // Example: viewport (0,0)-(100,50) and a line at x=30 give (30,0) and (30,50).
            if (lDir.NearEqual(Vector2.unitY) || lDir.Inverted().NearEqual(Vector2.unitY))
            {
                // vertical line, take min and max y from view port
                localVspMinP = localVspMin;
                localVspMinP.x = localStarP.x;
                localVspMaxP = localVspMax;
                localVspMaxP.x = localEndP.x;
            }
            else if (lDir.NearEqual(Vector2.unitX) || lDir.Inverted().NearEqual(Vector2.unitX))
            {
                localVspMinP = localVspMin;
                localVspMinP.y = localStarP.y;
                localVspMaxP = localVspMax;
                localVspMaxP.y = localEndP.y;
            }
            else
            {
                // first horizontal
                Intersection2.LineIntersectionResult ii;
                // Viewport edges are tried in the order bottom, right, top, left. The first
                // accepted hit becomes the min point and the second becomes the max point. Only
                // hits of type TwoSegmentsAreIntersectionPoint are accepted.
                var guideHor = new Line2(localVspMin.x, localVspMin.y, localVspMax.x, localVspMin.y);
                ii = Intersection2.IntersectionTwoLines(guideLine, guideHor);
                if (ii.Hit && ii.Type == Intersection2.LineIntersectionType.TwoSegmentsAreIntersectionPoint)
                    localVspMinP = new Vector2(ii.IntersectionPoint);

                guideHor = new Line2(localVspMax.x, localVspMin.y, localVspMax.x, localVspMax.y);
                ii = Intersection2.IntersectionTwoLines(guideLine, guideHor);
                if (ii.Hit && ii.Type == Intersection2.LineIntersectionType.TwoSegmentsAreIntersectionPoint)
                {
                    if (localVspMinP == null)
                        localVspMinP = new Vector2(ii.IntersectionPoint);
                    else
                        localVspMaxP = new Vector2(ii.IntersectionPoint);
                }

                // The top and left edges are tested only while one of the two points is still
                // missing.
                if (localVspMinP == null || localVspMaxP == null)
                {
                    guideHor = new Line2(localVspMax.x, localVspMax.y, localVspMin.x, localVspMax.y);
                    ii = Intersection2.IntersectionTwoLines(guideLine, guideHor);
                    if (ii.Hit && ii.Type == Intersection2.LineIntersectionType.TwoSegmentsAreIntersectionPoint)
                    {
                        if (localVspMinP == null)
                            localVspMinP = new Vector2(ii.IntersectionPoint);
                        else
                            localVspMaxP = new Vector2(ii.IntersectionPoint);
                    }
                }

                if (localVspMinP == null || localVspMaxP == null)
                {
                    guideHor = new Line2(localVspMin.x, localVspMax.y, localVspMin.x, localVspMin.y);
                    ii = Intersection2.IntersectionTwoLines(guideLine, guideHor);
                    if (ii.Hit && ii.Type == Intersection2.LineIntersectionType.TwoSegmentsAreIntersectionPoint)
                    {
                        if (localVspMinP == null)
                            localVspMinP = new Vector2(ii.IntersectionPoint);
                        else
                            localVspMaxP = new Vector2(ii.IntersectionPoint);
                    }
                }
            }

            var lines = new Line2List();
            // Without two viewport hits, the guide's own defining segment is used instead.
            if (localVspMinP != null && localVspMaxP != null)
            {
                lines.Add(new Line2(localVspMinP, localVspMaxP));
            }
            else
            {
                lines.Add(guideLine);
            }
            Poly2 p = null;
            try
            {
                // A failure while building the hull is logged and the method returns null.
                p = Poly2.ConvexHull(lines);
            }
            catch (Exception e)
            {
                Logging.Log(this, "strNoMemory", e.ToString(), LoggingType.Error);
            }
            return p;
        }

        /// <summary>
        /// The copy gets a new GUID so it becomes a separate object in the document; CloneUndo
        /// keeps the GUID so the undo copy still refers to this guide.
        /// </summary>
        public override object Clone()
        {
            BGuide clone = new BGuide(this);
            clone.objectGuid = System.Guid.NewGuid();
            return clone;
        }

        public override object CloneUndo()
        {
            BGuide undo = new BGuide(this);
            return undo;
        }

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Without a page dialog, no pages are prepared.
            if (args.PageDialog == null)
                return null;

            ((System.Windows.Forms.Control)args.PageDialog).Text = ResourceHelper.GetString("strUndoGuide");
            IList pageControls = AddDialogPages(args);
            // Edits made in the pages are handled when the Apply button is pressed.
            args.PageDialog.DataEventHandling = PageEventHandlingType.OnButtonApply;
            return pageControls;
        }

        /// <summary>
        /// Key names must stay identical to those read by the serialization constructor; Type and
        /// LineType are written from Props, and the 3D node is not written.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            ObjectVersion = 1;
            base.GetObjectData(info, context);
            info.AddValue("m_guideType", Type);
            info.AddValue("m_startPoint", m_startPoint);
            info.AddValue("m_endPoint", m_endPoint);
            info.AddValue("extensionType", extensionType);
            info.AddValue("m_lineType", LineType);
            info.AddValue("m_centerPoint", m_centerPoint);
            info.AddValue("m_radius1", m_radius1);
            info.AddValue("m_radius2", m_radius2);
            info.AddValue("m_angle", m_angle);
        }

        #endregion // Overrides

        #region Properties

        /// <summary>
        /// Looked up by type in objectProps; the as-cast yields null when no GuideProperties entry
        /// is present, and Type and LineType both depend on it.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.Copyable)]
        public GuideProperties Props
        {
            get
            {
                return objectProps.GetTypedObject(typeof(GuideProperties)) as GuideProperties;
            }
        }

        /// <summary>
        /// Returns and replaces the stored point itself. Its meaning depends on the type: one end
        /// of a line, a rectangle corner, the center of a circle or ellipse, or the start of an
        /// arc.
        /// </summary>
        public Vector3 StartPoint
        {
            get
            {
                return m_startPoint;
            }
            set
            {
                m_startPoint = value;
            }
        }

        /// <summary>
        /// Second end of a line, the opposite rectangle corner, or the end of an arc; circle and
        /// ellipse guides leave it zeroed.
        /// </summary>
        public Vector3 EndPoint
        {
            get
            {
                return m_endPoint;
            }
            set
            {
                m_endPoint = value;
            }
        }

        /// <summary>
        /// Stored in Props rather than in a field, so setting the properties' GuideType changes
        /// this value too.
        /// </summary>
        public GuideType Type
        {
            get
            {
                return this.Props.GuideType;
            }
            set
            {
                this.Props.GuideType = value;
            }
        }

        public GuideLineType LineType
        {
            get
            {
                return this.Props.LineType;
            }
            set
            {
                this.Props.LineType = value;
            }
        }

        /// <summary>
        /// True only for the Infinite extension type.
        /// </summary>
        public bool Endless
        {
            get
            {
                return extensionType == GuideLineExtensionType.Infinite;
            }
        }
        #endregion // Properties

        #region Implementations

        /// <summary>
        /// Casts a ray from the center toward each end point and moves that point to where the ray
        /// first meets a segment of the discretized, unrotated ellipse; x and y change, z stays,
        /// and a point whose ray meets no segment stays where it was. Example: center (0,0), radii
        /// 4 and 2, start (10,0) gives a ray of length 8 along (1,0), which lands near (4,0).
        /// </summary>
        private void ProjectPointsOnEllipse(Vector2 centerPP)
        {
            Vector2 sp = new Vector2(m_startPoint);
            Vector2 ep = new Vector2(m_endPoint);

            Poly2 discretizedEllipse = (new Ellipse2(centerPP, m_radius1, m_radius2)).Discretize();

            var dirToStartPoint = sp.SubtractNormalized(centerPP);
            var dirToEndPoint = ep.SubtractNormalized(centerPP);


            // No point of the ellipse is farther than the larger radius from the center, so a ray
            // of twice that length always reaches past the curve.
            double len = Util.Max(m_radius1, m_radius2) * 2.0;    // we need a line clearly longer than diameter of the element

            Line2 guideLine = new Line2(centerPP, centerPP.AddedToPoint(len, dirToStartPoint));
            Line2 guide2Line = new Line2(centerPP, centerPP.AddedToPoint(len, dirToEndPoint));

    
            Intersection2.LineIntersectionResult ii;
            // Walks consecutive point pairs and stops at the first segment the ray reaches.
            for (int j = 0; j < discretizedEllipse.PointCount - 1; j++)
            {
                ii =
                    Intersection2.IntersectionTwoLines(
                        new Line2(discretizedEllipse.Points[j], discretizedEllipse.Points[j + 1]), guideLine);
                if (ii.Hit)
                {
                    if (ii.Type == Intersection2.LineIntersectionType.RayAReachesSegmentB)
                    {
                        m_startPoint.x = ii.IntersectionPoint.x;
                        m_startPoint.y = ii.IntersectionPoint.y;
                        break;
                    }
                }
            }


            // Same search for the end point along its own ray.
            for (int j = 0; j < discretizedEllipse.PointCount - 1; j++)
            {
                ii =
                    Intersection2.IntersectionTwoLines(
                        new Line2(discretizedEllipse.Points[j], discretizedEllipse.Points[j + 1]), guide2Line);
                if (ii.Hit)
                {
                    if (ii.Type == Intersection2.LineIntersectionType.RayAReachesSegmentB)
                    {
                        m_endPoint.x = ii.IntersectionPoint.x;
                        m_endPoint.y = ii.IntersectionPoint.y;
                        break;
                    }
                }
            }
        }

        #endregion // Implementations

        #region Members

        /// <summary>
        /// Holds a line's start, a rectangle corner, a circle or ellipse center, or an arc's start,
        /// depending on the guide type.
        /// </summary>
        private Vector3 m_startPoint;
        private Vector3 m_endPoint;
        /// <summary>
        /// Infinite lines are drawn endless and clipped to the viewport in GetPoly2D; Range lines
        /// are drawn as segments.
        /// </summary>
        private GuideLineExtensionType extensionType;
        /// <summary>
        /// Read only for arcs; the other types keep it only so that transforms move it.
        /// </summary>
        private Vector3 m_centerPoint;
        /// <summary>
        /// Circle radius, or the first ellipse or arc radius.
        /// </summary>
        private double m_radius1;
        private double m_radius2;
        /// <summary>
        /// Ellipse and arc rotation, increased by Rotate.
        /// </summary>
        private double m_angle;

        #endregion // Members

        #region visualization

        // visualization
        ISceneNode visuContainer = null;

        #endregion
    }
}
