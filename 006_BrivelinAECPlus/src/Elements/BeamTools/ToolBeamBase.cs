/*
 * Places beams and rafters in 3D from picked points. It derives a plumb direction and plumb points
 * from a reference edge as the click step advances. It then builds a beam matrix from the axis
 * P1–P2, using the begin, end and height placement modes and the cant angle. After that it shows
 * the element's dialog and inserts the confirmed element. The placement modes are static, so every
 * instance shares them and they persist between uses of the tool. Each successful insert copies
 * the inserted element's properties back into mLastBeamProps, so the next beam starts from them.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC.Elements;
using Brivelin.PrilaZo;
using Brivelin.AECPlus.Tools;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
using GarmeZo;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.BatiRoof;
using A;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    /// <summary>
    /// Base for the beam and rafter placement tools. It keys its behaviour off clickStep, P1, P2,
    /// P3 and targetPoint, and reads the reference plane matrices through GetBeamMatrix.
    /// </summary>
    public class ToolBeamBase: ToolMulti3D
    {
        #region FIELDS

        /// <summary>
        /// Smallest allowed distance between the picked target and its foot on the reference edge.
        /// SetPlumbPoints pushes a closer target out along mPlumbDirection by this amount.
        /// </summary>
        private double mMinDistance = 0.010;

        /// <summary>
        /// World-space direction perpendicular to the reference edge within the reference plane,
        /// set by SetPlumbDirection.
        /// </summary>
        private Vector3 mPlumbDirection;

        /// <summary>
        /// Static, so a height mode chosen with the Z key carries over to every later instance. Its
        /// numeric value times half the cross-section height gives the vertical shift in
        /// GetBeamMatrix.
        /// </summary>
        protected static ePlacePosHeightTyp mPlacePosHeight = ePlacePosHeightTyp.bottom;
        protected static ePlacePosTyp mPlacePosBegin = ePlacePosTyp.center;
        protected static ePlacePosTyp mPlacePosEnd = ePlacePosTyp.center;

        /// <summary>
        /// Cant angle in radians, accumulated by Canting and applied in GetBeamMatrix as
        /// RotationX(-mRotationX).
        /// </summary>
        protected static double mRotationX = 0;

        protected AECProperties mProperties;

        /// <summary>
        /// Template for new beams: each insert builds its properties from this object and
        /// afterwards copies the inserted element's properties back into it.
        /// </summary>
        private BaseNcBeamProperties mLastBeamProps;

        /// <summary>
        /// Selects the branch in SetPlumbPoints; SetPlumbDirection resets it to 1 when it fails.
        /// </summary>
        protected int clickStep;

        #endregion

        /// <summary>
        /// Extra offset along the reference plane's local Z, applied last in GetBeamMatrix before
        /// the reference plane transform.
        /// </summary>
        protected double mSuppHeight;
        /// <summary>
        /// Refreshed only when SetReferencePlane succeeds; a failed call keeps the earlier parent.
        /// </summary>
        protected AECElement mAecParent;

        /// <summary>
        /// Constructor.
        /// </summary>
        public ToolBeamBase(Document doc, BFoil foil, string undoText, Cursor cursor, Tool.ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode, ToolPolygon.PolyType.None)
        {
            // Get the beam properties.
            mProperties = CyCore.Application.BaseProps.FindBaseProperties(typeof(BaseNcBeam), 0, typeof(BaseNcBeamProperties)) as AECProperties;

            // When the stored properties are missing or of another type, a default free-timber set
            // is made, so mLastBeamProps is never null after construction.
            mLastBeamProps = mProperties as BaseNcBeamProperties;
            if (mLastBeamProps == null)
            {
                mLastBeamProps = new BaseNcBeamProperties(typeof(BaseNcBeam), eNcBeamTypes.FreeTimber, true);
            }
            // These widths and heights drive the side offsets and the height shift in
            // GetBeamMatrix.
            CrossSectionWidth = mLastBeamProps.Width;
            CrossSectionHeight = mLastBeamProps.Height;

            CreateElementEdgeBuffer();
        }

        protected override bool SetReferencePlane(Vector3 point)
        {
            bool setSuccess = base.SetReferencePlane(point);
            if (setSuccess)
            {
                mAecParent = FindParent();
            }

            return setSuccess;
        }

        /// <summary>
        /// Bestimmung der Lotrechten Richtung bezogen auf die "oben" dargestellte XY-Referenzebene.
        /// </summary>
        protected void SetPlumbDirection()
        {
            // Toleranz für AbortToMenu()
            try
            {
                // Both edge ends go into reference-plane local coordinates, so the perpendicular
                // below is taken in the plane's XY.
                Vector3 lRefpoint1 = referencePlaneMatrixInvers.MultPoint(refEdge.p1);
                Vector3 direction = (referencePlaneMatrixInvers.MultPoint(refEdge.p2) - lRefpoint1);
                Trace.WriteLine("Lot-Richtung : " + direction.ToString());

                // Senkrechte auf dem lokalen Koordnaten System bestimmen.
                Vector3 perpendicularDir = Vector3.Normalize(new Vector3(-direction.y, direction.x, 0));
                // Lokalen die Senkrechte in das Weltkoordinatensystem tansformieren.
                mPlumbDirection = referencePlaneMatrix.MultNormalNotNormalize(perpendicularDir);
            }
            catch
            {
                // On any exception the edge is dropped and clickStep returns to 1. SetPlumbPoints
                // then does nothing until a new edge is set, because it checks refEdge for null.
                refEdge = null;
                clickStep = 1;
            }
            // Toleranzende für AbortToMenu()
        }

        /// <summary>
        ///   Calculate the plumb points.
        /// </summary>
        protected virtual bool SetPlumbPoints()
        {
            // Step 2 fixes P1 at the target's foot on the edge and P3 at the target. Step 3 moves
            // P1 with the new target's foot and rebuilds the target so its offset from the edge
            // matches P3's. Steps above 3 take P2 from the target. Step 1 or lower changes
            // nothing.
            try
            {
                if (refEdge != null)
                {
                    switch (clickStep)
                    {
                        case 2:
                            Vector3 perpendicularPoint = PerpendicularPoint(refEdge.p1, refEdge.p2, targetPoint);
                            if (perpendicularPoint != null)
                            {
                                // For example, a target 0.004 from its foot is moved in place to
                                // the foot plus 0.010 times mPlumbDirection.
                                if (perpendicularPoint.GetDistanceTo(targetPoint) < mMinDistance)
                                {
                                    targetPoint.CopyValuesFrom(perpendicularPoint + (mPlumbDirection * mMinDistance));
                                }
                                P1 = new Vector3(perpendicularPoint);
                                P3 = new Vector3(targetPoint);
                            }
                            else
                            {
                                // When no foot can be found, the edge start stands in for it.
                                P1 = new Vector3(refEdge.p1);
                                P3 = new Vector3(targetPoint);
                            }
                            break;
                        case 3:
                            Vector3 perpendicularPointA = PerpendicularPoint(refEdge.p1, refEdge.p2, targetPoint);
                            Vector3 perpendicularPointB = PerpendicularPoint(refEdge.p1, refEdge.p2, P3);
                            if (perpendicularPointA != null && perpendicularPointB != null)
                            {
                                // normalLength is the offset from the edge to P3 fixed at step 2.
                                // Adding it to the new foot keeps the target at that same offset
                                // while it slides along the edge.
                                Vector3 normalLength = P3 - perpendicularPointB;
                                P1 = perpendicularPointA;
                                targetPoint = perpendicularPointA + normalLength;

                            }
                            else
                            {
                                P1 = new Vector3(refEdge.p1);
                            }
                            break;
                        default:
                            if (clickStep > 3)
                            {
                                P2 = new Vector3(targetPoint);
                            }
                            break;
                    }
                }

                return true;
            }
            catch (Exception e)
            {
                // The stack trace is logged and false returned; the points keep whatever values
                // they had reached.
                Logging.Log(this, e.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Moves Z dependent on  mPlacePosHeight
        /// </summary>
        protected bool MoveZ()
        {

            // Cycles bottom, center, top, then bottom again; any other value also goes to bottom.
            // It always returns true, so ChangeCursorStyle redraws the cursor.
            switch (mPlacePosHeight)
            {
                case ePlacePosHeightTyp.bottom:
                    mPlacePosHeight = ePlacePosHeightTyp.center;
                    break;
                case ePlacePosHeightTyp.center:
                    mPlacePosHeight = ePlacePosHeightTyp.top;
                    break;
                default:
                    mPlacePosHeight = ePlacePosHeightTyp.bottom;
                    break;

            }

            return true;
        }

        /// <summary>
        /// Changes the beginning/end placePosition 
        /// </summary>
        /// <param name="placePoint">reference argument typed with ePlacePosTyp</param>
        protected bool ChangePlacePoint(ref ePlacePosTyp placePoint)
        {
            // Right wraps round to left; any other value steps to the next enum value.
            if (placePoint == ePlacePosTyp.right)
            {
                placePoint = ePlacePosTyp.left;
            }
            else
            {
                placePoint++;
            }
            return true;
        }

        /// <summary>
        /// Rotates dAngleGRAD arround the initial axis 
        /// </summary>
        /// <param name="dAngleGRAD">delta angle (Arguments in degrees)</param>
        protected bool Canting(double dAngleGRAD)
        {
            // Degrees are converted to radians. With the U key adding 90 each time, the angle goes
            // 1.5708, 3.1416, 4.7124, and then about 6.2832. That last value is above the
            // threshold, so the angle resets to 0 after four presses.
            mRotationX += ((dAngleGRAD * Math.PI) / 180);
            if (mRotationX > 6.280043714525997)
            {
                mRotationX = 0;

            }
            return true;
        }

        /// <summary>
        /// Builds a preview beam from P1 and P2 and shows its dialog with multiTool3D pointing back
        /// to this tool. On OK it re-reads P2 from TargetPoint, rebuilds the matrix and creates the
        /// final beam with the dialog's attributes, then inserts it. Cancel returns false and
        /// inserts nothing.
        /// </summary>
        protected bool InsertBeam(bool lenXEditable)
        {
            Vector3 p1 = P1;
            Vector3 p2 = P2;
            
            Line3 axis = new Line3(p1, p2);
            // GetBeamMatrix runs before each constructor call because it also updates axisLenght.
            Matrix34 beamMatrix = GetBeamMatrix(axis);

            BaseNcBeamProperties beamProps = new BaseNcBeamProperties(mLastBeamProps);
            beamProps.lenXEditable = lenXEditable;
            beamProps.AxisPosture = eAxisPosture.ySide;

            BaseNcBeam firstBeem = new BaseNcBeam(Document, beamMatrix, AxisLength, beamProps);
            
            if (firstBeem != null)
            {
                firstBeem.multiTool3D = this;
                if (firstBeem.ShowDialog(CyCore.Application.MDIParent as System.Windows.Forms.IWin32Window) == DialogResult.OK)
                {
                    P2 = TargetPoint;
                    
                    axis = new Line3(P1, P2);
                    beamMatrix = GetBeamMatrix(axis);

                    // The attributes are cloned from the properties after the dialog, then copied
                    // onto the final beam, which is built from the same properties.
                    NcAttributeCollection attrs = beamProps.Bough.Attributes.Clone();
                    BaseNcBeam realBeam = new BaseNcBeam(Document, beamMatrix, AxisLength, beamProps);
                    realBeam.Bough.Attributes.CopyValuesFrom(attrs);

                    realBeam.ConstructSolidGeometry();
                    // Inserted on the tool's foil under the tool's undo text, so one undo removes
                    // it.
                    Document.Insert(realBeam, foil, UndoTextRef);

                    mLastBeamProps.CopyValuesFrom(realBeam.BeamProperties);

                    return true;
                }

            }

            return false;
        }



        /// <summary>
        /// Like InsertBeam, but the element is a rafter. When the picked roof surface belongs to a
        /// crease, the crease is rebuilt around the new rafter together with its trimmers and jack
        /// rafters. View managers stay disabled throughout. Any exception returns false.
        /// </summary>
        protected bool InsertRafter()
        {
            bool hasViewmans = false;
            try
            {
                // The finally block re-enables views only when this call reported disabling some.
                hasViewmans = Document.DisableAllViewMans(ViewManEnableToggleFlags.None);
                
                Vector3 p1 = P1;
                Vector3 p2 = P2;


                Line3 axis = new Line3(p1, p2);
                Matrix34 beamMatrix = GetBeamMatrix(axis);

                
                BaseNcBeamProperties beamProps = new BaseNcBeamProperties(mLastBeamProps);
                beamProps.AxisPosture = eAxisPosture.ySide;
                
                // Set Rafter properties
                BaseRoofCrease rafterCrease = null;
                // When the current roof surface's tag is not a BaseRoofSurface, no crease is found
                // and a plain BeamRafter is used.
                BaseRoofSurface surface = CurrRoofSurface.Tag as BaseRoofSurface;
                if (surface != null)
                {
                    rafterCrease = surface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                }
                if (rafterCrease != null)
                {
                    // A rafter in a crease takes its name from the resource and its cross-section
                    // from the crease's rafter data.
                    beamProps.Bough.Name = ResourceHelper.GetString("eRafter");
                    RoofCreaseProperties creaseProps = rafterCrease.BaseProps as RoofCreaseProperties;
                    if (creaseProps != null)
                    {
                        beamProps.Height = creaseProps.Data.Rafter.Height;
                        beamProps.Width = creaseProps.Data.Rafter.Width;
                    }
                }

                BeamRafter currentBeam;
                if (rafterCrease == null)
                {
                    currentBeam = new BeamRafter(Document, beamMatrix, AxisLength, beamProps);
                }
                else
                {
                    currentBeam = rafterCrease.CreateRafter(Document, beamMatrix, AxisLength, beamProps);
                }
                
                if (currentBeam != null)
                {
                    currentBeam.multiTool3D = this;
                    if (currentBeam.ShowDialog(CyCore.Application.MDIParent as System.Windows.Forms.IWin32Window) == DialogResult.OK)
                    {
                        P2 = TargetPoint;
                        axis = new Line3(P1, P2);

                        beamMatrix = GetBeamMatrix(axis);

                        if (rafterCrease == null)
                        {
                            // No crease: the rafter is built fresh, given a change undo entry and
                            // inserted into the document tree on the foil.
                            currentBeam = new BeamRafter(Document, beamMatrix, AxisLength, beamProps);
                            currentBeam.ConstructSolidGeometry();
                            currentBeam.AddUndoEntry(Document.UndoMode.None, CyCore.UndoRedo.UndoManager.UndoType.Changed);

                            currentBeam.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
                        }
                        else
                        {
                            //Rafter ersetzen
                            BeamRafter realBeam = rafterCrease.CreateRafter(Document, beamMatrix, AxisLength, beamProps);
                            // The crease is recorded in a model undo entry before it is removed
                            // and rebuilt, so the whole replacement can be undone together.
                            TreeUndoEntry locTA = new TreeUndoEntry(document, CyCore.UndoRedo.UndoManager.UndoType.Model, undoText);
                            locTA.AddUndoElement(rafterCrease);
                            locTA.CloseEntry();

                            rafterCrease.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);

                            //Trimmer
                            BaseObjectCollList bl = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel(rafterCrease, typeof(BeamRafter), true);
                            RoofStaticalStructure rss = new RoofStaticalStructure(rafterCrease.FindParent(typeof(BaseRoofShape)) as AECRoofElement);
                            BaseObjectCollList anh = new BaseObjectCollList();
                            anh.Add(realBeam);
                            RayXYZArray hitPosAll = new RayXYZArray();
                            // Each returned ray carries a RafterPlacement tag that yields a
                            // trimmer. The call also fills hitPosAll with rays tagged
                            // TrimmerPlacement, which are used below for jack rafters.
                            foreach (RayXYZ ray in rss.CollectUnmatchedRafters(rafterCrease, bl, anh, hitPosAll).Rays)
                            {
                                RafterPlacement il = ray.Tag as RafterPlacement;
                                BaseNcBeamProperties trimmerProps = new BaseNcBeamProperties(il.Rafter.BeamProperties, il.Node);
                                BeamRafter trimmer = rafterCrease.CreateRafter(document, trimmerProps);
                                trimmer.Document = Document;
                                trimmer.ConstructSolidGeometry();
                                // Trimmers are added as children of the surface rather than
                                // inserted into the document directly. The surface is non-null
                                // here because the crease was found from it.
                                surface.AddChildElement(trimmer, false);
                            }


                            //Jackrafter
                            if (hitPosAll.Count > 0)
                            {
                                foreach (RayXYZ ray in hitPosAll.Rays)
                                {
                                    TrimmerPlacement il = ray.Tag as TrimmerPlacement;
                                    // Each jack rafter starts from the default BeamTrimmerJoint
                                    // properties for the tagged element and location.
                                    BaseNcBeamProperties jrProps = new BaseNcBeamProperties(BeamTrimmerJoint.GetDefaultProperties(il.Element, il.Location), il.Node);
                                    BeamTrimmerJoint jackRafter = new BeamTrimmerJoint(document, jrProps);
                                    jackRafter.Document = Document;
                                    jackRafter.ConstructSolidGeometry();
                                    int hh = surface.AddChildElement(jackRafter, false);
                                }
                            }


                            //Dachfläche aktualisieren
                            rafterCrease.ConstructSolidGeometry();
                            // Rebuilding and reinserting the crease brings the new children into
                            // the document.
                            rafterCrease.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
                        }

                        // In the crease branch currentBeam is still the dialog rafter, not
                        // realBeam, so the template takes the dialog rafter's properties.
                        mLastBeamProps.CopyValuesFrom(currentBeam.BeamProperties);

                        return true;
                    }
                }
                return false;
            }
            catch
            {
                return false;
            }
            finally
            {
                if (hasViewmans)
                {
                    Document.EnableAllViewMans(true);
                }
            }
        }

        /// <summary>
        /// Shifts P1 and TargetPoint in place along the reference plane normal. With normal (0,0,1)
        /// and distance 0.2, both rise by 0.2.
        /// </summary>
        public bool DistanceToPlane(double distance)
        {
            Vector3 distVector = Referenceplane.Normal * distance;
            P1.Translate(distVector);
            TargetPoint.Translate(distVector);
            return true;
        }

        /// <summary>
        /// Returns null when there is no crease, when the crease properties are of another type, or
        /// when an exception occurs (which is logged).
        /// </summary>
        public static Line3 GetRefEdgeFromRoofSurface(BaseRoofSurface rSurface)
        {
            try
            {
                BaseRoofCrease masterCrease = rSurface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                if (masterCrease != null)
                {
                    RoofCreaseProperties creaseProps = masterCrease.BaseProps as RoofCreaseProperties;
                    if (creaseProps == null)
                    {
                        return null;
                    }
                    if (creaseProps.Data.CreaseReference is C1DormerCreaseTrapezoidal)
                    {
                        // For a trapezoidal dormer crease, the S1S5 edge is lifted to the shape's
                        // level and turned 90° about Z in the crease's local frame. The result is
                        // returned in world coordinates.
                        double levelz = (masterCrease.FindParent(typeof(BaseRoofShape)) as BaseRoofShape).GetLevelZ();

                        GarmeZoEdge edge = rSurface.RoofSurface.FindEdge(GarmeZoEdgeInfo.S1S5);
                        Matrix34 masterMatrix = masterCrease.GetGlobalMatrix();
                        Matrix34 invert = Matrix34.Invert(masterMatrix);
                        // The edge object itself serves as the start point here.
                        Line3 line = new Line3(edge, edge.P2);
                        // The line is reordered to run from the lower end to the higher end.
                        if (edge.P2.z < edge.z)
                        {
                            line = new Line3(edge.P2, edge);
                        }
                        line.Translate(0, 0, levelz);
                        RayXYZ ray = new RayXYZ(true, line.p1, line.p2);
                        ray = RayXYZ.TransCoordinates(ray, invert);
                        // The direction (-y, x, 0) turns the local direction 90° in XY; for
                        // example (1,0,0) becomes (0,1,0).
                        RayXYZ ray2 = new RayXYZ(false, ray.Org, new Vector3(-ray.Dir.y, ray.Dir.x, 0));
                        ray2 = RayXYZ.TransCoordinates(ray2, masterMatrix);
                        return new Line3(ray2.Org, ray2.End);
                    }
                    else
                    {
                        Matrix34 masterMatrix = masterCrease.GetGlobalMatrix();
                        // Without an enclosing section the line is 1 long; otherwise it takes the
                        // length of the section's reference edge.
                        double l = 1;
                        BaseRoofSection rSection = masterCrease.FindParent(typeof(BaseRoofSection)) as BaseRoofSection;
                        if (rSection != null)
                        {
                            l = rSection.SectionProperties.Data.ReferenceEdge.Length;
                        }

                        return new Line3(masterMatrix.Origin, masterMatrix.MultPointX(l));

                    }
                }
                return null;
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return null;
            }



        }

        /// <summary>
        /// Erzeuge Balkenmatrix.
        /// </summary>
        /// <param name="axis">Innerhalb des aktuell gültigen Referenzkoordinatensystems.</param>
        /// <returns></returns>
        public override Matrix34 GetBeamMatrix(Line3 axis)
        {
            //if uninitialised derive the working plane from the axis
            if (referencePlane == null)
            {
                // With no reference plane, a frame is built from the axis itself, so the local
                // transform below still works.
                referencePlaneMatrix = Matrix34.FromTwoPoints(axis.p1, axis.p2);
                referencePlaneMatrixInvers = Matrix34.Invert(referencePlaneMatrix);
            }

            double dWidthBegin = 0;
            double dWidthEnd = 0;

            // Begin-Versatz
            switch (mPlacePosBegin)
            {
                // For a cross-section width of 0.12, left gives -0.06, right gives +0.06 and
                // center gives 0.
                case ePlacePosTyp.left:
                    dWidthBegin = (-CrossSectionWidth / 2);
                    break;
                case ePlacePosTyp.right:
                    dWidthBegin = (CrossSectionWidth / 2);
                    break;
                default: break;
            }

            // End-Versatz
            switch (mPlacePosEnd)
            {
                case ePlacePosTyp.left:
                    dWidthEnd = (-CrossSectionWidth / 2);
                    break;
                case ePlacePosTyp.right:
                    dWidthEnd = (CrossSectionWidth / 2);
                    break;
                default: break;
            }
            
            Matrix34 plumbedMatrix = null;
            Vector3 p1Local = referencePlaneMatrixInvers.MultPoint(axis.p1);
            Vector3 p2Local = referencePlaneMatrixInvers.MultPoint(axis.p2);
            Vector3 LineLocal = p2Local - p1Local;
            // Horizontal length of the axis in local XY. Below 1e-08 the axis counts as vertical
            // and no side offsets are applied.
            double hypo = Util.Sqrt(LineLocal.x * LineLocal.x + LineLocal.y * LineLocal.y);
            if (hypo > 1e-08) //dont plumb if nearly vertical
            {
                //Work in 2D:
                p1Local.z = 0;
                p2Local.z = 0;

                double rot = 0;
                if (mPlacePosBegin != mPlacePosEnd)
                {
                    // Differing begin and end offsets make the axis cross the section sideways.
                    // For example, begin left, end right, width 0.12 and hypo 4 give 0.12/4 =
                    // 0.03, so rot is about 0.030 rad. Ratios of 1 or more clamp to ±π/2.
                    double divDW_hypo = (dWidthEnd - dWidthBegin) / hypo;
                    if (Util.Abs(divDW_hypo) < 1)
                    {
                        rot = Util.ASin(divDW_hypo);
                    }
                    else
                    {
                        rot = (divDW_hypo < 0) ? -Math.PI / 2 : Math.PI / 2;
                    }
                }
                else
                {
                    rot = 0;
                }

                double hAngle = Util.Atan2(LineLocal.y, LineLocal.x);
                // mt turns the local offset vectors by -hAngle about Z.
                Matrix34 mt = Matrix34.RotationZ(Math.Cos(-hAngle), Math.Sin(-hAngle));

                // SinRot receives Cos(rot) and CosRot receives Sin(rot). With rot 0, vect1 is (0,
                // dWidthBegin, 0) before mt is applied.
                double SinRot = Util.Cos(rot);
                double CosRot = Util.Sin(rot);

                Vector3 vect1 = new Vector3(dWidthBegin * (-CosRot), dWidthBegin * SinRot, 0);
                Vector3 vect2 = new Vector3((-dWidthEnd) * (-CosRot), (-dWidthEnd) * SinRot, 0);
                vect1 = mt.MultNormalNotNormalize(vect1);
                vect2 = mt.MultNormalNotNormalize(vect2);
                // The offset line replaces the axis, and its length becomes the beam length.
                Line3 line = new Line3(p1Local + vect1, p2Local - vect2);

                plumbedMatrix = Matrix34.FromTwoPoints(line.p1, line.p2);
                axisLenght = line.Length;
            }
            else
            {
                // Near-vertical axes skip the offsets and keep the original axis length.
                plumbedMatrix = Matrix34.FromTwoPoints(p1Local, p2Local);
                axisLenght = axis.Length;
            }

            

            //Height placement and rotation
            
            //The rotated beam is quiet easily constructed by using a different coordinate system to create the start matrix:
            //M_r = M_s * M_c^(-1) * RotationX(Math.PI/6) * M_c
            // M_s destination matrix (smallest rectangle around rotated cross section)
            // M_c transformation to rotated coord system


            if ((Util.Abs(mRotationX) > 1e-08) || (mPlacePosHeight != ePlacePosHeightTyp.bottom))
            {
                // Runs only for a nonzero cant or a non-bottom height mode. For example, height
                // 0.24 with an enum value of 1 gives a shift of 0.12.
                double posHeightZComp = 0.5 * CrossSectionHeight * (double)mPlacePosHeight;
                //Punkt 1 und 2 im Koordinatensystem bestimmen
                Matrix34 plum = Matrix34.FromTwoPoints(p1Local, p2Local);

                //Inverse bestimmen
                Matrix34 invertedPlum = Matrix34.Invert(plum); //MC^(-1)

                //Matrix mit der aktuellem gedreht
                plumbedMatrix *= invertedPlum; //MS * MC^(-1)

                //Matrix um die Mittellinie verschieben
                plumbedMatrix *= Matrix34.Translation(0, 0, posHeightZComp); //MS * MC^(-1) * Trans 

                //globale X-Achse aufgrund finaler rotation korrigieren
                plumbedMatrix *= Matrix34.RotationX(-mRotationX); //MS * MC^(-1) * RotX * Trans

                //Matrix mit dem Koordinatensystem der Mittellinie gültig machen
                plumbedMatrix *= plum; //MS * MC^(-1) * RotX * Trans * MC 
            }

            // The local matrix is lifted by mSuppHeight along Z and then taken into world space
            // with referencePlaneMatrix.
            return plumbedMatrix * Matrix34.Translation(0,0,mSuppHeight) * referencePlaneMatrix;
        }

        /// <summary>
        /// Q cycles the begin mode, W cycles the begin mode and copies it to the end, E cycles the
        /// end mode, Z cycles the height and U cants by 90°. Other keys return false, so no redraw
        /// follows.
        /// </summary>
        public override bool ChangeCursorStyle(Keys keyCode)
        {
            bool retVal = false;
            Trace.WriteLine("Key gedrückt: " + keyCode.ToString());
            switch (keyCode)
            {
                case Keys.Q:
                    retVal = ChangePlacePoint(ref mPlacePosBegin);
                    break;
                case Keys.W:
                    retVal = ChangePlacePoint(ref mPlacePosBegin);
                    mPlacePosEnd = mPlacePosBegin;
                    break;

                case Keys.E:
                    retVal = ChangePlacePoint(ref mPlacePosEnd);
                    break;

                case Keys.Z:
                    { retVal = MoveZ(); } break;

                case Keys.U:
                    { retVal = Canting(90); } break;

            }
            return retVal;
        } // ChangeCursorStyle

        #region Override

        public override void Menu_CancelClick(object sender, EventArgs e)
        {
            // Views are refreshed with the work-plane reason before the top tool is popped with
            // Abort.
            UpdateAllViews(ViewUpdateReason.WorkPlaneChange);

            // Cancel the current command (i.e. dialog).
            Brivelin.CyCore.Tools.Tool currentCommand = document.ToolStack.Pop(Tool.Result.Abort);
        }

        /// <summary>
        /// Tastenbehandlung für die Platzierung des Balkens
        /// </summary>
        public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            // The base handles the key first. Escape then returns Abort whatever the base
            // returned.
            Tool.Result result = base.OnKeyDown(sender, e, viewMap);

            if (e.KeyCode == Keys.Escape)
            {
                // Cancel the current command (i.e. dialog).
                return Brivelin.CyCore.Tools.Tool.Result.Abort;
            }
            // Placement keys act only once at least one point has been picked.
            if (Count > 0)
            {
                if (Count >= 1)
                {
                    if (ChangeCursorStyle(e.KeyCode))
                    {
                        ShowCursorInAllViews();
                    }
                }
            }
            return result;
        }

        #endregion

        /// <summary>Placement position for PlacePosBegin </summary>
        public ePlacePosTyp PlacePosBegin
        {
            // Writes to the static field, so a new value applies to all instances.
            get { return mPlacePosBegin; }
            set { mPlacePosBegin = value; }
        }
        /// <summary>Placement position for PlacePosEnd </summary>
        public ePlacePosTyp PlacePosEnd
        {
            get { return mPlacePosEnd; }
            set { mPlacePosEnd = value; }
        }
        /// <summary>Placement position for PlacePosHeight</summary>
        public ePlacePosHeightTyp PlacePosHeight
        {
            get { return mPlacePosHeight; }
            set { mPlacePosHeight = value; }
        }
        /// <summary>Height offset of the beam above the reference plane</summary>
        public double SuppHeight
        {
            // Per instance, unlike the placement modes; read by GetBeamMatrix on every call.
            get { return mSuppHeight; }
            set { mSuppHeight = value; }
        }
    }//class
}
