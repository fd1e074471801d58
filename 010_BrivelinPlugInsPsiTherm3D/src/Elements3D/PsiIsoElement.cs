using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using DraraLio.Fem2DHeat.Plot;
using Brivelin.PlugIns.PsiTherm3D.V2D;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    /// <summary>
    /// Draws the isotherm lines of the parent plot in 2D views. It can also add rotated temperature
    /// labels, colored where a free isotherm matches. It has no geometry of its own: everything it
    /// draws comes from the parent Plot2DElement.
    /// </summary>
    [Serializable]
    public class PsiIsoElement : AECElement, ICloneable, ISerializable, IPsiTherm3DElement, IPsiTherm3DPlotElement
    {
        //----------------------------------------
        // constructors / destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="T:PsiIsoElement"/> class
        /// </summary>
        /// <param name="doc">The document</param>
        /// <param name="properties">The element properties</param>
        public PsiIsoElement(Document doc, PsiIsoProperties properties) : base(doc)
        {
            // PsiNetElement uses the same drawing priority 9.
            DrawingPriority = 9;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:PsiIsoElement"/> class
        /// </summary>
        /// <param name="source">The source element</param>
        public PsiIsoElement(PsiIsoElement source) : base(source)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:PsiIsoElement"/> class
        /// </summary>
        /// <param name="info">The serialization info</param>
        /// <param name="context">The streaming context</param>
        protected PsiIsoElement(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        /// <summary>
        /// Copies this element
        /// </summary>
        /// <returns>The copied element</returns>
        public override object Clone()
        {
            PsiIsoElement clone = new PsiIsoElement(this);
            // A clone gets a fresh identity, so it is a separate object in the document. CloneUndo
            // keeps the identity instead.
            clone.objectGuid = Guid.NewGuid();
            return clone;
        }

        /// <summary>
        /// Specifies whether this element is to be saved to the symbol file
        /// </summary>
        public override bool SaveToSymbolFile
        {
            // Never written to the symbol file.
            get { return false; }
        }

        /// <summary>
        /// Checks if there are any modifications affecting the element
        /// </summary>
        /// <param name="modification">The modification</param>
        /// <returns>True if mutable</returns>
        public override bool IsMutableBy(Modifications modification)
        {
            // Any of these four flags, alone or combined, makes the element immutable. Every other
            // modification is accepted.
            if (FlagSet.AnyFlagsSet
                (modification,
                Modifications.FlipNormal |
                Modifications.FlipQuad |
                Modifications.Repaired |
                Modifications.AddedHole))
                return false;

            return true;
        }

        /// <summary>
        /// Updates the modification information
        /// </summary>
        /// <param name="eventArgs">The event arguments</param>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        /// <summary>
        /// Handles the notification of the specified event arguments
        /// </summary>
        /// <param name="eventArgs">The event arguments</param>
        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);
        }

        //----------------------------------------
        // geometric operations

        /// <summary>
        /// Move the element
        /// </summary>
        /// <param name="translation">The translation vector</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            // Only the undo entry is recorded. Nothing is translated, because the drawing is
            // derived from the parent plot.
            if (createUndoEntry)
            {
                bool hr = Document.DocUndoManager.AddElement(this);
            }
        }

        /// <summary>
        /// Rotate the element
        /// </summary>
        /// <param name="center">The center of the rotation</param>
        /// <param name="axis">The axis of the rotation</param>
        /// <param name="angle">The rotation angle</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Rotate(Vector3 center, Vector3 axis,
            double angle, bool createUndoEntry)
        {
            // add the element to the undo history
            if (createUndoEntry)
            {
                bool hr = Document.DocUndoManager.AddOneEntry
                    (CyCore.UndoRedo.UndoManager.UndoType.MODIFIED,
                    this, ResourceHelper.GetString(IDS.UndoRotateObject));
            }

            // Removing before inserting rebuilds the 2D representation from the current plot
            // state, so the element is not inserted twice.
            Document.ViewManRemove(this, true); //V2D
            Document.ViewManInsert(this, true);
        }

        /// <summary>
        /// Mirrors the element
        /// </summary>
        /// <param name="center">The center of the mirroring</param>
        /// <param name="axis">The axis of the mirroring</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Mirror(Vector3 center, Vector3 axis,
            bool createUndoEntry)
        {
            // add the element to the undo history
            if (createUndoEntry)
            {
                bool hr = Document.DocUndoManager.AddOneEntry
                    (CyCore.UndoRedo.UndoManager.UndoType.MODIFIED,
                    this, ResourceHelper.GetString(IDS.UndoRotateObject));
            }

            Matrix4 mat = new Matrix4();
            mat.InitMirrored(center, axis);

            // The 2D representation is rebuilt the same way as in Rotate.
            Document.ViewManRemove(this, true); //V2D
            Document.ViewManInsert(this, true);
        }

        /// <summary>
        /// Mirror a plane
        /// </summary>
        /// <param name="plane">The plane to be mirrored</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Mirror(Plane plane, bool createUndoEntry)
        {
        }

        /// <summary>
        /// Transform the element
        /// </summary>
        /// <param name="matrix">The transformation matrix</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
        }

        //----------------------------------------
        // representation

        /// <summary>
        /// Inserts the 2D Representation
        /// </summary>
        /// <param name="viewMan">The 2D view manager</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                // The element is drawn only in views whose preference matches its IsViewSpecific
                // flag. Specific elements go to specific views, and general elements to general
                // views.
                if (viewMan.PrefersViewSpecific)
                {
                    if (IsViewSpecific == false)
                        return;
                }
                else
                {
                    if (IsViewSpecific == true)
                        return;
                }

                // Without a Plot2DElement parent there is nothing to draw.
                Plot2DElement pe = Parent as Plot2DElement;
                if (pe == null) return;

                if (!pe.Plot2DProps.DrawIsotherms) return;

                // Coloring and lettering settings come from the detail element above the plot.
                // Without it nothing is drawn.
                PsiDetail3DElement detailElem = PsiDetail3DElement.GetParentFromPlotElement(this);
                if (detailElem == null) return;

                PlotElementList plElem = pe.OwnPlotForViewManager(viewMan);
                if (plElem != null)
                {
                    // Isotherms are computed on the first draw, using the current step distance.
                    // Once the list holds any entry, a changed step distance is not applied here.
                    if (plElem.IsoThermList.Count < 1)
                        plElem.CalcIsoThermes((float)pe.Plot2DProps.DrawIsoStepDistance);

                    // Only isotherms are drawn here: no mesh and no fill. The mesh is drawn by
                    // PsiNetElement.
                    V2DPsiTherm3DProperties prop = new V2DPsiTherm3DProperties();
                    prop.elementScale = 1.0;
                    prop.drawFEMElements = false;
                    prop.drawFillColor = false;
                    prop.fillColorTrans = 1;
                    prop.drawIsotherms = true;
                    prop.drawIsoWithColor = detailElem.DetailProps.DrawIsoColored;
                    prop.drawIsoWithLettering = detailElem.DetailProps.DrawIsoWithLettering;
                    prop.drawIsoTextHeight = detailElem.DetailProps.DrawIsoLetteringHeight;
                    prop.drawFreeIsoLineWidth = detailElem.DetailProps.DrawFreeIsoLineWidth;

                    // These three free isotherm arrays are read index by index in InsertLettering.
                    // Each index pairs an enable flag, a temperature and a color.
                    prop.DrawFreeIsoWith = detailElem.DetailProps.DrawFreeIsoWith;
                    prop.DrawFreeIsoTemp = detailElem.DetailProps.DrawFreeIsoTemp;
                    prop.DrawFreeIsoColor = detailElem.DetailProps.DrawFreeIsoColor;

                    V2DPsiTherm3D v2dEleme = new V2DPsiTherm3D
                        (viewMan, plElem, prop, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.RedrawOnChangingView | V2DObjectBehaviorFlags.RecalcBoundaryOnZoom);
                    viewMan.InsertV2DObject(this, v2dEleme);

                    // Labels are inserted as separate text objects, one per polyline in the
                    // lettering list.
                    if (detailElem.DetailProps.DrawIsoWithLettering)
                    {
                        foreach (PlotIsoThermPoly p in plElem.IsoLetteringList)
                        {
                            InsertLettering(plElem, viewMan, p, detailElem.DetailProps);
                        }
                    }
                }
            }
            catch (Exception err)
            {
                // Any exception ends the remaining inserts and is only logged at silent debug
                // level. Objects inserted before the failure stay in the view.
                Logging.Log(this, err.StackTrace, LoggingType.SILENT_DEBUG);
            }
        }

        /// <summary>
        /// Inserts the temperature lettering of an isotherm
        /// </summary>
        /// <param name="elementList">The plot element list</param>
        /// <param name="viewMan">The 2D view manager</param>
        /// <param name="poly">The isotherm polyline</param>
        /// <param name="props">The detail properties</param>
        private void InsertLettering(PlotElementList elementList,
            ViewMan2D viewMan, PlotIsoThermPoly poly, PsiDetail3DProperties props)
        {
            try
            {
                // Fallback label position: the midpoint between the first and last node.
                HeatNode Node2 = poly.nodes[0].CreateMiddel(poly.nodes[poly.nodes.Count - 1]);


                HeatNode node = null;

                // die erste linie isotherme
                HeatNode p0 = poly.nodes[0];
                HeatNode p1 = poly.nodes[poly.nodes.Count - 1];

                // Builds the chord from the first to the last node, then its perpendicular through
                // the chord midpoint H. Example: p0 (0,0) and p1 (4,0) give n = (1,0), H = (2,0)
                // and Hn = (2,1).
                Line2 l = new Line2(p0.X, p0.Y, p1.X, p1.Y);
                Vector2 n = l.p2 - l.p1;
                double d = n.Normalize();
                var H = (l.p1 + l.p2) / 2.0;
                Vector2 Hn = new Vector2(H.x - n.y, H.y + n.x);

                Color color = Color.Empty;

                // The first enabled free isotherm whose temperature is within 0.0001 of the
                // polyline's temperature sets the color. With no match the color stays Empty and
                // the text keeps its default color.
                for (int i = 0; i < props.DrawFreeIsoTemp.Length; i++)
                {
                    if (props.DrawFreeIsoWith[i])
                    {
                        if (Math.Abs(props.DrawFreeIsoTemp[i] - p0.temperature) < 0.0001)
                        {
                            color = props.DrawFreeIsoColor[i];
                            break;
                        }
                    }
                }


                // Walks the segments in order, looking for where the perpendicular through H
                // crosses the polyline. The first hit within 0.00001 of a segment wins, and takes
                // the z of the first node.
                for (int i = 0; i < poly.nodes.Count - 1; i++)
                {
                    Vector2 p3 = new Vector2(poly.nodes[i].X, poly.nodes[i].Y);
                    Vector2 p4 = new Vector2(poly.nodes[i + 1].X, poly.nodes[i + 1].Y);

                    Vector2 pIntersec = Vector2.InterSectionTwoRays(H, Hn, p3, p4);
                    if (pIntersec != null)
                    {
                        if (Vector2.IsPointOnLine(pIntersec, p3, p4, 0.00001))
                        {
                            node = new HeatNode((float)pIntersec.x, (float)pIntersec.y, p0.Z);
                            break;
                        }
                    }
                }

                // No crossing found: the chord midpoint is used, and it may lie off the curve.
                if (node == null)
                {
                    node = Node2;
                }

                // Any exception in this method drops only this one label.
                InsertLetteringText(elementList, viewMan, poly, props, node, color);

            }
            catch
            {
            }
        }

        /// <summary>
        /// Adds one temperature label at the given node. The label is rotated along the chord
        /// direction after Vector2Sorter.SortPair has ordered it, and centered on the node.
        /// </summary>
        private void InsertLetteringText(PlotElementList elementList,
            ViewMan2D viewMan, PlotIsoThermPoly poly, PsiDetail3DProperties props, HeatNode node,
            Color color)
        {
            TextProperties textProp = new TextProperties(typeof(PsiIsoElement), 0);
            double temperature = node.temperature;

            if (color != Color.Empty)
            {
                textProp.TextData.Color = color;
            }

            // One decimal place, formatted with the current culture. For example, 12.345 becomes
            // "12.3" (or "12,3" with a comma culture).
            double t = Math.Round(temperature, 1);
            string tl = t.ToString();

            textProp.Text = string.Format(ASTR.DegreeValue, tl);
            // berechne den winkel

            HeatNode p0 = poly.nodes[0];
            HeatNode p1 = poly.nodes[poly.nodes.Count - 1];

            Vector2 v1 = new Vector2(p0.X, p0.Y);
            Vector2 v2 = new Vector2(p1.X, p1.Y);
            // w is the unit direction from the first to the last node. la keeps the chord length.
            Vector2 w = v2 - v1;
            double la = w.Normalize();

            Vector2 v11 = new Vector2(node.X, node.Y);
            Vector2 v22 = v11 + w;

            bool b = A.Vector2Sorter.SortPair(ref v11, ref v22);
            Vector2 dir = v22 - v11;

            var v = new Vector3(w);
            var dv = new Vector3(dir);
            double cosWinkel = Vector3.DotProduct(v, dv);

            var bl = Math.Abs(1 + cosWinkel) < 0.0001;

            // The angle in radians comes from the adjusted direction, not the raw chord.
            textProp.Angle = Math.Atan2(dir.y, dir.x);

            textProp.TextData.HAlign = HAlignment.HALIGN_CENTER;
            textProp.TextData.VAlign = VAlignment.VALIGN_MIDDLE;
            textProp.TextData.Scaled = true;

            var textHeight = props.DrawIsoLetteringHeight;
            // The cell width is three times the text height. For example, a height of 0.2 gives a
            // width of 0.6.
            var cellWidth = textHeight * 3;
            var cellDistance = 0.1 * textHeight;
            if (bl)
            {
                cellDistance *= -1.0;
            }

            // The node lies in view coordinates with z = 0. It is converted to world coordinates
            // before insertion.
            var node3d = new Vector3(node.X, node.Y, 0);
            Vector3 insertPoint = viewMan.ViewManCtoWC(node3d);

            viewMan.InsertText(this, insertPoint,
                textProp, textHeight, cellWidth, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.RedrawOnChangingView |
                                             V2DObjectBehaviorFlags.RecalcBoundaryOnZoom);
        }

        /// <summary>
        /// Constructs the solid geometry
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            base.ConstructSolidGeometry();
        }

        /// <summary>
        /// Inserts the 3D Representation
        /// </summary>
        /// <param name="viewMan">The 3D view manager</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        /// <summary>
        /// Returns the Poly2 of the Element
        /// </summary>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // The outline comes from the parent plot. A parent that is not a Plot2DElement is
            // passed on as null.
            return (Parent as Plot2DElement)?.GetPoly2D(viewMan);
        }

        //----------------------------------------
        // event handlers

        /// <summary>
        /// Invoked before the solid of the element is to be reconstructed
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
        }

        /// <summary>
        /// Invoked after a base object has been modified in the document
        /// </summary>
        /// <param name="sender">The document</param>
        /// <param name="eventArgs">The event arguments</param>
        protected override void OnDocumentBaseObjectModified
            (Document sender, BaseObjectEventArgs eventArgs)
        {
            base.OnDocumentBaseObjectModified(sender, eventArgs);
        }

        /// <summary>
        /// Called when this element is to be stored to the undo history
        /// </summary>
        public override object CloneUndo()
        {
            // The undo copy keeps the same identity, so restoring it replaces this element.
            PsiIsoElement undoClone = new PsiIsoElement(this);
            return undoClone;
        }

        /// <summary>
        /// Called when the element is to be added a dialog page in order to 
        /// create dialog pages
        /// </summary>
        /// <param name="args">Additional arguments</param>
        /// <returns>A list containing the pages or null</returns>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Without a page dialog no pages are prepared, and null is returned.
            if (args.PageDialog == null)
                return null;

            args.PageDialog.Text = ResourceHelper.GetString(IDS.UndoRotateObject);

            IList ret = AddDialogPages(args);

            // The dialog reacts to Add and Subtract data events.
            args.PageDialog.DataEventHandling = PageEventHandlingType.Add |
                                                PageEventHandlingType.Subtract;

            return ret;
        }

        /// <summary>
        /// Called when the element is to be serialized
        /// </summary>
        /// <param name="info">The serialization info</param>
        /// <param name="context">The streaming context</param>
        public override void GetObjectData(SerializationInfo info,
            StreamingContext context)
        {
            // Version 1 is stamped before the base data is written.
            ObjectVersion = 1;
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Die Methode liefert weiterhin Infos über die Plotelement-Eigenschaft
        /// für das Objekt. Dies wird benutzt die Elemente aus dem PsiTherm 2D Plot
        /// referenzieren zu können. Es kann somit auf den Moduleigenschaften zugegriffen werden.
        /// </summary>
        /// <returns>bool</returns>
        public bool IsPartOfPsiTherm
        {
            // Always true. It marks this element as part of the PsiTherm plot.
            get { return true; }
        }

        /// <summary>
        /// Always true.
        /// </summary>
        public bool IsPlotElement
        {
            get { return true; }
        }
    }
}
