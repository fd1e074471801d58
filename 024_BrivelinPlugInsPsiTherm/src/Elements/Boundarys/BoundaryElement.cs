/*
 * Displays a thermal boundary polyline in the 2D views and keeps its per-segment labels and
 * heat-flow values. Each segment from point k to point k+1 reads entry k of the lettering and
 * heat-flow lists. Insert2DRep and GetV2DObjects both draw the line itself and then call
 * InsertBoundaryRepresentation. That method builds each segment's label text and hands it to
 * InsertSegmentRepresentation, which draws a row of small triangle arrows along the segment and,
 * when a view manager is given, the label. Sizes come from the boundary's own lettering properties
 * or from the parent detail's properties. Mirroring and transforms reverse the point order, which
 * keeps segment k tied to the same list entry.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Collections;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.V2D;

namespace Brivelin.PlugIns.PsiTherm.Elements.Boundarys
{
    /// <summary>
    /// Only the two lists are written by GetObjectData. parentObj is not serialized and is looked
    /// up again in OnReconstructReferences, and the display-only fields start from their
    /// initializers after loading.
    /// </summary>
    [Serializable()]
    public class BoundaryElement : BasePoly, IPsiThermElement, IResizableObject
    {
        //
        // Parent
        //
        private BaseObject parentObj = null;

        //
        // Lettering
        //

        private BaseList<string> letteringList = new BaseList<string>();
        /// <summary>
        /// Both lists are indexed by segment, not by point: entry k belongs to the segment from
        /// poly point k to point k+1. Readers check the list length before indexing, so a short
        /// list gives empty text or zero heat flow for the segments it does not cover.
        /// </summary>
        private BaseList<double> heatflowList = new BaseList<double>();

        //
        // TextProperties for lettering
        //

        private TextProperties txtProps = null;

        //
        // temporary visibility color
        //
        private Color tempColor = Color.Empty;

        /// <summary>
        /// When set, the boundary line and its arrows are left out, and each segment shows only the
        /// room number, enlarged and circled.
        /// </summary>
        private bool drawOnlyRoomNumber = false;

        //******************************************************************************************************

        #region Construction
        //--- constructor ---
        public BoundaryElement(CyCore.Document doc, bool viewSpecific
                               , Poly3 poly
                               , Filled2DProperties properties2D
                               , BoundaryPropertries boundProps)
            : base(doc, viewSpecific, poly, properties2D)
        {
            // BoundProps returns the first BoundaryPropertries found in objectProps. Inserting the
            // clone at index 0 makes it the one found, and the clone keeps the caller's object
            // separate from this element.
            objectProps.Insert(0, boundProps.Clone() as BaseProperties);

            DrawingPriority = 10;
        }

        // --- the copy constructor -----------------------------------------------------------------
        public BoundaryElement(BoundaryElement source)
            : base(source)
        {
            // New list objects are built so the copy does not hold the source's list references.
            // Only the lists are set here; parentObj, txtProps, tempColor and drawOnlyRoomNumber
            // keep their field initializer values in the new object.
            letteringList = new BaseList<string>(source.letteringList);
            heatflowList = new BaseList<double>(source.heatflowList);
        }

        //--- load ---
        protected BoundaryElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Each list is read in its own try block, so a stream without either entry still loads
            // and that list just starts empty.
            try
            {
                letteringList = (BaseList<string>)info.GetValue("letteringList", typeof(BaseList<string>));
            }
            catch
            {
                letteringList = new BaseList<string>();
            }
            try
            {
                heatflowList = (BaseList<double>)info.GetValue("heatflowList", typeof(BaseList<double>));
            }
            catch
            {
                heatflowList = new BaseList<double>();
            }
        }

        #endregion

        #region Properties

        public PsiDetailElement ParentObj
        {
            // The setter accepts any PsiDetailElement; the getter casts with as, so a stored
            // object of another type reads back as null.
            get { return parentObj as PsiDetailElement; }
            set { parentObj = value; }
        }

        public BaseList<string> LetteringList { get { return letteringList; } set { letteringList = value; } }
        public BaseList<double> HeatflowList { get { return heatflowList; } set { heatflowList = value; } }

        public Color TempColor { get { return tempColor; } set { tempColor = value; } }

        public bool DrawOnlyRoomNumber { get { return drawOnlyRoomNumber; } set { drawOnlyRoomNumber = value; } }

        #endregion

        #region Reconstruction

        public override void OnReconstructReferences()
        {
            // The base references are rebuilt first, then the parent detail is found through Foil,
            // because parentObj is never stored with the element.
            base.OnReconstructReferences();

            // Parent
            ParentObj = PsiDetailElement.Find(Foil);
        }

        #endregion

        #region Modifications
        //
        // Modifications
        //

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            BaseObjectEventDescription ebd = eventArgs.Description;

            switch (ebd)
            {
                // The ObjectScale case changes the point order only when the 2D part of the matrix
                // mirrors; a plain scale, or Data that is not a Matrix4, leaves the points as they
                // are.
                case BaseObjectEventDescription.ObjectScale:

                    {
                        Matrix4 matrix = eventArgs.Data as Matrix4;
                        if (matrix != null)
                        {
                            // A scale whose 2D linear part (entries 0, 1, 4 and 5) has a negative
                            // determinant is a mirror. The point order is reversed so that the
                            // boundary keeps its running direction, and with it the side its arrows
                            // and labels face. The method then returns at once and skips the break.
                            if (matrix[0] * matrix[5] - matrix[1] * matrix[4] < 0)
                            {
                                // The points are read from a snapshot because copying in place
                                // would overwrite points that are still needed. For points A, B, C
                                // the result is C, B, A.
                                Poly3 polyCopy = new Poly3(poly);
                                for (int i = 0; i < poly.Points.Count; i++)
                                {
                                    poly.Points[i].CopyValuesFrom(polyCopy.Points[polyCopy.Points.Count - i - 1]);
                                }

                                return;
                            }
                        }
                    }

                    break;

                // Unlike the scale case, every ObjectTransform event reverses the point order with
                // no test on the matrix.
                case BaseObjectEventDescription.ObjectTransform:
                    {
                        Poly3 polyCopy = new Poly3(poly);
                        for (int i = 0; i < poly.Points.Count; i++)
                        {
                            poly.Points[i].CopyValuesFrom(polyCopy.Points[polyCopy.Points.Count - i - 1]);
                        }
                    }

                    break;
            }
        }

        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
        }

        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);

            // After the base transform, the polygon is reverted when SuperElementPoly.NeedToRevert
            // reports the matrix as one that needs it, keeping the segment order in line with the
            // lettering and heat-flow lists.
            if (SuperElementPoly.NeedToRevert(matrix))
            {
                base.Polygon.Revert();
            }
        }

        //
        // Modifications
        //

        public override bool IsMutableBy(Modifications modification)
        {
            // The contour-connection tests come first, so a request holding ApplyContourConnection
            // together with ModWall still returns true. Any of the roof, ceiling, floor,
            // wall-sole, jamb or wall flags alone gives false; every other request gives true.
            if (FlagSet.AnyFlagsSet(modification, Modifications.ApplyContourConnection))
            {
                return true;
            }

            if (FlagSet.AnyFlagsSet(modification, Modifications.DeleteContourConnection))
            {
                return true;
            }

            if (FlagSet.AnyFlagsSet(modification, Modifications.ModRoof | Modifications.ModCeiling | Modifications.ModFloor | Modifications.ModWallSole | Modifications.ModJambs | Modifications.ModWall))
            {
                return false;
            }

            return true;
        }

        //******************************************************************************************************

        private static double L = 0.5 * 0.075;
        /// <summary>
        /// L is the arrow base width and M its height. Both are static and start at 0.0375 and
        /// 0.075. InsertSegmentRepresentation overwrites them on every call, so all boundary
        /// elements share the values last written.
        /// </summary>
        private static double M = 0.075;
        /// <summary>
        /// The static initializers run in text order, so this first arrow is built from the initial
        /// L and M. It is replaced through CreateArrowPoly before each use.
        /// </summary>
        private static Poly3 arrowPoly = new Poly3(new Vector3List(new Vector3[]
                                             {
                                                 new Vector3(-0.5 * L, 0.0, 0.0),
                                                 new Vector3(0.0, M, 0.0),
                                                 new Vector3(0.5 * L, 0.0, 0.0)
                                             }));

        /// <summary>
        /// Creates the arrow poly with the middle of its base at the origin
        /// </summary>
        /// <returns></returns>
        private Poly3 CreateArrowPoly()
        {
            // The triangle has its base from -L/2 to +L/2 on the x axis and its tip at height M,
            // so it uses the current static L and M at the time of the call.
            return new Poly3(new Vector3List(new Vector3[]
                                             {
                                                 new Vector3(-0.5 * L, 0.0, 0.0),
                                                 new Vector3(0.0, M, 0.0),
                                                 new Vector3(0.5 * L, 0.0, 0.0)
                                             }));
        }

        #endregion

        public void InsertPoly(ViewMan2D viewMan
            , Poly2 poly
            , FillProperties fillProperties
            , LineProperties lineProperties
            , V2DObjectBehaviorFlags behaviorFlags
            , V2DObjectList v2dList)
        {
            // The arrow goes to the view manager, to the list, or to both; either may be null and
            // is then skipped.
            V2DBoundaryArrow ba = new V2DBoundaryArrow(poly, fillProperties, lineProperties, behaviorFlags);

            if (viewMan != null)
            {
                viewMan.InsertV2DObject(this, ba);
            }

            if (v2dList != null)
            {
                v2dList.Add(ba);
            }
        }

        public void InsertPoly(ViewMan2D viewMan
            , Poly3 poly
            , LineProperties lineProperties
            , FillProperties fillProperties
            , V2DObjectBehaviorFlags behaviorFlags
            , V2DObjectList v2dList)
        {
            // This overload takes line properties before fill properties, the reverse of the Poly2
            // overload, and turns the Poly3 into a Poly2 before building the arrow.
            V2DBoundaryArrow ba = new V2DBoundaryArrow(new Poly2(poly), fillProperties, lineProperties, behaviorFlags);

            if (viewMan != null)
            {
                viewMan.InsertV2DObject(this, ba);
            }

            if (v2dList != null)
            {
                v2dList.Add(ba);
            }
        }

        private void InsertSegmentRepresentation(ViewMan2D tm, Vector3 P1, Vector3 P2
                   , LineProperties lp, FillProperties fp
                   , string lettering
                   , V2DObjectList v2dList)
        {
            double strHeight = M;

            // Symbol and text heights come from the boundary's own lettering properties when
            // customized, otherwise from the parent detail, which must then be set. L is kept at
            // half of M, so the arrow base is half as wide as the arrow is tall.
            if (BoundProps.WithCustomizeLettering)
            {
                M = BoundProps.LetteringProps.SymbolHeight;
                L = 0.5 * M;
                strHeight = BoundProps.LetteringProps.TextHeight;
            }
            else
            {
                PsiDetailProperties psiProps = ParentObj.PsiProps;
                M = psiProps.DrawLetteringProps.SymbolHeight;
                L = 0.5 * M;
                strHeight = psiProps.DrawLetteringProps.TextHeight;
            }

            // The later placement treats local x as running from P1 toward P2 over the length
            // distance, and negative local y as the side the arrows and label are put on.
            Matrix4 matrix = new Matrix4(Matrix34.FromTwoPoints(P1, P2));
            double distance = P1.GetDistanceTo(P2);

            if (!drawOnlyRoomNumber)
            {
                LineProperties blp = new LineProperties(LineStyle.Solid, 0.18f, lp.LineColor);
                FillProperties bfp = new FillProperties(FillStyle.None, fp.FillColor, fp.HatchStyle);
                V2DObjectBehaviorFlags blpf = V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable
                                              | V2DObjectBehaviorFlags.HasTransformation
                                              | V2DObjectBehaviorFlags.HasObjectLayer;
                // Moving the triangle down by M puts its tip on the segment line and its base one
                // symbol height below it. This first arrow is centred at the middle of the
                // segment.
                Matrix4 temp = Matrix4.Translation(0.5 * distance, -M, 0.0) * matrix;

                // The shared arrow is rebuilt here so it picks up the L and M just set above.
                arrowPoly = CreateArrowPoly();

                Poly3 poly = new Poly3(arrowPoly);
                poly.Closed = true;
                poly.Transform(temp);
                InsertPoly(tm, poly, blp, bfp, blpf, v2dList);

                Double dist2 = 2 * L;
                // The arrows are spaced 2L apart on each side of the middle one. With M = 0.1, L =
                // 0.05 and a segment 1.0 long, num = (int)(0.475 / 0.1) = 4, so arrows sit at 0.4,
                // 0.3, 0.2 and 0.1, then at 0.6 to 0.9: nine in all. A segment too short for one
                // step gives num = 0 and only the middle arrow.
                int num = (int)((0.5 * distance - 0.5 * L) / dist2);
                double tredelx2 = 0.5 * distance - dist2;

                for (int i = 0; i < num; i++)
                {
                    poly = new Poly3(arrowPoly);
                    poly.Closed = true;
                    temp = Matrix4.Translation(tredelx2, -M, 0.0) * matrix;
                    poly.Transform(temp);
                    InsertPoly(tm, poly, blp, bfp, blpf, v2dList);
                    tredelx2 -= dist2;
                }

                // The second loop mirrors the first, starting one step right of the middle.
                tredelx2 = 0.5 * distance + dist2;

                for (int i = 0; i < num; i++)
                {
                    poly = new Poly3(arrowPoly);
                    poly.Closed = true;
                    temp = Matrix4.Translation(tredelx2, -M, 0.0) * matrix;
                    poly.Transform(temp);
                    InsertPoly(tm, poly, blp, bfp, blpf, v2dList);
                    tredelx2 += dist2;
                }
            }

            // Labels are only drawn into a view manager; when tm is null, as from GetV2DObjects,
            // only the arrows are produced.
            if (lettering.Length > 0 && tm != null)
            {
                // One TextProperties object is created on first use and reused for every later
                // segment and redraw. Its Text and Angle are overwritten on each call.
                if (txtProps == null)
                {
                    txtProps = new TextProperties(typeof(UValueSectionElement), 0);
                }

                if (drawOnlyRoomNumber)
                {
                    strHeight = 1.5 * strHeight;
                }

                double height = strHeight;
                // Dividing by the view scale gives the text the same size on screen at any zoom.
                // The box width is set to three times the height.
                height = height / tm.Scale; // scale it independently from movements/rotations
                double width = height * 3.0;

                Vector2 PP1, PP2;

                if (!drawOnlyRoomNumber)
                {
                    // The label centre sits below the arrows, at M plus 0.6 of the text height
                    // from the segment, halfway along it.
                    PP1 = new Vector2(0.0, -(M * 1.0 + 0.6 * strHeight));
                    PP2 = new Vector2(distance, -(M * 1.0 + 0.6 * strHeight));
                }
                else
                {
                    // In room-number mode there are no arrows, so the text moves up to 0.8 of the
                    // enlarged height from the line and stays horizontal. With TextHeight 0.1 the
                    // text is 0.15 high, 0.12 from the line, inside a circle of radius 0.09375.
                    PP1 = new Vector2(0.0, -(0.8 * strHeight));
                    PP2 = new Vector2(distance, -(0.8 * strHeight));
                    txtProps.Angle = 0.0;
                }

                PP1.Transform(matrix);
                PP2.Transform(matrix);
                Vector3 aligment = new Vector3((PP1 + PP2) * 0.5);

                txtProps.Text = lettering;

                if (!drawOnlyRoomNumber)
                {
                    // Sorting the two end points before taking the angle gives both running
                    // directions of a segment the same text angle.
                    bool reverted = VectorOrder.SortAscending(ref PP1, ref PP2);
                    Vector2 m = PP2 - PP1;

                    txtProps.Angle = Math.Atan2(m.y, m.x);
                }
                txtProps.TextData.HAlign = HAlignment.Center;
                txtProps.TextData.VAlign = VAlignment.Center;

                tm.InsertText(this, aligment, txtProps, height, width
                              , V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable
                                | V2DObjectBehaviorFlags.HasTransformation
                                | V2DObjectBehaviorFlags.HasObjectLayer);

                if (drawOnlyRoomNumber)
                {
                    LineProperties blp = new LineProperties();
                    FillProperties bfp = new FillProperties();

                    double rad = 0.5 * strHeight * 1.25;

                    Poly3 innerPoly = new Circle3(aligment, rad, new Vector3(0, 0, 1)).Discretize();

                    tm.InsertPoly3Ex(this, new Poly3Ex(innerPoly), blp, bfp
                                     , V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable
                                       | V2DObjectBehaviorFlags.HasTransformation
                                       | V2DObjectBehaviorFlags.HasContextMenu
                                       | V2DObjectBehaviorFlags.HasObjectLayer);
                }
            }
        }

        private void InsertBoundaryRepresentation(ViewMan2D tm
                   , LineProperties lp
                   , FillProperties fp
                   , V2DObjectList v2dList)
        {
            // segmentsDone holds the index where the fallback loop in the catch block resumes; it
            // starts at the first segment's index.
            int segmentsDone = 1;

            try
            {
                if (ParentObj == null)
                {
                    // Without a found parent, the main control element is used and stored, so
                    // later calls reuse it.
                    ParentObj = PsiTherm.GetMainControlElement();
                }
                
                PsiDetailProperties psiProps = ParentObj.PsiProps;

                BoundaryDrawProperties bp = psiProps.DrawLetteringProps;

                // The boundary's own lettering properties replace the parent's whenever customized
                // lettering is on.
                if (BoundProps.WithCustomizeLettering)
                {
                    bp = BoundProps.LetteringProps;
                }

                // With a restricted edition, WithHeatflow is cleared on the chosen draw properties
                // before any lettering is built.
                if (IsRestrictedEdition(false))
                {
                    bp.WithHeatflow = false;
                }

                //
                //Alle Teilstueck
                //
                int i;

                for (i = 1; i < poly.Points.Count; i++)
                {
                    int point1Index = i - 1;
                    int point2Index = i;

                    String lettering = "";

                    if (drawOnlyRoomNumber)
                    {
                        // In room-number mode every segment gets the same text, the room number,
                        // even when it is zero.
                        lettering = BoundProps.RoomNumber.ToString();
                    }
                    else
                    {
                        if (point1Index < letteringList.Count)
                        {
                            lettering = letteringList[point1Index];
                        }

                        // A stored label and a positive room number are joined, for example "Tw-2"
                        // and 4 give "Tw-2 - 4", before CreateLettering adds the values.
                        if (BoundProps.RoomNumber > 0)
                        {
                            lettering += " - " + BoundProps.RoomNumber.ToString();
                        }

                        double q = 0.0;

                        if (point1Index < heatflowList.Count)
                        {
                            q = heatflowList[point1Index];
                        }


                        // The f-value calculation uses the f temperature and surface resistance;
                        // every other calculation type uses the psi pair.
                        if (psiProps.CalcType == ePsiThermTypeOfCalculation.fValue)
                        {
                            lettering = bp.CreateLettering(lettering
                                                           , BoundProps.Data.fTemp
                                                           , BoundProps.Data.fRs, q);
                        }

                        else
                        {
                            lettering = bp.CreateLettering(lettering
                                                           , BoundProps.Data.psiTemp
                                                           , BoundProps.Data.psiRs, q);
                        }
                    }

                    InsertSegmentRepresentation(tm, poly.Points[point1Index], poly.Points[point2Index]
                        , lp, fp
                        , lettering, v2dList);
                    // After segment i is drawn, the fallback would start at the next one. A
                    // failure in segment i therefore draws segment i again in the fallback.
                    segmentsDone = i + 1;
                }
            }
            catch
            {
                // The fallback draws the remaining segments with just the stored label and room
                // number, without CreateLettering or heat flow. A failure here is swallowed too,
                // which stops drawing with no message.
                try
                {
                    int i;

                    //
                    //Alle Teilstueck
                    //
                    for (i = segmentsDone; i < poly.Points.Count; i++)
                    {
                        int point1Index = i - 1;
                        int point2Index = i;

                        string lettering = "";

                        if (drawOnlyRoomNumber)
                        {
                            lettering = BoundProps.RoomNumber.ToString();
                        }
                        else
                        {
                            if (point1Index < letteringList.Count)
                            {
                                lettering = letteringList[point1Index];
                            }

                            if (BoundProps.RoomNumber > 0)
                            {
                                lettering += " - " + BoundProps.RoomNumber.ToString();
                            }
                        }

                        InsertSegmentRepresentation(tm, poly.Points[point1Index], poly.Points[point2Index]
                            , lp, fp
                            , lettering, v2dList);
                    }
                }
                catch
                {
                }
            }
        }

        #region IPsiThermElement Members

        /// <summary>
        /// Returns true if the function is not available in the current edition.
        /// </summary>
        /// <param name="showMessage">Show a message if the function is not available</param>
        static internal bool IsRestrictedEdition(bool showMessage)
        {
	        // PsiTherm.ag equal to zero means not restricted. Any other value below 5, negative
	        // values included, means restricted, and the message is shown only if asked for.
	        // Values of 5 and up are not restricted.
	        if (PsiTherm.ag == 0L)
	        {
		        return false;
	        }
	        if (PsiTherm.ag < 5L)
	        {
                if (showMessage)
                {
                    Document.ShowFunctionNotAvailable(ResourceHelper.GetString("OTCInf_FunctionNotAvailableInBasicEd"));
                }
		        return true;
	        }
	        return false;
        }

        public V2DObjectList GetV2DObjects()
        {
            try
            {
                V2DObjectList v2dList = new V2DObjectList();

                Filled2DProperties props2D = Props2D;

                // A colour with zero alpha is made fully opaque with the same RGB values, and a
                // non-empty tempColor replaces it altogether.
                Color color = BoundProps.Data.color;

                if (color.A == 0)
                {
                    color = Color.FromArgb(255, color.R, color.G, color.B);
                }

                if (!tempColor.IsEmpty)
                {
                    color = tempColor;
                }

                LineProperties lp = new LineProperties(props2D.LineProps.LineStyle, props2D.LineProps.Width, color);
                FillProperties fp = new FillProperties(props2D.FillProps.FillStyle, color);

                V2DBoundaryElement pre = new V2DBoundaryElement(new Poly2(poly), fp, lp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.HasTransformation | V2DObjectBehaviorFlags.HasContextMenu);
                pre.DrawingPriority = DrawingPriority;

                pre.BoundProps = BoundProps;
                int nr = v2dList.Add(pre);

                // Passing no view manager fills the list with the boundary and its arrows only,
                // without labels.
                InsertBoundaryRepresentation(null, lp, fp, v2dList);

                return v2dList;
            }
            catch
            {
                // Any failure gives an empty list rather than a part-built one.
                return new V2DObjectList();
            }
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // An element that is not view-specific is drawn only in the top view.
            if (IsViewSpecific == false)
            {
                if (viewMan is ViewManTopView == false)
                {
                    return;
                }
            }
            
            PsiDetailElement parent = ParentObj;

            if (parent != null)
            {
                // The schematic drawing uses the boundary's data colour, or tempColor, for both
                // line and fill, and keeps the pen style from Props2D.
                if (parent.PsiProps.DrawSchematicRepresentation)
                {
                    Filled2DProperties props2D = Props2D;

                    Color color = BoundProps.Data.color;

                    if (color.A == 0)
                    {
                        color = Color.FromArgb(255, color.R, color.G, color.B);
                    }

                    if (!tempColor.IsEmpty)
                    {
                        color = tempColor;
                    }

                    LineProperties lp = new LineProperties(props2D.LineProps.LineStyle, props2D.LineProps.Width, color);
                    FillProperties fp = new FillProperties(props2D.FillProps.FillStyle, color);
                    
                    lp.PenStyle = props2D.LineProps.PenStyle;

                    // In room-number mode the boundary line is skipped, though the labels below
                    // are still drawn.
                    if (!drawOnlyRoomNumber)
                    {
                        V2DBoundaryElement pre = new V2DBoundaryElement(new Poly2(poly), fp, lp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.HasTransformation | V2DObjectBehaviorFlags.HasContextMenu);
                        pre.DrawingPriority = DrawingPriority;
                        
                        pre.BoundProps = BoundProps;
                        viewMan.InsertV2DObject(this, pre);
                    }
                    
                    InsertBoundaryRepresentation(viewMan, lp, fp, null);

                    return;
                }
            }
            
            // Without a parent, or with schematic drawing off, the element's own 2D line and fill
            // properties are used unchanged.
            if (!drawOnlyRoomNumber)
            {
                V2DBoundaryElement pre = new V2DBoundaryElement(new Poly2(poly), Props2D.FillProps, Props2D.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.HasTransformation | V2DObjectBehaviorFlags.HasContextMenu);
                pre.DrawingPriority = DrawingPriority;
                pre.BoundProps = BoundProps;
                viewMan.InsertV2DObject(this, pre);
            }

            InsertBoundaryRepresentation(viewMan, Props2D.LineProps, Props2D.FillProps, null);
        }
        
        #endregion

        #region IPsiThermElement Members

        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // The top view takes the polygon straight as 2D geometry; other views use the base
            // projection.
            if (viewMan is ViewManTopView)
            {
                return new Poly2(poly);
            }
            else
            {
                return base.GetPoly2D(viewMan);
            }
        }

        #endregion

        #region ICopyableObject Members

        public override object Clone()
        {
            BoundaryElement clone = new BoundaryElement(this);
            // Clone gives the copy a new objectGuid, so it is a separate object.
            clone.objectGuid = Guid.NewGuid();

            return clone;
        }

        public override object CloneUndo()
        {
            // CloneUndo does not set a new objectGuid; the copy keeps whatever the copy
            // constructor gives it.
            BoundaryElement clone = new BoundaryElement(this);

            return clone;
        }

        #endregion

        #region INamedObject Members

        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Only the plugin, singular and plural cases have own resource names here; any other
            // case goes to the base.
            switch (nameCase)
            {
                case TypeNameCase.Plugin:
                    return ResourceHelper.GetString("SingularBoundary");
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString("strBoundary");
                case TypeNameCase.Plural:
                    return ResourceHelper.GetString("strBoundaryPlural");
            }

            return base.GetTypeName(nameCase);
        }

        #endregion

        #region IToolTipInfo Members

        /// <summary>
        /// Returns a string with Temperatures and R value
        /// </summary>
        /// <returns></returns>
        public override string GetToolTipInfoObjectText()
        {
            string comment;

            comment = ResourceHelper.GetString("SingularBoundary");

            BoundaryPropertries props = BoundProps;

            if (props != null)
            {
                // Without a parent or its properties, the psi values are shown.
                ePsiThermTypeOfCalculation eTyp = ePsiThermTypeOfCalculation.psiValue;

                if (ParentObj != null)
                {
                    if (ParentObj.PsiProps != null)
                    {
                        eTyp = ParentObj.PsiProps.CalcType;
                    }
                }

                switch (eTyp)
                {
                    case ePsiThermTypeOfCalculation.psiValue:

                        comment += string.Format("{0} = {1}", ResourceHelper.GetString("strTemperaturePsi"), props.Data.psiTemp);
                        comment += string.Format("{0} = {1}", ResourceHelper.GetString("strThermalResistance"), props.Data.psiRs);
                        break;

                    // The wall-sole calculation shows the same psi temperature and resistance as
                    // psiValue.
                    case ePsiThermTypeOfCalculation.psiValueWallSole:

                        comment += string.Format("{0} = {1}", ResourceHelper.GetString("strTemperaturePsi"), props.Data.psiTemp);
                        comment += string.Format("{0} = {1}", ResourceHelper.GetString("strThermalResistance"), props.Data.psiRs);
                        break;

                    // The f-value calculation shows the f temperature and resistance under the
                    // same labels.
                    case ePsiThermTypeOfCalculation.fValue:

                        comment += string.Format("{0} = {1}", ResourceHelper.GetString("strTemperaturePsi"), props.Data.fTemp);
                        comment += string.Format("{0} = {1}", ResourceHelper.GetString("strThermalResistance"), props.Data.fRs);
                        break;
                }
            }

            return comment;
        }

        /// <summary>
        /// Provide tool tip.
        /// </summary>
        /// <returns>Information to display in tool tip</returns>
        public override ObjectToolTipInfo GetToolTipInfo()
        {
            // The tip text is built each time it is asked for, so it follows the current
            // calculation type and values.
            return new ObjectToolTipInfo() { ToolTipText = GetToolTipInfoObjectText() };
        }

        #endregion

        #region IDataProvider Members

        public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
        {
            return base.GetDataFromObject(deepCopyDataObjects);
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            Filled2DProperties props2D = Props2D;

            if (props2D != null)
            {
                // Width, height and angle are written into Props2D before the base handling of the
                // applied data runs.
                props2D.Width = Width;
                props2D.Height = Height;
                props2D.Angle = Angle;
            }
            base.OnAppliedData(eventArgs);
        }

        protected override void OnApplyingData(ApplyingDataCancelEventArgs cancelEventArgs)
        {
            base.OnApplyingData(cancelEventArgs);
        }

        #endregion

        #region IResizeableObject

        public bool CanDoModification(ResizeModifications modification)
        {
            // Every resize modification is accepted.
            return true;
        }

        #endregion

        #region Getters and Setters

        public double[] GetHeatFlows()
        {
            // One value per segment, so a polygon with fewer than two points gives null. Four
            // points with two stored values give three entries: q0, q1 and 0.
            int count = poly.Points.Count - 1;

            if (count < 1)
            {
                return null;
            }

            double[] heatFlowsArray = new double[count];

            for (int i = 1; i < poly.Points.Count; i++)
            {
                int point1Index = i - 1;

                if (point1Index < heatflowList.Count)
                {
                    heatFlowsArray[point1Index] = heatflowList[point1Index];
                }
                else
                {
                    heatFlowsArray[point1Index] = 0;
                }
            }

            return heatFlowsArray;
        }

        public string[] GetLetterings()
        {
            // As with heat flows, there is one entry per segment, and null is returned below two
            // points.
            int count = poly.Points.Count - 1;

            if (count < 1)
            {
                return null;
            }

            string[] strArray = new string[count];

            for (int i = 1; i < poly.Points.Count; i++)
            {
                int point1Index = i - 1;

                // A lettering entry is returned only if the lettering list covers that index.
                // Otherwise the entry is empty text.
                if (letteringList != null && letteringList.Count > point1Index)
                {
                    strArray[point1Index] = letteringList[point1Index];
                }
                else
                {
                    strArray[point1Index] = "";
                }
            }

            return strArray;
        }

        #endregion

        #region IResizeableObject Members

        public CyMath.IGeo3D ResizeData
        {
            // The base polygon is given to the resize tool as its geometry.
            get { return base.Polygon; }
        }

        public CyMath.Plane ResizePlane
        {
            // Resizing works in a plane with normal +Z through the origin of the element's
            // transformation.
            get { return new Plane(Vector3.unitZ, transformation.Matrix.Origin); }
        }

        /// <summary>
        /// Resizes the PolyData by an own polytransformation.
        /// Has to be applied separately to undo/redo.
        /// </summary>
        /// <param name="resizeData"></param>
        /// <param name="createUndoEntry"></param>
        public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
        {
            // After the base resize, the new geometry's values are copied into poly only when it
            // is a Poly3; any exception is logged with its stack trace and not rethrown.
            base.Resize(resizeData, createUndoEntry);

            try
            {
                Poly3 newPoly = resizeData.newGeo as Poly3;

                if (newPoly == null)
                {
                    return;
                }

                poly.CopyValuesFrom(newPoly);
            }

            catch (Exception exc)
            {
                 Logging.Log(null, exc.StackTrace, LoggingType.Error);
            }
        }

        #endregion

        #region ISerializable Members

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // The keys must match those read by the loading constructor.
            info.AddValue("letteringList", letteringList);
            info.AddValue("heatflowList", heatflowList);
        }

        #endregion

        #region IPsiThermElement Members

        public bool IsPartOfPsiTherm
        {
            get
            {
                return true;
            }
        }

        public bool NewCalculationIsNecessary
        {
            get
            {
                try
                {
                    // Any exception, such as BoundProps being null, is treated as needing a new
                    // calculation.
                    return BoundProps.NewCalculationIsNecessary;
                }
                catch
                {
                    return true;
                }
            }
        }

        public void InitLettering()
        {
            // One empty label per point is created, one more than the number of segments; the
            // segment loops never read the last one. Heat flows are reset along with the labels.
            letteringList.Clear();
            letteringList = new BaseList<string>();

            for (int i = 0; i < poly.Points.Count; i++)
            {
                letteringList.Add("");
            }

            InitHeatFlows();
        }

        public void InitHeatFlows()
        {
            // Each heat flow is reset to zero, one entry per point.
            heatflowList.Clear();
            heatflowList = new BaseList<double>();

            for (int i = 0; i < poly.Points.Count; i++)
            {
                heatflowList.Add(0);
            }
        }

        #endregion

        #region Helpers

        /// <summary>
        /// Returns true if both points P and Q lie on the segment A/B.
        /// </summary>
        private bool IsSegmentOnSegment(Vector3 A, Vector3 B, Vector3 P, Vector3 Q, double nah)
        {
            // Both given points must lie on segment A to B, as tested by Vector3.OnLineSegment.
            if (Vector3.OnLineSegment(P, A, B))
            {
                if (Vector3.OnLineSegment(Q, A, B))
                {
                    return true;
                }
            }

            return false;
        }

        public void SetLettering(Line2 l2, int secIndex)
        {
            int pointIndex = -1;

            Vector3 p1 = new Vector3(l2.p1);
            Vector3 p2 = new Vector3(l2.p2);

            int i;

            for (i = 1; i < poly.Points.Count; i++)
            {
                // The first polygon segment that holds both ends of l2 is used. If none matches,
                // or the list is too short, nothing changes.
                if (IsSegmentOnSegment(poly.Points[i - 1], poly.Points[i], p1, p2, 0.00001))
                {
                    pointIndex = i - 1;
                    break;
                }
            }

            if (pointIndex >= 0)
            {
                if (pointIndex < letteringList.Count)
                {
                    // secIndex 3 gives the label "Tw-3".
                    letteringList[pointIndex] = "Tw-" + secIndex;
                }
            }
        }

        public void SetLetteringHeatflow(Line2 l2, double heatflow_q)
        {
            int pointIndex = -1;

            Vector3 p1 = new Vector3(l2.p1);
            Vector3 p2 = new Vector3(l2.p2);

            int i;

            for (i = 1; i < poly.Points.Count; i++)
            {
                // This uses the same segment search as SetLettering and stores the value in the
                // heat-flow list when that list covers the index.
                if (IsSegmentOnSegment(poly.Points[i - 1], poly.Points[i], p1, p2, 0.00001))
                {
                    pointIndex = i - 1;
                    break;
                }
            }

            if (pointIndex >= 0)
            {
                if (pointIndex < heatflowList.Count)
                {
                    heatflowList[pointIndex] = heatflow_q;
                }
            }
        }

        #endregion

        [AssignableProperty(typeof(ResourceHelper), "strBoundaryPlural", AssignablePropertyType.Reference)]
        public BoundaryPropertries BoundProps
        {
            get
            {
                // The first BoundaryPropertries in objectProps is returned, or null if there is
                // none. Callers such as the drawing methods read it without checking.
                foreach (Object obj in objectProps)
                {
                    if (obj is BoundaryPropertries)
                    {
                        return obj as BoundaryPropertries;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Whether the detail is calculated with the insulation fine mesh model, under which the
        /// boundary display drops its heat flow (in no file; written from the boundary display
        /// dialog's calls). This version has no such model: false, and so no message to show.
        /// </summary>
        public static bool IsInsulationFineMeshModel(bool showMessage)
        {
            return false;
        }
    }
}
