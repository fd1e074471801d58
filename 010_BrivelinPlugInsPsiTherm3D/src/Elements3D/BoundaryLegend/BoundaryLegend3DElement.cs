/*
 * Draws a table in a 2D plot that lists the boundary conditions of the active 3D detail's results,
 * one row per boundary with a colour swatch and its values. Insert2DRep calls AddBoundaryLegend,
 * which draws the column headings with DrawColumnHeadLine and passes the returned column anchors
 * to DrawRows. The table's box is centred on the transformation origin and sized by OverallWidth
 * and the properties' Height. GetBoxPoly3 reuses that box for the outline and the grip offsets.
 * Every method reads its layout from the one BoundaryLegend3DProperties entry kept in Properties.
 * RefreshBoundaryLegend3DElements re-parents legends to the list's plot element and rebuilds their
 * view representations.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.BoundaryLegend
{
    using System;
    using System.Collections.Generic;
    using System.Collections;
    using Brivelin.CyAEC.Elements;
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Text;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CyMath.Collections;
    using Brivelin.PrilaZo;
    using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
    using Brivelin.PlugIns.PsiTherm3D.Printout;
    using Brivelin.PlugIns.PsiTherm3D.Utils;
    using System.Drawing;
    using System.Runtime.Serialization;
    using static Brivelin.PlugIns.PsiTherm3D.PsiTherm3D;
    using ResourceHelper = Brivelin.PlugIns.PsiTherm3D.ResourceHelper;

    [Serializable()]
    public class BoundaryLegend3DElement : AECElement, IToggleOffsetProvider, IPsiTherm3DElement, IPsiTherm3DPlotElement
    {
        /// <summary>
        /// Adds the result of Clone() on the given properties, not the caller's instance.
        /// BoundaryLegendProps later finds this entry as the first properties entry of its type.
        /// </summary>
        public BoundaryLegend3DElement(Document doc, BoundaryLegend3DProperties properties)
          : base(doc)
        {
            DrawingPriority = 15;
            int i = Properties.Add(((CyDialogData)properties).Clone() as BoundaryLegend3DProperties);
        }

        public BoundaryLegend3DElement(BoundaryLegend3DElement source)
          : base(source)
        {
        }

        protected BoundaryLegend3DElement(SerializationInfo info, StreamingContext context)
          : base(info, context)
        {
        }

        /// <summary>
        /// Public read access to the transformation origin, which is the centre of the legend box.
        /// </summary>
        public Vector3 Position
        {
            get
            {
                return transformation.Matrix.Origin;
            }
        }

        /// <summary>
        /// Same origin as Position, used inside this class for all layout arithmetic.
        /// </summary>
        private Vector3 Pos
        {
            get
            {
                return transformation.Matrix.Origin;
            }
        }

        /// <summary>
        /// Assigns a fresh objectGuid so the copy counts as a separate object. CloneUndo below does
        /// not assign one.
        /// </summary>
        public override object Clone()
        {
            return new BoundaryLegend3DElement(this)
            {
                objectGuid = Guid.NewGuid()
            };
        }

        /// <summary>
        /// Adds one offset per box corner, each from the box centre to that corner. The centre is
        /// the midpoint of the diagonal corners 0 and 2. For a 10 by 4 box at the origin, the
        /// corners are (-5,2), (-5,-2), (5,-2) and (5,2), so the offsets are (5,-2), (5,2), (-5,2)
        /// and (-5,-2). When there are no properties the box is empty, so nothing is added, but the
        /// method still returns true.
        /// </summary>
        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            Poly3 poly3 = GetBoxPoly3();
            if (poly3 != null)
            {
                if (poly3.Points.Count == 4)
                {
                    Vector3 point1 = poly3.Points[0];
                    Vector3 point2 = poly3.Points[1];
                    Vector3 point3 = poly3.Points[2];
                    Vector3 point4 = poly3.Points[3];
                    Vector3 vector3 = 0.5 * (point1 + point3);
                    int index1 = toggleOffsets.Add(vector3 - point1);
                    int index2 = toggleOffsets.Add(vector3 - point2);
                    int index3 = toggleOffsets.Add(vector3 - point3);
                    int index4 = toggleOffsets.Add(vector3 - point4);
                }
            }
            return true;
        }

        /// <summary>
        /// Builds the four corners in the order top-left, bottom-left, bottom-right, top-right, all
        /// at z = 0 whatever the origin's z. The width is OverallWidth and the height is the
        /// properties' Height, each halved around the origin. If there is no properties entry, the
        /// polygon is returned with no points.
        /// </summary>
        public Poly3 GetBoxPoly3()
        {
            Poly3 poly3 = new Poly3();
            BoundaryLegend3DProperties legendProps = BoundaryLegendProps;
            if (legendProps != null)
            {
                double num1 = OverallWidth() * 0.5;
                double num2 = legendProps.Height * 0.5;
                Vector3 point3D1 = new Vector3(Pos.x - num1, Pos.y + num2, 0.0);
                Vector3 point3D2 = new Vector3(Pos.x - num1, Pos.y - num2, 0.0);
                Vector3 point3D3 = new Vector3(Pos.x + num1, Pos.y - num2, 0.0);
                Vector3 point3D4 = new Vector3(Pos.x + num1, Pos.y + num2, 0.0);
                int i1 = poly3.Points.Add(point3D1);
                int i2 = poly3.Points.Add(point3D2);
                int i3 = poly3.Points.Add(point3D3);
                int i4 = poly3.Points.Add(point3D4);
            }
            return poly3;
        }

        public override void TransformToggleOffset(Vector3 toggleOffset)
        {
            base.TransformToggleOffset(toggleOffset);
        }

        /// <summary>
        /// Refuses cut, delete and transform and allows every other modification. This matches
        /// Transform below, which does nothing.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.Cut | Modifications.Delete | Modifications.Transform))
                return false;
            return true;
        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
            Pos.x += translation.x;
            Pos.y += translation.y;
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
        }

        /// <summary>
        /// Copies through the copy constructor without assigning a new objectGuid, unlike Clone.
        /// </summary>
        public override object CloneUndo()
        {
            return new BoundaryLegend3DElement(this);
        }

        /// <summary>
        /// Returns null when there is no page dialog. Otherwise it sets the dialog title, adds this
        /// element's pages and makes the dialog raise Changing and MouseDown data events.
        /// </summary>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            if (args.PageDialog == null)
                return null;
            args.PageDialog.Text = ResourceHelper.GetString(A.CLL.L(6719));
            IList list = (IList)this.AddDialogPages(args);
            args.PageDialog.DataEventHandling = PageEventHandlingType.Changing | PageEventHandlingType.MouseDown;
            return list;
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Sets the version before the base call so that the base serialization records version
            // 1.
            this.ObjectVersion = 1;
            base.GetObjectData(info, context);
        }

        public bool IsPartOfPsiTherm
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Constant false: the legend itself never asks for a new calculation.
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get
            {
                return false;
            }
        }

        public bool IsPlotElement
        {
            get
            {
                return true;
            }
        }

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
        }

        /// <summary>
        /// Draws only when the view manager's preference for view-specific content equals this
        /// element's IsViewSpecific; when the two differ, the base representation is the only one
        /// inserted. Exceptions are logged with their stack trace and not rethrown.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                base.Insert2DRep(viewMan);
                if ((viewMan.PrefersViewSpecific && !IsViewSpecific) || (!viewMan.PrefersViewSpecific && IsViewSpecific))
                    return;
                this.AddBoundaryLegend(viewMan);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Left empty, so the legend has no 3D representation.
        /// </summary>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        /// <summary>
        /// Returns the legend box as a closed 2D polygon. It returns an empty polygon when viewMan
        /// is null or when building the box throws.
        /// </summary>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            try
            {
                if (viewMan != null)
                    return new Poly2(this.GetBoxPoly3())
                    {
                        Closed = true
                    };
                return new Poly2();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return new Poly2();
            }
        }

        /// <summary>
        /// The two TextSize widths leave room for the colour swatch and the gap before the first
        /// column; the column widths are then added on. Example: TextSize 2, NumberWidth 5,
        /// BoundaryNameWidth 20 and 8 for each of the four value columns give 4 + 57 = 61. The
        /// properties entry must be present.
        /// </summary>
        public double OverallWidth()
        {
            BoundaryLegend3DProperties legendProps = this.BoundaryLegendProps;
            return legendProps.TextSize * 2.0 + legendProps.NumberWidth + legendProps.BoundaryNameWidth + legendProps.HeatFlowWidth + legendProps.TemperatureWidth + legendProps.HeatResistanceWidth + legendProps.AreaWidth;
        }

        /// <summary>
        /// Returns the first BoundaryLegend3DElement in the list, or null if the list is null or
        /// holds none. The enumerator is disposed in every case.
        /// </summary>
        public static BoundaryLegend3DElement Find(BaseObjectCollList list)
        {
            if (list == null)
                return null;
            BoundaryLegend3DElement element = null;
            IIBaseObjectEnumerator enumerator = list.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    BaseObject current = (BaseObject)enumerator.Current;
                    element = current as BoundaryLegend3DElement;
                    if (element != null)
                        break;
                }
            }
            finally
            {
                (enumerator as IDisposable)?.Dispose();
            }
            return element;
        }

        /// <summary>
        /// Any exception while reading the foil's object list, such as one from a null foil, is
        /// logged with a message and turned into a null result.
        /// </summary>
        public static BoundaryLegend3DElement Find(BFoil foil)
        {
            try
            {
                return BoundaryLegend3DElement.Find(foil.BaseObjectList);
            }
            catch (Exception ex)
            {
                Logging.Log((object)null, A.CLL.L(51526), ex.StackTrace, LoggingType.Error);
                return (BoundaryLegend3DElement)null;
            }
        }

        /// <summary>
        /// Scans Properties in order and returns the first BoundaryLegend3DProperties, or null if
        /// none exists.
        /// </summary>
        public BoundaryLegend3DProperties BoundaryLegendProps
        {
            get
            {
                IBasePropertiesEnumerator enumerator = Properties.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        BaseProperties current = enumerator.Current;
                        if (current is BoundaryLegend3DProperties)
                            return current as BoundaryLegend3DProperties;
                    }
                }
                finally
                {
                    (enumerator as IDisposable)?.Dispose();
                }
                return (BoundaryLegend3DProperties)null;
            }
        }

        /// <summary>
        /// The rows start one header height below the box's top edge, so the header band sits above
        /// topLeft. Nothing is drawn unless the foil has a plot element whose DrawBoundaryLegend
        /// flag is set. The heading must be drawn first, because its returned x anchors position
        /// every row cell.
        /// </summary>
        private void AddBoundaryLegend(ViewMan2D viewMan)
        {
            try
            {
                BoundaryLegend3DProperties legendProps = this.BoundaryLegendProps;
                double num = this.OverallWidth() * 0.5;
                // With Height 30, ColumnHeaderSize 3 and the origin at y = 0, the top edge is at
                // 15 and topLeft.y is 12.
                Vector2 topLeft = new Vector2(this.Pos.x - num, this.Pos.y + legendProps.Height * 0.5 - legendProps.ColumnHeaderSize);
                Plot2DElement plot2Ds = Plot2DElement.GetPlotData2DFromFoil(this.Foil);
                if (plot2Ds == null || !plot2Ds.Plot2DProps.DrawBoundaryLegend)
                    return;
                double[] xCoordinates = this.DrawColumnHeadLine(viewMan, topLeft);
                this.DrawRows(viewMan, topLeft, xCoordinates);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Chooses the result list by calculation type: psi results for psiValue, f-value results
        /// otherwise. With no results it draws only a placeholder text. With no boundary
        /// definitions it draws no rows, and the heading stays alone.
        /// </summary>
        private void DrawRows(ViewMan2D viewMan, Vector2 topLeft, double[] xCoordinates)
        {
            PsiDetail3DElement detail3Ds = PsiTherm3D.GetActivePsiDetail3DElement();
            if (detail3Ds == null)
                return;
            BoundaryLegend3DProperties legendProps = this.BoundaryLegendProps;
            List<Boundary3DItem> boundary3DitemList = (List<Boundary3DItem>)null;
            if (detail3Ds.DetailProps.CalcType == ePsiTherm3DTypeOfCalculation.psiValue)
            {
                if (detail3Ds.ResultsPsiCalc != null && detail3Ds.ResultsPsiCalc.BoundaryListPsiValues != null)
                    boundary3DitemList = detail3Ds.ResultsPsiCalc.BoundaryListPsiValues;
            }
            else if (detail3Ds.ResultsFValCalc != null && detail3Ds.ResultsFValCalc.BoundaryListFValues != null)
                boundary3DitemList = detail3Ds.ResultsFValCalc.BoundaryListFValues;
            if (boundary3DitemList == null || boundary3DitemList.Count < 1)
            {
                this.DrawFreeBoundaryLegend(viewMan, topLeft, legendProps);
            }
            else
            {
                List<BoundaryTypesTemp> boundaryDefinitions = detail3Ds.GetBoundaryDefinitions();
                if (boundaryDefinitions == null || boundaryDefinitions.Count < 1)
                    return;
                // Entries from all boundary elements are pooled so a row can be matched to its
                // boundary by its section number (the entry's id), whichever element holds it.
                List<Boundary4108Entry> boundaryEntryList = new List<Boundary4108Entry>();
                foreach (BoundaryTypesTemp boundaryDefinition in boundaryDefinitions)
                    boundaryEntryList.AddRange(boundaryDefinition.WL());
                V2DObjectList polygons = new V2DObjectList();
                // The gap between rows is a fifth of the text size. The first row's top lies one
                // gap below topLeft.
                double num1 = legendProps.TextSize * 0.2;
                double num2 = topLeft.y - num1;
                string string1 = A.CLL.L(48530);
                // A result item is shown only if some boundary entry carries its section number; items
                // without one are skipped and leave no empty row, since the y position advances
                // only for drawn rows. With duplicate indices the first entry found wins.
                for (int index = 0; index < boundary3DitemList.Count; ++index)
                {
                    // Reset for each result item, so a match found for an earlier item cannot
                    // carry over.
                    Boundary4108Entry boundarys = (Boundary4108Entry)null;
                    Boundary3DItem boundary3Ditem = (Boundary3DItem)null;
                    foreach (Boundary4108Entry boundaryEntry in boundaryEntryList)
                    {
                        if (boundaryEntry.id == boundary3DitemList[index].Number)
                        {
                            boundary3Ditem = boundary3DitemList[index];
                            boundarys = boundaryEntry;
                            break;
                        }
                    }
                    if (boundarys != null && boundary3Ditem != null)
                    {
                        // The text baseline point sits half a text height below the row top, so
                        // the text is centred beside the swatch.
                        double num3 = num2 - legendProps.TextSize * 0.5;
                        // The swatch is a square with the side TextSize at the box's left edge,
                        // filled with the boundary entry's colour and drawn with no outline.
                        Vector2 vector2_1 = new Vector2(topLeft.x, num2);
                        Vector2 vector2_2 = new Vector2(topLeft.x + legendProps.TextSize, num2);
                        Vector2 vector2_3 = new Vector2(topLeft.x + legendProps.TextSize, num2 - legendProps.TextSize);
                        Vector2 vector2_4 = new Vector2(topLeft.x, num2 - legendProps.TextSize);
                        Poly2 poly = new Poly2();
                        poly.Points.Add(vector2_1);
                        int i = poly.Points.Add(vector2_2);
                        poly.Points.Add(vector2_3);
                        poly.Points.Add(vector2_4);
                        poly.Closed = true;
                        LineProperties lineProperties = new LineProperties();
                        lineProperties.LineColor = Color.Empty;
                        lineProperties.LineStyle = LineStyle.NoLine;
                        lineProperties.FillProperties = new FillProperties();
                        lineProperties.FillProperties.FillColor = boundarys.color;
                        lineProperties.FillProperties.FillStyle = FillStyle.Solid;
                        // Swatches are collected in polygons and inserted in one call after the
                        // loop, while each text cell is inserted as soon as it is built.
                        V2DPolygon v2Dpolygon = new V2DPolygon(poly, lineProperties.FillProperties, lineProperties, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.CanBeHighlighted | V2DObjectBehaviorFlags.CanBeSelected);
                        int num4 = polygons.Add((V2DObject)v2Dpolygon);
                        // Column index 0 holds the result item's section number, left-aligned at
                        // its column start.
                        TextProperties textProp1 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.TextSize, string.Format(A.CLL.L(51607), boundary3Ditem.Number), HAlignment.Left);
                        PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp1, new Vector3(xCoordinates[0], num3, 0.0), legendProps.TextSize, legendProps.NumberWidth);
                        // The name comes from GetName and is shortened by CutNameAfterHyphon with
                        // a limit of 30.
                        string str = PsiTherm3DUtils.CutNameAfterHyphon(BoundaryLegend3DElement.GetName(boundarys), 30);
                        TextProperties textProp2 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.TextSize, str, HAlignment.Left);
                        PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp2, new Vector3(xCoordinates[1], num3, 0.0), legendProps.TextSize, legendProps.BoundaryNameWidth);
                        // Columns 2 to 5 are right-aligned on the anchors returned by
                        // DrawColumnHeadLine, and all of them use the same format string.
                        TextProperties textProp3 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.TextSize, string.Format(string1, (object)boundarys.psiTemp), HAlignment.Right);
                        PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp3, new Vector3(xCoordinates[2], num3, 0.0), legendProps.TextSize, legendProps.TemperatureWidth);
                        // The surface resistance shown follows the same calculation type that
                        // chose the result list.
                        double num5 = detail3Ds.DetailProps.CalcType == ePsiTherm3DTypeOfCalculation.psiValue ? boundarys.psiRs : boundarys.fRs;
                        TextProperties textProp4 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.TextSize, string.Format(string1, (object)num5), HAlignment.Right);
                        PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp4, new Vector3(xCoordinates[3], num3, 0.0), legendProps.TextSize, legendProps.HeatResistanceWidth);
                        TextProperties textProp5 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.TextSize, string.Format(string1, (object)boundary3Ditem.Area), HAlignment.Right);
                        PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp5, new Vector3(xCoordinates[4], num3, 0.0), legendProps.TextSize, legendProps.AreaWidth);
                        TextProperties textProp6 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.TextSize, string.Format(string1, (object)boundary3Ditem.HeatFlow_q), HAlignment.Right);
                        PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp6, new Vector3(xCoordinates[5], num3, 0.0), legendProps.TextSize, legendProps.HeatFlowWidth);
                        // Advances by one text height plus the gap. With TextSize 2, the row tops
                        // fall at topLeft.y minus 0.4, 2.8, 5.2 and so on.
                        num2 -= legendProps.TextSize + num1;
                    }
                }
                // Inserts all collected swatches at once. This also runs when no item matched,
                // with an empty list.
                viewMan.InsertV2DObjectList((BaseObject)this, polygons);
            }
        }

        /// <summary>
        /// Draws one left-aligned text instead of rows, indented by the two-TextSize swatch margin.
        /// Its width is the overall width minus that margin. It sits half a header height plus a
        /// row gap below topLeft.
        /// </summary>
        private void DrawFreeBoundaryLegend(ViewMan2D viewMan, Vector2 topLeft, BoundaryLegend3DProperties properties)
        {
            TextProperties textProperties = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(properties.TextSize, ResourceHelper.GetString(A.CLL.L(24624)), HAlignment.Left);
            double x = topLeft.x + properties.TextSize * 2.0;
            double num = topLeft.y - properties.ColumnHeaderSize * 0.5 - properties.TextSize * 0.2;
            PsiTherm3DUtils.InsertTextObj(this, viewMan, textProperties, new Vector3(x, num, 0.0), properties.TextSize, this.OverallWidth() - 2.0 * properties.TextSize);
        }

        /// <summary>
        /// Draws the six headings in the middle of the header band and returns their x anchors.
        /// Anchors 0 and 1 are the left edges of the number and name columns. Anchors 2 to 5 are
        /// the right edges of the temperature, resistance, area and heat-flow columns, because
        /// those headings and cells are right-aligned. Example with topLeft.x = 0, TextSize 2,
        /// NumberWidth 5, BoundaryNameWidth 20 and all other widths 8: 4, 9, 37, 45, 53, 61. The
        /// last anchor, 61, equals OverallWidth, which is the box's right edge.
        /// </summary>
        private double[] DrawColumnHeadLine(ViewMan2D viewMan, Vector2 topLeft)
        {
            double[] numArray = new double[6];
            BoundaryLegend3DProperties legendProps = this.BoundaryLegendProps;
            // topLeft.y is one header height below the top edge, so adding half a header height
            // puts the headings in the middle of the header band.
            Vector2 vector2 = new Vector2(topLeft.x + (legendProps.TextSize + legendProps.TextSize), topLeft.y + legendProps.ColumnHeaderSize * 0.5);
            double left = vector2.x;
            double y = vector2.y;
            numArray[0] = left;
            TextProperties textProp1 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(20014)), HAlignment.Left);
            PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp1, new Vector3(left, y, 0.0), legendProps.ColumnHeaderSize, legendProps.NumberWidth);
            double x1 = left + legendProps.NumberWidth;
            TextProperties textProp2 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(20180)), HAlignment.Left);
            numArray[1] = x1;
            PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp2, new Vector3(x1, y, 0.0), legendProps.ColumnHeaderSize, legendProps.BoundaryNameWidth);
            // Computed from the first column's left edge through the temperature width, which
            // gives the temperature column's right edge instead of its left edge.
            double x2 = vector2.x + legendProps.BoundaryNameWidth + legendProps.NumberWidth + legendProps.TemperatureWidth;
            TextProperties textProp3 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(19855)), HAlignment.Right);
            numArray[2] = x2;
            PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp3, new Vector3(x2, y, 0.0), legendProps.ColumnHeaderSize, legendProps.TemperatureWidth);
            double x3 = x2 + legendProps.HeatResistanceWidth;
            TextProperties textProp4 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(19937)), HAlignment.Right);
            numArray[3] = x3;
            PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp4, new Vector3(x3, y, 0.0), legendProps.ColumnHeaderSize, legendProps.HeatResistanceWidth);
            double x4 = x3 + legendProps.AreaWidth;
            TextProperties textProp5 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(19812)), HAlignment.Right);
            numArray[4] = x4;
            PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp5, new Vector3(x4, y, 0.0), legendProps.ColumnHeaderSize, legendProps.AreaWidth);
            double x5 = x4 + legendProps.HeatFlowWidth;
            TextProperties textProp6 = PsiTherm3DUtils.CreateTextProperty<BoundaryLegend3DElement>(legendProps.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(19900)), HAlignment.Right);
            numArray[5] = x5;
            PsiTherm3DUtils.InsertTextObj(this, viewMan, textProp6, new Vector3(x5, y, 0.0), legendProps.ColumnHeaderSize, legendProps.HeatFlowWidth);
            return numArray;
        }

        /// <summary>
        /// Free, inlet and outlet boundaries show name2. Every other type shows name.
        /// </summary>
        private static string GetName(Boundary4108Entry boundary)
        {
            string str = string.Empty;
            switch (boundary.type)
            {
                case BoundaryType.free:
                case BoundaryType.inlet:
                case BoundaryType.outlet:
                    str = boundary.name2;
                    break;
                default:
                    str = boundary.name;
                    break;
            }
            return str;
        }

        /// <summary>
        /// Turns off the Plot2D and View2D view managers while working. The flag records whether
        /// this call turned them off, so the finally block turns them back on only in that case,
        /// even after an error. Without a plot element in the list, nothing is changed.
        /// </summary>
        public static void RefreshBoundaryLegend3DElements(Document doc, BaseObjectCollList objList)
        {
            bool flag = false;
            try
            {
                flag = doc.DisableAllViewMans(ViewManEnableToggleFlags.Plot2D | ViewManEnableToggleFlags.View2D);
                Plot2DElement asPlot2D = Plot2DElement.GetPlotData2DFromList(objList);
                if (asPlot2D != null)
                {
                    IIBaseObjectEnumerator enumerator = objList.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            BaseObject current = (BaseObject)enumerator.Current;
                            if (current is BoundaryLegend3DElement)
                            {
                                BoundaryLegend3DElement boundaryLegendElement = current as BoundaryLegend3DElement;
                                // Every legend in the list is attached to the list's plot element.
                                // It is then removed from the view managers and inserted again, so
                                // that its representation is rebuilt against that parent.
                                boundaryLegendElement.Parent = (IAECElement)asPlot2D;
                                doc.ViewManRemove((BaseObject)boundaryLegendElement, false);
                                doc.ViewManInsert((BaseObject)boundaryLegendElement, false);
                            }
                        }
                    }
                    finally
                    {
                        (enumerator as IDisposable)?.Dispose();
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged with their stack trace and not rethrown. The view managers are
                // still turned back on in the finally block.
                Logging.Log((object)null, ex.StackTrace, LoggingType.Error);
            }
            finally
            {
                if (flag)
                    doc.EnableAllViewMans(true);
            }
        }
    }
}
