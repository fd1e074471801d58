/*
 * Interactive 3D tool base for placing a bar element from picked points, with an optional
 * reference edge. SetPlumbPoints turns the current target into P1, P2 and P3 according to
 * clickStep. GetBarMatrix turns the axis P1→P2 into an element matrix, using the static
 * begin/end/height/cant settings that the keys Q, W, E, Z and U change. InsertBar builds a
 * template through the overridable NewBarElement, shows its dialog, and on OK inserts a
 * transformed clone into the document. The placement settings are static, so every instance of
 * every derived tool shares them, and they carry over to the next tool.
 */
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using System;
using System.Windows.Forms;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.AECPlus;
using Brivelin.CySolid;
using Brivelin.CyAEC;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using GarmeZo;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;

namespace DortaRo.Elements.BarTools
{
    public class BarToolBase : CadTool3dUniversal
    {
        /// <summary>
        /// Smallest distance P3 may keep from the reference edge, in model units; SetPlumbPoints
        /// enforces it.
        /// </summary>
        private double mPlumbOffset = 0.01;
        private Vector3 mPlumbDirection;

        /// <summary>
        /// The height setting's integer value is used directly as a factor of half the
        /// cross-section height in GetBarMatrix.
        /// </summary>
        protected static ePlacePosHeightTyp mPlacePosHeight = ePlacePosHeightTyp.bottom;
        protected static ePlacePosTyp mPlacePosBegin = ePlacePosTyp.center;
        protected static ePlacePosTyp mPlacePosEnd = ePlacePosTyp.center;
        /// <summary>
        /// Cant angle about the bar axis, in radians; Canting resets it to 0 once it passes 1.999π.
        /// </summary>
        protected static double mRotationX = 0;

        protected AECProperties mProperties = null;
        private BarBaseProperties mBarProps = null;
        protected double mSuppHeight = 0.0;
        protected AECElement mAecParent = null;
        /// <summary>
        /// Input stage read by SetPlumbPoints: 2 places P1/P3 from the edge, 3 slides along the
        /// edge, anything higher sets P2.
        /// </summary>
        protected int clickStep = 0;

        public BarToolBase(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode, BarBaseProperties barProps)   // Toolbase
             : base(doc, foil, undoText, cursor, exclusiveMode, ToolPolygon.PolyType.Open)
        {
            // When barProps is not a BarBaseProperties, mProperties keeps the passed object but
            // mBarProps gets fresh defaults, so the cursor and inserted bars use the default
            // section.
            mProperties = barProps;
            mBarProps = mProperties as BarBaseProperties;
            if (mBarProps == null) // if non exist default properties
                mBarProps = new BarBaseProperties(typeof(BarBaseElement), 0, true);

            CrossSectionWidth = mBarProps.Width;
            CrossSectionHeight = mBarProps.Height;
        }

        protected override bool SetReferencePlane(Vector3 point)
        {
            if (!base.SetReferencePlane(point))
                return false;

            // The parent is looked up again whenever a new reference plane is accepted, so
            // mAecParent follows the plane under the cursor.
            mAecParent = FindParent();

            return true;
        }

        internal void SetCursorUnitBox(Solid solid)
        {
            // Only a Cursor3dUniversal can show the unit box; any other cursor leaves this call
            // with no effect.
            var unitBox = cursor as Cursor3dUniversal;
            if (unitBox != null)
                unitBox.SetUnitBox(solid);
        }

        /// <summary>
        /// Computes mPlumbDirection, the in-plane direction used to push the first point off the reference edge.
        /// If anything throws, the edge is dropped and input goes back to click step 1 so the edge
        /// is picked again.
        /// </summary>
        protected void SetPlumbDirection()
        {
            try
            {
                // The edge is taken into plane-local coordinates so the perpendicular can be built
                // in the plane's XY. For an edge along local X, nrm is (1,0,0) and pd becomes
                // (0,1,0).
                Vector3 p1 = ReferenceplaneMatrixInvers.MultPoint(refEdge.p1);
                Vector3 p2 = ReferenceplaneMatrixInvers.MultPoint(refEdge.p2);
                Vector3 nrm = p2 - p1;
                System.Diagnostics.Trace.WriteLine("SetPlumb = " + nrm.ToString());
                Vector3 pd = Vector3.Normalize(new Vector3(-nrm.y, nrm.x, 0));
                // Mapped back as a direction, not a point, so the plane's translation does not
                // move it.
                mPlumbDirection = (ReferenceplaneMatrix.MultNormalNotNormalize(pd));
            }
            catch {
                refEdge = null;
                clickStep = 1;
            }
        }


        protected virtual bool SetPlumbPoints() // Roof : virtual
        {
            try
            {
                if (refEdge != null)
                {
                    // The foot of the perpendicular from the target onto the edge line becomes P1,
                    // and the target becomes P3. When no foot is returned, the edge's first point
                    // stands in for P1.
                    if (clickStep == 2)
                    {
                        Vector3 p1 = PerpendicularPoint(refEdge.p1, refEdge.p2, targetPoint);
                        if (p1 != null)
                        {
                            // A target closer to the edge than mPlumbOffset (0.01) is pushed out
                            // along mPlumbDirection by that amount, so P1 and P3 never coincide and the
                            // direction from P1 to P3 is always defined.
                            if (p1.GetDistanceTo(targetPoint) < mPlumbOffset)
                                targetPoint.CopyValuesFrom(p1 + mPlumbDirection * mPlumbOffset);
                            P1 = new Vector3(p1);
                            P3 = new Vector3(targetPoint);
                        }
                        else
                        {
                            P1 = new Vector3(refEdge.p1);
                            P3 = new Vector3(targetPoint);
                        }
                    }
                    else if (clickStep == 3)
                    {
                        // p4 is the foot of the new target and pPrev is the foot of the fixed P3.
                        // Adding P3's offset (P3 − pPrev) to p4 slides the target along the edge
                        // at P3's distance. Example: P3 lies 0.3 off the edge; the target moves to
                        // 0.3 off the edge above the cursor's foot.
                        Vector3 p4 = PerpendicularPoint(refEdge.p1, refEdge.p2, targetPoint);
                        Vector3 pPrev = PerpendicularPoint(refEdge.p1, refEdge.p2, P3);

                        if (p4 != null && pPrev != null)
                        {
                            Vector3 vOffset = P3 - pPrev;
                            P1 = p4;
                            targetPoint = p4 + vOffset;
                        }
                        else
                            P1 = new Vector3(refEdge.p1);
                    }
                    else if (clickStep > 3)
                    {
                        // Past step 3 only the end point follows the cursor; P1 keeps its value
                        // from the edge steps.
                        P2 = new Vector3(targetPoint);
                    }
                }

                return true;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                // False only after an exception, which is logged with its stack trace.
                return false;
            }
        }

        protected bool MoveZ()
        {
            // Cycles bottom → center → top → bottom. Any other value also returns to bottom.
            switch (mPlacePosHeight)
            {
                case ePlacePosHeightTyp.bottom:
                    mPlacePosHeight = ePlacePosHeightTyp.center;
                    break;
                case ePlacePosHeightTyp.center:
                    mPlacePosHeight = ePlacePosHeightTyp.top;
                    break;
                case ePlacePosHeightTyp.top:
                default:
                    mPlacePosHeight = ePlacePosHeightTyp.bottom;
                    break;
            }
            return true;
        }

        protected bool ChangePlacePoint(ref ePlacePosTyp placePoint)
        {
            // right wraps to left; any other value moves to the next enum member. The field is
            // passed by ref, so the static setting itself changes.
            if (placePoint == ePlacePosTyp.right)
                placePoint = ePlacePosTyp.left;
            else
                placePoint++;

            return true;
        }

        protected bool Canting(double dAngleGRAD)
        {
            // Degrees are converted to radians. With the 90° steps that U sends, the angle runs 0,
            // π/2, π, 3π/2, then 2π exceeds 1.999π and resets to 0.
            mRotationX += (dAngleGRAD * Math.PI) / 180.0;
            if (mRotationX > Math.PI * 1.999)
                mRotationX = 0.0;

            return true;
        }

        protected AECElement InsertBar(bool lenXEditable, BasePropertiesCollList propsExList)
        {
            Line3 barAxis = new Line3(P1, P2);
            Matrix34 barEleMat = GetBarMatrix(barAxis);
            // A copy, so the flags set here do not go into the tool's stored properties.
            BarBaseProperties currProps = new BarBaseProperties(mBarProps);
            currProps.lenXEditable = lenXEditable;
            currProps.AxisPosture = eAxisPosture.HORIZONTAL;
            // The base NewBarElement throws, so a subclass has to override it for InsertBar to
            // work.
            BarBaseElement barEleTemp = NewBarElement(barEleMat, currProps);

            if (barEleTemp != null)
            {
                if (propsExList != null)
                {
                    if (propsExList.Count > 0)
                    {
                        // The extra property sets are cloned, so the element does not share them
                        // with the caller's list.
                        for (int i = 0; i < propsExList.Count; i++)
                            barEleTemp.Properties.Add(propsExList[i].Clone() as BaseProperties);
                    }
                }

                barEleTemp.universalTool3D = this; // NICHT Clone, dient der Markierung des Tools im Element
                // Nothing is inserted unless the dialog returns OK; otherwise null is returned.
                if (barEleTemp.ShowDialog(Application.MDIParent as IWin32Window) == DialogResult.OK)
                {

                    // Zwischen Achse verbinden
                    P2 = this.TargetPoint;
                    // The axis is rebuilt from P1 and the current TargetPoint, not the P2 used to
                    // build the template.
                    barAxis = new Line3(P1, P2);
                    barEleMat = GetBarMatrix(barAxis);

                    // These attributes come from the template properties and are copied onto the
                    // clone before its geometry is transformed and its solid is built.
                    NcAttributeCollection att = currProps.Bough.Attributes.Clone();

                    barEleTemp = barEleTemp.Clone() as BarBaseElement;
                    barEleTemp.Bough.Attributes.CopyValuesFrom(att);
                    barEleTemp.Bough.TransformCoordinates(true, barEleMat);
                    barEleTemp.ConstructSolidGeometry();

                    OnBeforeInsertToDocument(barEleTemp);
                    document.Insert(barEleTemp, foil, UndoTextRef); // AEC
                    OnAfterInsertToDocument(barEleTemp); // AEC
                    ResetElementEdgeBuffer();

                    // The dialog's final values are written back, so the next bar from this tool
                    // starts with them.
                    mBarProps.CopyValuesFrom(barEleTemp.BarProperties);
                    return barEleTemp; // ok
                }
            }

            return null;  // failed
        }

        protected virtual BarBaseElement NewBarElement(Matrix34 barEleMat, BarBaseProperties currProps)
        {
            throw new Exception("Don't understand");
        }

        public bool DistanceToPlane(double distance)
        {
            // P1 and TargetPoint move in place along the plane normal; a negative distance moves
            // them to the other side.
            Vector3 shift = Referenceplane.Normal * distance;

            P1.Translate(shift);
            TargetPoint.Translate(shift);
            return true;
        }

        // für R_Axis
        public static Line3 GetRefEdgeFromRoofSurface(BaseRoofSurface rSurface)
        {
            try
            {
                // Null comes back when the surface has no crease parent, or when the crease
                // properties are not RoofCreaseProperties.
                BaseRoofCrease rr = rSurface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                if (rr != null)
                {
                    RoofCreaseProperties rP = rr.BaseProps as RoofCreaseProperties;
                    if (rP == null)
                        return null;

                    // Trapezoidal dormer crease: the S1S1 edge is ordered from its lower to its
                    // higher z end and lifted to the dormer's level z.
                    if (rP.Data.CreaseReference is C1DormerCreaseTrapezoidal)
                    {
                        double zDormer = (rr.FindParent(typeof(BaseRoofShape)) as BaseRoofShape).GetLevelZ();
                        GarmeZoEdge r = (rSurface as AECRoofSurface).RoofSurface.FindEdge(GarmeZoEdgeInfo.S1S1);

                        Matrix34 mat = rr.GetGlobalMatrix();
                        Matrix34 inv = Matrix34.Invert(mat);

                        Line3 rDir = new Line3(r, r.P2);
                        if (r.P2.z < r.z)
                            rDir = new Line3(r.P2, r);
                        rDir.Translate(0, 0, zDormer);
                        RayXYZ ray = new RayXYZ(true, rDir.p1, rDir.p2);
                        ray = RayXYZ.TransCoordinates(ray, inv);

                        // In the crease's local frame the edge direction is turned 90° within XY;
                        // the result is taken back to global coordinates as the returned line.
                        RayXYZ rayNrm = new RayXYZ(false, ray.Org, new Vector3(-ray.Dir.y, ray.Dir.x, 0));
                        rayNrm = RayXYZ.TransCoordinates(rayNrm, mat);

                        return new Line3(rayNrm.Org, rayNrm.End);
                    }

                    // Other creases: a line from the crease origin along its local X. Its length
                    // is the section's reference-edge length, or 1.0 when there is no section.
                    Matrix34 matRef = rr.GetGlobalMatrix();
                    double dRefLength = 1.0;
                    BaseRoofSection bRefSect = rr.FindParent(typeof(BaseRoofSection)) as BaseRoofSection;
                    if (bRefSect != null)
                        dRefLength = bRefSect.SectionProperties.Data.ReferenceEdge.Length;
                    return new Line3(matRef.Origin, matRef.MultPointX(dRefLength));
                }
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Error);
            }

            return null;
        }
        // auch für R_Axis
        public override Matrix34 GetBarMatrix(Line3 axis)
        {
            // Without a reference plane, a frame is built from the axis itself, so the plane-local
            // points below are relative to the axis start.
            if (referencePlane == null)
            {
                ReferenceplaneMatrix = Matrix34.FromTwoPoints(axis.p1, axis.p2);
                ReferenceplaneMatrixInvers = Matrix34.Invert(ReferenceplaneMatrix);
            }

            double cp1 = 0;
            double cp2 = 0;
            // Lateral offset of each end: −width/2 for left, +width/2 for right, and 0 for center
            // or any other value.
            switch (mPlacePosBegin)
            {
                case ePlacePosTyp.left:
                    cp1 = -CrossSectionWidth / 2;
                    break;
                case ePlacePosTyp.right:
                    cp1 = CrossSectionWidth / 2;
                    break;
            }

            switch (mPlacePosEnd)
            {
                case ePlacePosTyp.left:
                    cp2 = -CrossSectionWidth / 2;
                    break;
                case ePlacePosTyp.right:
                    cp2 = CrossSectionWidth / 2;
                    break;
            }


            Matrix34 barAxisMat = null;

            Vector3 p1 = ReferenceplaneMatrixInvers.MultPoint(axis.p1);
            Vector3 p2 = ReferenceplaneMatrixInvers.MultPoint(axis.p2);
            Vector3 v = p2 - p1;
            // Length of the axis projected into the plane. At 1e-8 or below the axis counts as
            // perpendicular to the plane, which is the else branch.
            double diff = Math.Sqrt(v.x * v.x + v.y * v.y);
            
            if (diff > 1e-8)
            {
                p1.z = 0;
                p2.z = 0;

                // Begin Winkelberechnung
                double rotateZ = 0; // Winkel zur Ausrichtung in der Ebene
                // When begin and end differ, the offsets are tilted by asin((cp2−cp1)/length).
                // Example: width 0.2, left→right, length 2: f = 0.1, rotateZ ≈ 0.1002 rad. If |f|
                // ≥ 1, a fixed 90° is used in place of asin.
                if (mPlacePosBegin != mPlacePosEnd)
                {
                    double f = (cp2 - cp1) / diff; // alle in der Ebene
                    // alles in der Ebene
                    if (Util.Abs(f) < 1)
                        rotateZ = Util.ASin(f); // -pi/2.0 < E < pi/2.0
                    else // ersatzmaßnahme
                        rotateZ = 90.0 * Math.PI / 180;
                }
                else
                {
                    rotateZ = 0;
                }

                // Erweiterung von axis
                double rz = Util.Atan2(v.y, v.x);
                Matrix34 matTempRZ = Matrix34.RotationZ(Math.Cos(-rz), Math.Sin(-rz));
                double cosV = Util.Cos(rotateZ), sinV = Util.Sin(rotateZ);
                // The offsets are rotated by the axis angle rz. With rotateZ 0, p1ext is (0,cp1)
                // and subtracting p2ext adds (0,cp2), so equal settings shift the whole axis
                // sideways by the same amount.
                Vector3 p1ext = new Vector3(cp1 * -sinV, cp1 * cosV, 0);
                Vector3 p2ext = new Vector3(-cp2 * -sinV, -cp2 * cosV, 0);
                p1ext = matTempRZ.MultNormalNotNormalize(p1ext);
                p2ext = matTempRZ.MultNormalNotNormalize(p2ext);

                Line3 barLine = new Line3(p1 + p1ext, p2 - p2ext);
                barAxisMat = Matrix34.FromTwoPoints(barLine.p1, barLine.p2);

                // axisLenght holds the length of the shifted line, not of the picked axis.
                axisLenght = barLine.Length;
            }
            else // senkrecht
            {
                barAxisMat = Matrix34.FromTwoPoints(p1, p2);
                axisLenght = axis.Length;
            }

            // fuer alle
            if (Util.Abs(mRotationX) > 1e-8 || (int)mPlacePosHeight > 0)
            {
                double VpSCH = 0.5 * CrossSectionHeight * (int)mPlacePosHeight; // 0.0, u/2.0, u

                Matrix34 temp = Matrix34.FromTwoPoints(p1, p2);
                Matrix34 tempInv = Matrix34.Invert(temp);
                barAxisMat *= tempInv;
                barAxisMat *= Matrix34.Translation(0, 0, VpSCH);
                barAxisMat *= Matrix34.RotationX(-mRotationX);
                barAxisMat *= temp;
            }

            // mSuppHeight is added before the result goes back into world coordinates through the
            // reference-plane matrix.
            return barAxisMat * Matrix34.Translation(0, 0, mSuppHeight) * ReferenceplaneMatrix;
        }

        public override bool ChangeCursorStyle(Keys keyCode)
        {
            bool result = false;

            System.Diagnostics.Trace.WriteLine("Key : " + keyCode.ToString());
            // Q steps the begin side, W steps it and copies it to the end, E steps the end, Z
            // cycles the height, and U cants by 90°. Other keys return false, so no redraw
            // follows.
            switch (keyCode)
            {
                case Keys.Q:
                    result = ChangePlacePoint(ref mPlacePosBegin);
                    break;
                case Keys.W:
                    result = ChangePlacePoint(ref mPlacePosBegin);
                    mPlacePosEnd = mPlacePosBegin;
                    break;
                case Keys.E:
                    result = ChangePlacePoint(ref mPlacePosEnd);
                    break;
                case Keys.Z:
                    result = MoveZ();
                    break;
                case Keys.U:
                    result = Canting(90.0);
                    break;
            }

            return result;
        }

        /// <summary>
        /// The placement properties read and write the static fields, so setting them on one tool
        /// changes all bar tools.
        /// </summary>
        public ePlacePosTyp PlacePosBegin
        {
            get { return mPlacePosBegin; }
            set { mPlacePosBegin = value; }
        }

        public ePlacePosTyp PlacePosEnd
        {
            get { return mPlacePosEnd; }
            set { mPlacePosEnd = value; }
        }

        public ePlacePosHeightTyp PlacePosHeight
        {
            get { return mPlacePosHeight; }
            set { mPlacePosHeight = value; }
        }

        public double SuppHeight 
        { 
            get { return mSuppHeight; } 
            set { mSuppHeight = value; } 
        }

        public override void Menu_CancelClick(object sender, EventArgs e)
        {
            // The cursor is cleared before the pop, and the tool ends with Done rather than Abort.
            UpdateAllViews(ViewUpdateReason.ClearCursor); // loescht Cursor im CurrentViewMap
            document.ToolStack.Pop(Tool.Result.Done);
        }

        public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            Tool.Result sdResult = base.OnKeyDown(sender, e, viewMap);
            // Escape returns Abort whatever the base handler returned.
            if (e.KeyCode == Keys.Escape)
                return Result.Abort;

            // The placement keys act only once at least one point is stored. The inner test
            // repeats this condition.
            if (Count > 0)
            {
                // Ecke 1 ist gespeichert
                if (Count >= 1)
                {
                    if (ChangeCursorStyle(e.KeyCode))
                        ShowCursorInAllViews();
                }
            }

            return sdResult;
        }
    }
}
