/*
 * Draws a vertical colour legend for a temperature plot on the same foil. The legend is a
 * rectangle centred on the element's origin, filled with 50 coloured bands running from the plot's
 * maximum temperature down to its minimum, with temperature labels along its right edge.
 * Insert2DRep is the entry point: it checks that the view-specific setting matches and that the
 * plot's DrawColorBar flag is on, then runs the band pass and then the label pass. Any exception
 * from either pass is logged as a warning rather than passed on. Size comes from the first
 * ColorBar3DProperties in Properties and position from the transformation origin, and GetBoxPoly3
 * combines both into the corner polygon used for toggles and 2D picking.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;
using System.Text;
using Brivelin.CyCore;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

using Brivelin.CyAEC.Elements;
using DraraLio.Fem2DHeat.Plot;

using A = Brivelin.PlugIns.PsiTherm3D;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.ColorBar
{
    [Serializable]
    public class ColorBar3DElement : AECElement, IToggleOffsetProvider, IPsiTherm3DElement, IPsiTherm3DPlotElement
    {
        #region Constructors and initialization
        public ColorBar3DElement(Document doc, ColorBar3DProperties properties)
            : base(doc)
        {
            this.DrawingPriority = 15;
            
            // A clone of the passed properties is stored, not the caller's instance; ColorBarProps
            // later returns the first ColorBar3DProperties in this list.
            Properties.Add(properties.Clone() as ColorBar3DProperties);
        }

        public ColorBar3DElement(ColorBar3DElement source)
            : base(source)
        {
        }

        protected ColorBar3DElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion

        #region Abstract interface implementation

        public override object Clone()
        {
            // Copies through the copy constructor and then gives the copy a fresh objectGuid, so
            // it is a separate object; CloneUndo below skips the guid step.
            ColorBar3DElement objClone = new ColorBar3DElement(this);

            //Assign new guid to clone
            objClone.objectGuid = Guid.NewGuid();

            return objClone;
        }

        #region Toggles support

        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            // Offsets are produced only when the box has exactly four corners; with no properties
            // GetBoxPoly3 returns an empty polygon, no offsets are added, and true is still
            // returned.
            Poly3 boxPoly3 = GetBoxPoly3();
            if (boxPoly3 != null)
            {
                if (boxPoly3.Points.Count == 4)
                {
                    Vector3 p1 = boxPoly3.Points[0];
                    Vector3 p2 = boxPoly3.Points[1];
                    Vector3 p3 = boxPoly3.Points[2];
                    Vector3 p4 = boxPoly3.Points[3];

                    // The midpoint of the diagonal p1–p3 is the box centre, which equals Pos.
                    Vector3 center = (p1 + p3) * 0.5;

                    // Each offset points from a corner to the centre; for Pos (10,5), width 2 and
                    // height 4 the four offsets are (1,-2), (1,2), (-1,2) and (-1,-2).
                    int centerToggleIndex = toggleOffsets.Add((center - p1));
                    int centerToggleIndex2 = toggleOffsets.Add((center - p2));
                    int centerToggleIndex3 = toggleOffsets.Add((center - p3));
                    int centerToggleIndex4 = toggleOffsets.Add((center - p4));
                }
            }

            return true;
        }
        /// <summary>
        /// Retrieves a <see cref="Poly3"/> representing the bounding box of this color bar element.
        /// </summary>
        /// <returns>Bounding box poly 3</returns>        
        public Poly3 GetBoxPoly3()
        {
            Poly3 retVal = new Poly3();

            // Null when Properties holds no ColorBar3DProperties; the result is then an empty
            // polygon.
            ColorBar3DProperties properties = ColorBarProps;

            if (properties != null)
            {
                double w = properties.Width * 0.5;
                double h = properties.Height * 0.5;

                // Corners lie at z = 0 in the order top-left, bottom-left, bottom-right,
                // top-right; for Pos (10,5), width 2 and height 4 they are (9,7), (9,3), (11,3)
                // and (11,7).
                Vector3 p1 = new Vector3(Pos.x - w, Pos.y + h, 0);
                Vector3 p2 = new Vector3(Pos.x - w, Pos.y - h, 0);
                Vector3 p3 = new Vector3(Pos.x + w, Pos.y - h, 0);
                Vector3 p4 = new Vector3(Pos.x + w, Pos.y + h, 0);

                int p1index = retVal.Points.Add(p1);
                int p2index = retVal.Points.Add(p2);
                int p3index = retVal.Points.Add(p3);
                int p4index = retVal.Points.Add(p4);
            }

            return retVal;
        }

        public override void TransformToggleOffset(Vector3 toggleOffset)
        {
            base.TransformToggleOffset(toggleOffset);
        }
        #endregion

        #region High Level operations

        #region IsMutableBy Operations 

        /// <summary>
        /// Returns false as soon as any one of Copied, MovedExport or ScaleChanged is set in
        /// modification, even if other flags are also present.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            // not mutable by copy, export move or scale change
            if (FlagSet.AnyFlagsSet(modification, Modifications.Copied
                                                      | Modifications.MovedExport
                                                      | Modifications.ScaleChanged
                )
               )
            {
                // aec element while copied is too primitive as 
                // representer
                return false;
            }

            return true;
        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);
        }

        #region TransFi support

        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            // After the base move, the x and y parts of the translation are added to Pos; the z
            // part is not applied here.
            base.Move(translation, createUndoEntry);
            Pos.x += translation.x;
            Pos.y += translation.y;
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
        }

        #endregion

        #endregion

        #region View Operations 

        /// <summary>
        /// Band pass: it starts from the top-left corner of the bar and falls back to the
        /// outline-only overload when no plot list or no temperature range is available.
        /// </summary>
        private void YL(ViewMan2D visu)
        {
            ColorBar3DProperties pr = ColorBarProps;

            Vector2 startPoint = new Vector2(Pos.x - pr.Width*0.5, Pos.y + pr.Height*0.5);

            Plot2DElement plel = Plot2DElement.GetPlotData2DFromFoil(Foil);
            if(plel == null && ownPlot == null)
            {
                YL(visu, pr, startPoint);
                return;
            }
            PlotElementList plotPaint = plel.OwnPlot;
            // If the plot element holds no list of its own, it is asked for one built for this
            // view manager.
            if (plotPaint == null && plel != null)
            {
                plotPaint = plel.OwnPlotForViewManager(visu);
            }
            if (plotPaint == null)
            {
                YL(visu, pr, startPoint);
                return;
            }

            double tempStep = Math.Max(0.001, pr.TextStepKelvin);
            double tempDist = plotPaint.maxT - plotPaint.minT;
            // A range below 0.0001 would give bands of almost identical colour, so only the
            // outline is drawn.
            if(Math.Abs(tempDist)<0.0001)
            {
                YL(visu, pr, startPoint);
                return;
            }
            // The bar is always split into 50 equal bands. For example, maxT 40, minT 0 and height
            // 10 give a band height of 0.2 and a temperature step of 0.8.
            long boxCount = 50;
            tempStep = tempDist / boxCount;
            double stepSizeY = pr.Height / boxCount;
            // Each band is coloured at its midpoint temperature, so in the example above the first
            // band uses 39.6 and the last uses 0.4.
            float temp = plotPaint.maxT - (float)(tempStep * 0.5f);
            V2DObjectList parent = new V2DObjectList();
            for (int i = 1; i <= boxCount; i++)
            {
                Poly2 boxPoly = new Poly2();
                // Band i spans from startY − stepSizeY·(i−1) down to startY − stepSizeY·i, so the
                // 50 bands fill the height with no gaps.
                boxPoly.Points.Add(new Vector2(startPoint.x, startPoint.y - stepSizeY * (i - 1)));
                boxPoly.Points.Add(new Vector2(startPoint.x + pr.Width, startPoint.y - stepSizeY * (i - 1)));
                int index3 = boxPoly.Points.Add(new Vector2(startPoint.x + pr.Width, startPoint.y - stepSizeY * i));
                int index4 = boxPoly.Points.Add(new Vector2(startPoint.x, startPoint.y - stepSizeY * i));
                boxPoly.Closed = true;

                Color fillCol = plotPaint.CalcColor(temp);
                temp -= (float)tempStep;

                LineProperties lineProp = new LineProperties();
                // The outline colour is Color.Empty, so only the solid fill of each band is
                // visible.
                lineProp.LineColor = Color.Empty;
                lineProp.LineStyle = LineStyle.Solid;
                lineProp.FillProperties = new FillProperties();
                lineProp.FillProperties.FillColor = fillCol;
                lineProp.FillProperties.FillStyle = FillStyle.Solid;

                V2DPolygon boxPolyV2D = new V2DPolygon(boxPoly, lineProp.FillProperties, lineProp,
                    V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OtherViewsCannotDelete | V2DObjectBehaviorFlags.OtherViewsCannotSelect);
                parent.Add(boxPolyV2D);
            }

            // All bands are inserted as a single list owned by this element; other views cannot
            // delete or select them.
            visu.InsertV2DObjectList(this, parent);
        }

        /// <summary>
        /// Outline-only fallback: a closed rectangle with an empty fill, spanning Width to the
        /// right of start and Height below it.
        /// </summary>
        private void YL(ViewMan2D visu, ColorBar3DProperties props, Vector2 start)
        {
            Poly2 boxPoly = new Poly2();
            int index1 = boxPoly.Points.Add(new Vector2(start.x, start.y));
            int index2 = boxPoly.Points.Add(new Vector2(start.x + props.Width, start.y));
            int index3 = boxPoly.Points.Add(new Vector2(start.x + props.Width, start.y - props.Height));
            int index4 = boxPoly.Points.Add(new Vector2(start.x, start.y - props.Height));
            boxPoly.Closed = true;
            LineProperties boxLP = new LineProperties();
            boxLP.FillProperties = new FillProperties();
            boxLP.FillProperties.FillStyle = FillStyle.Empty;
            V2DPolygon boxPolyV2D = new V2DPolygon(boxPoly, boxLP.FillProperties, boxLP,
                V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OtherViewsCannotDelete | V2DObjectBehaviorFlags.OtherViewsCannotSelect);

            visu.InsertV2DObject(this, boxPolyV2D);
        }

        /// <summary>
        /// Label pass: it needs a plot element on the foil and a PsiDetail3DElement parent found
        /// from it, and returns silently when either is missing.
        /// </summary>
        private void OL(ViewMan2D visu)
        {
            Plot2DElement plel = Plot2DElement.GetPlotData2DFromFoil(Foil);
            if(plel == null && ownPlot == null)
            {
                return;
            }
            PsiDetail3DElement parent = PsiDetail3DElement.GetParentFromPlotElement(plel);
            if(parent == null)
            {
                return;
            }
            PsiDetail3DProperties psiDetailProps = parent.DetailProps;


            
            ColorBar3DProperties pr = ColorBarProps;

            PlotElementList plotPaint = plel.OwnPlot;
            // If the plot element holds no list, the parent detail element is asked for a list for
            // this view manager.
            if (plotPaint == null && parent != null)
            {
                plotPaint = parent.OwnPlotForViewManager(visu);
            }
            if(plotPaint == null)
            {
                return;
            }
            PlotElementList plout = plotPaint;
            // The label spacing in K comes from TextStepKelvin, with a floor of 0.001 so the
            // division below cannot be by zero.
            double tempStep = Math.Max(0.001, pr.TextStepKelvin);
            double tempDist = plout.maxT - plout.minT;
            long heightSteps = (long)(tempDist / tempStep);
            // The label count is clamped to 5–35 and the step is then spread evenly over the
            // range. For example, range 40 with step 5 gives 8 steps of 5; step 0.5 gives 80,
            // clamped to 35 steps of about 1.143; range 10 with step 5 gives 2, raised to 5 steps
            // of 2.
            if (heightSteps > 35) { heightSteps = 35; }
            if (heightSteps < 5) { heightSteps = 5; }
            double tstart = plout.maxT;
            tempStep = tempDist / heightSteps;

            // The format string receives the rounded temperature as {0}.
            string TempString = "{0} K [R]";
            // The value returned here is the temperature one step below the last label.
            double endT = YL(visu, pr, tempStep, heightSteps, tstart, TempString);
        }

        /// <summary>
        /// Writes I + 1 labels, from H at the top edge down by T per label, so the last one falls
        /// on the bottom edge. With a zero range T is 0 and every label shows maxT.
        /// </summary>
        private double YL(ViewMan2D visu, ColorBar3DProperties props, double T, long I, double H,
            string units)
        {
            double stepSizeY = props.Height / I;
            // Labels are anchored at the bar's right edge, starting at its top.
            Vector2 start = new Vector2(Pos.x + 0.5 * props.Width, Pos.y + props.Height * 0.5);
    
            V2DObjectList parent = new V2DObjectList();
            for (int i = 0; i <= I; i++)
            {
                double resY = start.y - stepSizeY * i;

                TextProperties textProperties = new TextProperties(typeof(ColorBar3DElement),0);
                // The temperature is rounded to one decimal and then formatted with the current
                // culture's ToString.
                double tR = Math.Round(H, 1);
                string temp = tR.ToString();
                textProperties.Text = String.Format(units, temp);
                int plus = 1;
                // plus is fixed at 1, so labels are left-aligned and vertically centred, which
                // places them to the right of the bar.
                if (plus != 0)
                {
                    textProperties.TextData.HAlign = HAlignment.Left;
                    textProperties.TextData.VAlign = VAlignment.Middle;
                }
                else
                {
                    textProperties.TextData.HAlign = HAlignment.Right;
                    textProperties.TextData.VAlign = VAlignment.Middle;
                }
                textProperties.TextData.Scaled = true;
                // The label text height is taken from TextHeight in the properties.
                double resX = props.TextHeight;
                double l = resX * 3;
                double h = 0.1 * resX;
                if (plus != 0) { h *= -1; }

                Vector3 textPosition = new Vector3(start.x, resY, 0);
                // The label position is mapped through the view manager's transform before
                // insertion.
                textPosition.Transform(visu.Transform);

                visu.InsertText(this, textPosition, textProperties, resX, l,
                    V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OtherViewsCannotDelete
                    | V2DObjectBehaviorFlags.OtherViewsCannotSelect);

                // Moving down one step for the next label leaves H at maxT − (I+1)·T once the loop
                // ends, and that value is returned.
                H -= T;
            }
            visu.InsertV2DObjectList(this, parent);
            return H;
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                base.Insert2DRep(viewMan);

                // Draws only when the view's preference for view-specific content matches this
                // element's IsViewSpecific setting.
                if (viewMan.PrefersViewSpecific && !IsViewSpecific ||
                    !viewMan.PrefersViewSpecific && IsViewSpecific)
                {
                    return;
                }
                Plot2DElement psielem = Plot2DElement.GetPlotData2DFromFoil(Foil);
                if (psielem == null)
                {
                    return;
                }
                // The plot element's DrawColorBar flag switches the whole legend on or off.
                if (psielem.Plot2DProps.DrawColorBar == false)
                {
                    return;
                }

                // Bands are drawn before labels.
                YL(viewMan);
                OL(viewMan);
            }
            catch(Exception e)
            {
                // Any failure in either drawing pass is logged with its stack trace as a warning,
                // and whatever was inserted before the failure remains.
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        // Hot spots and nearest snapping point calculation 

        /// <summary>
        /// Retrieves the 2D geometry polygon of this element to be used for
        /// 2d default planed view
        /// </summary>
        /// <returns>Bounding box polygon in current viewman</returns>        
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            try
            {
                // The bounding polygon is a closed polygon built from the GetBoxPoly3 corners. A
                // null view manager, or any exception while building it, yields an empty polygon.
                if (viewMan != null)
                {
                    return new Poly2(GetBoxPoly3()) { Closed = true };
                }

                return new Poly2();
            }
            catch
            {
                return new Poly2();
            }
        }
        #endregion

        #region special clone operations

        /// <summary>
        /// Returns a clone of this object being not linked to original
        /// </summary>
        /// <returns>Clone of this element</returns>        
        public override object CloneUndo()
        {
            // Uses the copy constructor only; unlike Clone, it does not assign a new objectGuid.
            ColorBar3DElement retVal = new ColorBar3DElement(this);

            return retVal;
        }
        #endregion

        #region Page dialog support


        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Returns null without setting up any pages when no page dialog is supplied.
            if (args.PageDialog == null)
                return null;
            args.PageDialog.Text = ResourceHelper.GetString("Dialog_Bar_Title");
            IList objectFPs = AddDialogPages(args);


            // Dialog data events fire on a button click or a scroll.
            args.PageDialog.DataEventHandling = PageEventHandlingType.OnButtonClickOrScroll;
            return objectFPs;
        }


        #endregion

        #endregion

        #region Persistance
        /// <summary>
        /// Gets the object data that represents this object for serialization
        /// </summary>
        /// <param name="info">see ISerializable interface</param>
        /// <param name="context">see ISerializable interface</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // ObjectVersion is set to 1 before the base call writes this element's data.
            ObjectVersion = 1;

            base.GetObjectData(info, context);
        }
        #endregion

        #endregion

        #region Operations 

        public bool IsPartOfPsiTherm
        {
            get { return true; }
        }
        public bool IsPlotElement
        {
            get { return true; }
        }



        public override bool SaveToSymbolFile
        {
            get { return false; }
        }
        
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            // After loading, the parent link is reset to the plot element found on the foil, which
            // is null when the foil has none.
            ParentObj = Plot2DElement.GetPlotData2DFromFoil(Foil);

        }
        #endregion

        #region Element Finders

        /// <summary>
        /// Try to find in the list.
        /// </summary>
        /// <param name="list">list.</param>
        /// <returns>the found element or null if not found</returns>
        public static ColorBar3DElement Find(BaseObjectCollList list)
        {
            // A null list gives null; otherwise the first ColorBar3DElement in enumeration order
            // is returned.
            if (list == null)
                return null;

            foreach (BaseObject obj in list)
                if (obj is ColorBar3DElement)
                    return obj as ColorBar3DElement;

            return null;
        }

        /// <summary>
        /// Try to find in the all elements of the foil.
        /// </summary>
        /// <param name="foil">The foil to search in.</param>
        /// <returns>the found element or null if not found</returns>
        public static ColorBar3DElement Find(BFoil foil)
        {
            // A null foil, or any exception while searching it, gives null.
            try
            {
                return Find(foil.BaseObjectList);
            }
            catch { }

            return null;
        }

        #endregion

        #region Element Parts Finders

        public ColorBar3DProperties ColorBarProps
        {
            get
            {
                // Returns the first ColorBar3DProperties in Properties, or null if there is none.
                foreach (object obj in Properties)
                {
                    if (obj is ColorBar3DProperties)
                        return obj as ColorBar3DProperties;
                }

                return null;
            }
        }

        #endregion

        #region IPsiTherm3DElement Members

        private BaseObject parentObj;

        /// <summary>
        /// The getter casts with as, so it yields null for any stored object that is not a
        /// Plot2DElement.
        /// </summary>
        public Plot2DElement ParentObj
        {
            get { return parentObj as Plot2DElement; }
            set { this.parentObj = value; }
        }

        private PlotElementList ownPlot;
        /// <summary>
        /// The drawing methods read this field only in their early-exit checks; the band colours
        /// come from the plot element's list.
        /// </summary>
        public PlotElementList OwnPlot
        {
            get { return ownPlot; }
            set { ownPlot = value; }
        }
        #endregion

        #region Geometric Operations

        public Vector3 Position
        {
            // Position and Pos both read the origin of the transformation matrix, which is the
            // centre of the bar.
            get { return transformation.Matrix.Origin; }
        }

        Vector3 Pos
        {
            get { return transformation.Matrix.Origin; }
        }

        #endregion
    }
}
