/*
 * Draws a table legend for a thermal detail, made of a header row of column titles and, below it,
 * rows for the heat flows of each boundary found for the parent detail. Each row shows a colour
 * patch, a lettering value, the boundary name, the heat flow, the temperature and the psi or f
 * resistance. The legend is a rectangle centred on the element's position. Its width is the sum of
 * the column widths plus two text sizes for the patch column, and its height comes from the legend
 * properties; GetBoxPoly3 supplies this rectangle for grip offsets and the 2D outline. Drawing
 * goes from the public Insert2DRep to Insert2DRepCorners, which finds the parent detail through
 * the foil, lays out the headers and hands their column positions to the row drawing. All sizes
 * and widths come from the first BoundaryLegendProperties in the element's property list.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;


using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;


using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;


using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;

using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend;
using Brivelin.PlugIns.PsiTherm.Utils;

namespace Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend
{
    /// <summary>
    /// Legend element for a PsiTherm detail. IsMutableBy refuses removal, moving and rotating, and
    /// Transform ignores its matrix, so the legend keeps the position it was created at.
    /// </summary>
    [Serializable]
    public class BoundaryLegendElement : AECElement, IToggleOffsetProvider , IPsiThermElement
    {
        /// <summary>
        /// Stored as a BaseObject but exposed through ParentObj as a PsiDetailElement; it is looked
        /// up again from the foil in OnReconstructReferences.
        /// </summary>
        private BaseObject parentObj;

        public BoundaryLegendElement(Document doc, BoundaryLegendProperties properties)
            : base(doc)
        {
            DrawingPriority = DrawingPriorities.Lettering;

            // A clone of the passed properties is added rather than the caller's instance itself;
            // BoundaryLegendProps later finds it again by type. The returned index is not used.
            int i = Properties.Add((properties.Clone() as BoundaryLegendProperties));

        }

        public BoundaryLegendElement(BoundaryLegendElement source) : base(source)
        {
        }

        protected BoundaryLegendElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
         
        }

        #region public methods and properties

        /// <summary>
        /// The getter yields null whenever the stored parent is not a PsiDetailElement.
        /// </summary>
        public  PsiDetailElement ParentObj
        {
            get
            {
                return parentObj as PsiDetailElement;
            }

            set
            {
                parentObj = value;
            }
        }

        /// <summary>
        /// The legend centre, taken from the origin of the element's transformation; the private
        /// Pos returns the same value.
        /// </summary>
        public Vector3 Position
        {
            get
            {
                return transformation.Matrix.Origin;
            }
        } 

        #endregion

        #region private methods and properties

        private Vector3 Pos
        {
            get
            {
                return transformation.Matrix.Origin;
            }
        } 
        #endregion

        #region ICloneable Members

        /// <summary>
        /// The copy gets a fresh objectGuid and so counts as a separate object, while CloneUndo
        /// keeps the source's guid.
        /// </summary>
        public override object Clone()
        {
            return new BoundaryLegendElement(this) { objectGuid = System.Guid.NewGuid() };
        }

        #endregion

        #region IToggleOffsetProvider Members

        /// <summary>
        /// Adds one offset per box corner, each pointing from that corner to the box centre. The
        /// centre is the midpoint of p1 and p3, which are opposite corners. Example: corners
        /// (-5,2), (-5,-2), (5,-2), (5,2) give centre (0,0) and offsets (5,-2), (5,2), (-5,2),
        /// (-5,-2). When there are no legend properties the box is empty and nothing is added; true
        /// is returned either way.
        /// </summary>
        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            
            Poly3 poly3D = GetBoxPoly3();
      

            if (poly3D != null)
            {
                if (poly3D.Points.Count == 4)
                {
                    Vector3 p1 = poly3D.Points[0];
                    Vector3 p2 = poly3D.Points[1];
                    Vector3 p3 = poly3D.Points[2];
                    Vector3 p4 = poly3D.Points[3];

                    Vector3 center = 0.5 * (p1 + p3);
                 
                    int idx0 = toggleOffsets.Add(center - p1);
                    int idx1 = toggleOffsets.Add(center - p2);
                    int idx2 = toggleOffsets.Add(center - p3);
                    int idx3 = toggleOffsets.Add(center - p4);

                 
                }
            }
            return true;
        }
        #endregion

        #region public methods
        /// <summary>
        /// Builds the legend rectangle around Pos in the z = 0 plane, with corners ordered
        /// top-left, bottom-left, bottom-right, top-right. Without legend properties the polygon
        /// stays empty. Example: Pos (10,20), Width 53 and Height 30 span x from -16.5 to 36.5 and
        /// y from 5 to 35.
        /// </summary>
        public Poly3 GetBoxPoly3()
        {
            Poly3 poly3D = new Poly3();




            BoundaryLegendProperties legPros = BoundaryLegendProps;
            if (legPros != null)
            {
             
                double halt = Width *0.5;
                double h = legPros.Height * .5;
 
                Vector3 p1 = new Vector3(Pos.x - halt, Pos.y + h, 0);
                Vector3 p2 = new Vector3(Pos.x - halt, Pos.y - h, 0);
                Vector3 p3 = new Vector3(Pos.x + halt, Pos.y - h, 0);
                Vector3 p4 = new Vector3(Pos.x + halt, Pos.y + h, 0);

       
                                
                int idx = poly3D.Points.Add(p1);
                idx = poly3D.Points.Add(p2);
                idx = poly3D.Points.Add(p3);
                idx = poly3D.Points.Add(p4);
            }
            return poly3D;
        }
        #endregion

        #region IToggleOffsetProvider Members

        #region IToggleOffsetProvider Members

        public override void TransformToggleOffset(Vector3 toggleOffset)
        {
            base.TransformToggleOffset(toggleOffset);
        }

        #endregion

        #endregion

        #region IMutable Members



        /// <summary>
        /// Any request that includes removing, moving or any of the three rotations is refused as a
        /// whole, because the flags are tested with AnyFlagsSet; every other modification is
        /// allowed.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.Remove | Modifications.Move
                | Modifications.RotatePlane | Modifications.RotateSection
                | Modifications.RotateUnitPlane))
            {
                return false;
            }

           
            return true;
        }
        #endregion

        #region IModified Members
        /// <summary>
        /// Modification notifications are ignored by this element.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {

        }



        #endregion
        #region ITransformable Members
        #region ITransformable Members


        /// <summary>
        /// The base class moves the element first, then Pos is shifted by the x and y of the
        /// translation; z is not applied here.
        /// </summary>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            
            base.Move(translation, createUndoEntry);
            Pos.x += translation.x;
            Pos.y += translation.y;
            
        }

        /// <summary>
        /// Every matrix is ignored, so scaling, rotating or mirroring leaves the legend unchanged.
        /// </summary>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
         // not allowed
        }

        #endregion

        #endregion



        #region 2D-Viewman

        /// <summary>
        /// ref1 is the legend's left edge at the lower border of the header band, which is the box
        /// top minus ColumnHeaderSize. Headers are drawn above it and data rows below it. Nothing
        /// is drawn when the foil has no PsiDetailElement or that detail has DrawBoundaryLegend
        /// turned off.
        /// </summary>
        private void Insert2DRepCorners(ViewMan2D viewMan)
        {
            BoundaryLegendProperties legPros = BoundaryLegendProps;


            double halt = Width * 0.5;

            Vector2 ref1 = new Vector2(Pos.x - halt, Pos.y + legPros.Height * 0.5 - legPros.ColumnHeaderSize);

            PsiDetailElement parent = PsiDetailElement.Find(Foil);
            if (parent == null || !parent.PsiProps.DrawBoundaryLegend) return;
            


                double[] offset = Insert2DRepHeaderColumns(viewMan, ref1);


                Insert2DRep(parent, viewMan, ref1 , offset);




            
       }
        /// <summary>
        /// Draws one row for each entry in a boundary's heat flow array, top to bottom from
        /// refLegPoint. Boundaries without BoundProps, heat flows or letterings are skipped.
        /// letteringValues is indexed with the heat flow index, so it needs at least as many
        /// entries. Colour patches are collected and inserted together after the loop, while each
        /// text goes in at once through PsiThermUtils.InsertTextObj.
        /// </summary>
        private void Insert2DRep(PsiDetailElement psiDetailEle, ViewMan2D viewMan, Vector2 refLegPoint, double[] offset)
        {
            BoundaryLegendProperties legPros = BoundaryLegendProps;

            List<BoundaryElement> bounds =  ToolBoundaryLegend.FindBoundaryElements(psiDetailEle);

            if (bounds == null)
                return;

            if(bounds.Count <= 0)
                return;


            V2DObjectList v2DObjList = new V2DObjectList();

           
            string formatString = StringsPsiTherm.S29693;
            
            // Each row is TextSize high plus a border of one fifth of TextSize. Example: TextSize
            // 2.5 gives a border of 0.5. The first patch top is then 0.25 below refLegPoint, the
            // first text centre is 1.25 below it, and every row steps down 3.0.
            double border = legPros.TextSize * 0.2;
           
            double topY = refLegPoint.y - (border * 0.5) ;
            double topTextY = refLegPoint.y - (legPros.TextSize * 0.5);


            for (int i = 0; i < bounds.Count; i++)
            {
                BoundaryElement bound = bounds[i];
                if (bound.BoundProps == null)
                    continue;

                string name = PsiThermUtils.CutNameAfterHyphon(GetName(bound),30);
                // Psi calculations show the boundary's psiRs in the resistance column, and every
                // other calculation type shows its fRs.
                double value = psiDetailEle.CalculationType == eCalculationType.psiValue ? bound.BoundProps.Data.psiRs : bound.BoundProps.Data.fRs;

                double[] heatFlows = bound.GetHeatFlows();
            

                string[] letteringValues = bound.GetLetterings();
                


                if (heatFlows == null || letteringValues == null)
                    continue;

                for (int k = 0; k < heatFlows.Length; k++)
                {
                    #region Draw Color Patch

                    // The square patch is TextSize wide at the legend's left edge, inside the
                    // 2·TextSize margin that the header offsets leave free.
                    Vector2 p1 = new Vector2(refLegPoint.x, topY);
                    Vector2 p2 = new Vector2(refLegPoint.x + legPros.TextSize, topY);
                    Vector2 p3 = new Vector2(refLegPoint.x + legPros.TextSize, topY - legPros.TextSize);
                    Vector2 p4 = new Vector2(refLegPoint.x, topY - legPros.TextSize);

                    Poly2 c = new Poly2();

                    int idx1 = c.Points.Add(p1);
                    c.Points.Add(p2);
                    int idx2 = c.Points.Add(p3);
                    int idx3 = c.Points.Add(p4);

                    c.Closed = true;

                    LineProperties b = new LineProperties();

                   
                    b.LineColor = Color.Empty;
                    b.LineStyle = LineStyle.Invisible;
                    b.FillProperties = new FillProperties();
                 
                    if (bound.BoundProps != null)
                        b.FillProperties.FillColor = bound.BoundProps.Data.color;
                  

                    b.FillProperties.FillStyle = FillStyle.Solid;

                    V2DPolygon tile = new V2DPolygon(c, b.FillProperties, b, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Select | V2DObjectBehaviorFlags.Unlimited);
                    v2DObjList.Add(tile);
                    #endregion

                    #region Draw Lettering Value
                    TextProperties textPropertiesVal = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.TextSize, letteringValues[k], HAlignment.Left);
                    PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesVal, new Vector3(offset[0], topTextY, 0), legPros.TextSize, legPros.NumberWidth);

                    #endregion

                    #region Boundary Name
                     TextProperties textPropertiesName = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.TextSize, name, HAlignment.Left);
                    PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesName, new Vector3(offset[1], topTextY, 0), legPros.TextSize, legPros.BoundaryColumnWidth);
                    #endregion

                    #region Heat Flow
                    string strHeatflow = StringsPsiTherm.S12672;
                    // A heat flow of exactly zero shows the placeholder S12672 instead of a
                    // number; NaN also does, because both comparisons are false for it.
                    if (heatFlows[k] > 0 || heatFlows[k] < 0)
                    {
                         strHeatflow =  string.Format(formatString , heatFlows[k]);
                    }
                   
                    TextProperties textPropertiesFx = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.TextSize, strHeatflow, HAlignment.Right);
                    PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesFx, new Vector3(offset[2], topTextY, 0), legPros.TextSize, legPros.HeatFlowWidth);
                    #endregion

                    #region Temperature
                    // The temperature column always shows fTemp, whatever the calculation type.
                    string strTemp =( bound.BoundProps == null) ? StringsPsiTherm.S12672 :  string.Format(formatString, bound.BoundProps.Data.fTemp);
                    TextProperties textPropertiesTemp = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.TextSize, strTemp, HAlignment.Right);
                    PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesTemp, new Vector3(offset[3], topTextY, 0), legPros.TextSize, legPros.TemperatureWidth);
                    #endregion

                    #region Heat Resistance
                    // The resistance is centred on offset[4], which is the middle of its column.
                    TextProperties textPropertiesHeatResistance = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.TextSize, string.Format(formatString, value), HAlignment.Center);
                    PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesHeatResistance, new Vector3(offset[4], topTextY, 0), legPros.TextSize, legPros.HeatResistanceWidth);
                    #endregion

                    // Moves both the patch top and the text centre down one row; the next heat
                    // flow of this boundary and the next boundary continue from here.
                    topY -= (legPros.TextSize + border);
                    topTextY -= (legPros.TextSize + border);

                }//for heatflows and letteringvalues
              
            }

           
            // Every colour patch of the legend is inserted at once, owned by this element.
            viewMan.InsertV2DObjectList(this, v2DObjList);
            
        }

        /// <summary>
        /// The free, freeFloor and freeCeiling boundary types are labelled with name2, all other
        /// types with name; without BoundProps the name is empty.
        /// </summary>
        private string GetName(BoundaryElement bref)
        {
            
            string name = string.Empty;
            if (bref.BoundProps != null)
            {
                switch (bref.BoundProps.Data.type)
                {
                    case BoundaryType.free:
                    case BoundaryType.freeFloor:
                    case BoundaryType.freeCeiling:
                        name = bref.BoundProps.Data.name2;
                    break;
               
                    default:
                         name = bref.BoundProps.Data.name;
                    break;
                }
            }
            return name;

        }

        /// <summary>
        /// Draws the five column titles above pos and returns their x positions for the data rows.
        /// Example with pos.x 0, TextSize 2, NumberWidth 5, BoundaryColumnWidth 20, HeatFlowWidth
        /// 10, TemperatureWidth 8 and HeatResistanceWidth 6: the offsets are 4, 9, 39, 47 and 50.
        /// </summary>
        private double[] Insert2DRepHeaderColumns(ViewMan2D viewMan, Vector2 pos)
        {

            BoundaryLegendProperties legPros = BoundaryLegendProps;


           double[] offset = new double[5];

            // Titles start 2·TextSize to the right of the left edge, leaving room for the patch
            // column, and are centred vertically in the header band above pos.
            Vector2 refLegPoint = new Vector2(pos.x + (legPros.TextSize + legPros.TextSize), pos.y + (legPros.ColumnHeaderSize * 0.5));

            double offX = refLegPoint.x;
            double offY = refLegPoint.y;
            offset[0] = offX;


            TextProperties textPropertiesNumber = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.ColumnHeaderSize, ResourceHelper.GetString("strNumber"), HAlignment.Left);
            PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesNumber, new Vector3(offX, offY, 0), legPros.ColumnHeaderSize, legPros.NumberWidth);

            offX += legPros.NumberWidth;
            offset[1] = offX; 

            TextProperties textPropertiesName = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.ColumnHeaderSize, ResourceHelper.GetString("strName"), HAlignment.Left);
            PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesName, new Vector3(offX, offY, 0), legPros.ColumnHeaderSize , legPros.BoundaryColumnWidth);

            // The heat flow and temperature offsets are right edges, and the resistance offset is
            // a column centre, matching how those texts are aligned. Heat flow ends after the
            // number, name and heat flow widths, temperature ends TemperatureWidth further on, and
            // resistance sits half its width beyond that.
            offX = refLegPoint.x + legPros.BoundaryColumnWidth + legPros.NumberWidth + legPros.HeatFlowWidth;
            offset[2] = offX;
            TextProperties textPropertiesFx = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.ColumnHeaderSize, ResourceHelper.GetString("strV2DHeatFlow"), HAlignment.Right);
            PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesFx, new Vector3(offX, offY, 0), legPros.ColumnHeaderSize, legPros.HeatFlowWidth);

            offX += legPros.TemperatureWidth;
            offset[3] = offX;
            TextProperties textPropertiesTemp = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.ColumnHeaderSize, ResourceHelper.GetString("strTemperature"), HAlignment.Right);
            PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesTemp, new Vector3(offX, offY, 0), legPros.ColumnHeaderSize, legPros.TemperatureWidth);

            offX += (legPros.HeatResistanceWidth * 0.5);
            offset[4] = offX;
            TextProperties textPropertiesHeatResistance = PsiThermUtils.CreateTextProperty<BoundaryLegendElement>(legPros.ColumnHeaderSize, ResourceHelper.GetString("strR"), HAlignment.Center);
            PsiThermUtils.InsertTextObj(this,viewMan, textPropertiesHeatResistance, new Vector3(offX, offY, 0), legPros.ColumnHeaderSize, legPros.HeatResistanceWidth);



            return offset;
        }

        /// <summary>
        /// 2·TextSize for the patch column plus every column width; the example values above give 4
        /// + 5 + 20 + 10 + 8 + 6 = 53, so the last column ends exactly at the box's right edge.
        /// </summary>
        private double Width
        {
            get
            {
                BoundaryLegendProperties legPros = BoundaryLegendProps;
                double width = legPros.TextSize * 2 + legPros.NumberWidth + legPros.BoundaryColumnWidth + legPros.HeatFlowWidth + legPros.TemperatureWidth + legPros.HeatResistanceWidth;


                return width;
            }
        }
        /// <summary>
        /// Draws only when the element's IsViewSpecific matches the view's PrefersViewSpecific. Any
        /// exception, including one from missing legend properties, is logged with its stack trace
        /// and ends the drawing.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                base.Insert2DRep(viewMan);

                if ((viewMan.PrefersViewSpecific && !this.IsViewSpecific)
                    || (!viewMan.PrefersViewSpecific && this.IsViewSpecific))
                {
                    return;
                }



                Insert2DRepCorners(viewMan);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion

        #region Override Insert3DRep

        /// <summary>
        /// No 3D representation is produced.
        /// </summary>
        public override void Insert3DRep(ViewMan3D viewMan)
        {

        }
        #endregion

        #region Override Get2DPoly
        /// <summary>
        /// Section views get an empty outline, and other views get the legend box as a closed
        /// polygon. An empty polygon is also returned when anything throws.
        /// </summary>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            try
            {
                if (viewMan is ViewManSection)
                {
                    return new Poly2();
                }
                else
                {
                    Poly2 poly = new Poly2(GetBoxPoly3());
                    poly.Closed = true;
                    return poly;
                }


                
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return new Poly2();
            }

        }
        #endregion

        #region IUndoCloneable Members
        /// <summary>
        /// Unlike Clone, this copy keeps the source's objectGuid.
        /// </summary>
        public override object CloneUndo()
        {
           
            return new BoundaryLegendElement(this);
        }
        #endregion

        #region Static Methods
        #region Override PreparePageDialog

        /// <summary>
        /// Returns null without a page dialog. Otherwise it sets the dialog title, adds the pages
        /// and requests data events on showing and applying.
        /// </summary>
        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            if (args.PageDialog == null)
            {
                return null;
            }

            args.PageDialog.Text = ResourceHelper.GetString("strBoundaryLegendDialogText");

            System.Collections.IList list = this.AddDialogPages(args);

            args.PageDialog.DataEventHandling = PageEventHandlingType.Show | PageEventHandlingType.Apply; 

            return list;

        }
        #endregion



        #endregion
        #region Serialization
        #region GetObjectData
        /// <summary>
        /// The data is marked as object version 1 before the base class writes it.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            this.ObjectVersion = 1;
            base.GetObjectData(info, context);
        }
        #endregion

        #endregion

        #region IPsiThermElement Members

        public bool IsPartOfPsiTherm
        {
            get 
            {
                return true;
            }
        }

        /// <summary>
        /// This element never reports that a new calculation is needed.
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get
            {
                return false;
            }
        }


        #endregion




        #region ISerializeReferences Members

        /// <summary>
        /// After loading, the parent is looked up again as the PsiDetailElement of the element's
        /// foil; it becomes null if none is found.
        /// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            this.ParentObj = PsiDetailElement.Find(Foil);
        }

        #endregion


        /// <summary>
        /// Returns the first BoundaryLegendElement in the list, or null for a null list or when
        /// there is none. The enumerator is disposed if it supports IDisposable.
        /// </summary>
        public static BoundaryLegendElement Find(BaseObjectCollList list)
        {
            if (list == null)
            {
                return null;
            }

            BoundaryLegendElement element = null;

            IIBaseObjectEnumerator enu = list.GetEnumerator();
            try
            {
                while (enu.MoveNext())
                {
                    element = enu.Current as BoundaryLegendElement;

                    if (element != null)
                    {
                        break;
                    } 
                }
            }
            finally
            {
                IDisposable disp = enu as IDisposable;
                if (disp != null)
                {
                    disp.Dispose();
                }
            }
            return element;
        }

        /// <summary>
        /// Any exception, including the one a null foil causes, is logged and gives null.
        /// </summary>
        public static BoundaryLegendElement Find(BFoil foil)
        {
            try
            {
                return Find(foil.BaseObjectList);
            }
            catch (Exception ex)
            {
                Logging.Log(null, "BoundaryLegendElement.Find", ex.StackTrace, LoggingType.Error);
                return null;
            }
        }


        /// <summary>
        /// Returns the first entry in Properties that is a BoundaryLegendProperties, or null if
        /// none is present.
        /// </summary>
        public BoundaryLegendProperties BoundaryLegendProps
        {
            get
            {
                foreach (BaseProperties pro in Properties)
                {
                    object o = pro;
                    if (o is BoundaryLegendProperties)
                        return o as BoundaryLegendProperties;
                    
                }
                return null;
            }
        }

    }


}
