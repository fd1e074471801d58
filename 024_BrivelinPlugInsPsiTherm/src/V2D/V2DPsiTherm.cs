/*
 * Draws the results of a 2D finite-element heat calculation inside a view and holds the switches
 * that control that drawing. V2DPsiThermProperties is a plain settings holder. V2DPsiTherm keeps
 * references to one settings object and one PlotElementList and reads both on every redraw, so
 * changes made to them show on the next paint. Each draw call builds its own PlotManager, whose
 * world-to-device conversions are routed back through InvokeOnPlotWtoDc to the view map. The
 * object takes no part in snapping or selection, creates no model element, and moves its plot data
 * in place when transformed.
 */
using System;
using System.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;
using Brivelin.CyGUI.Drawing;
using DraraLio.MeFemThermEvents;

namespace Brivelin.PlugIns.PsiTherm.V2D
{
    /// <summary>
    /// Settings read by V2DPsiTherm on each redraw; the flags and numbers are public fields written
    /// directly, while the free-isotherm arrays go through copying setters.
    /// </summary>
    public class V2DPsiThermProperties
    {
        public bool drawFillColor;
        public bool drawIsotherms;
        public bool drawIsoWithColor;
        public bool drawHeatFlowArrows;
        /// <summary>
        /// elementScale becomes the plot manager's element scale factor; fillColorTrans is
        /// multiplied by 255 to give the fill transparency, so 1.0 gives 255.
        /// </summary>
        public double elementScale = 1.0;
        public double fillColorTrans = 1.0;
        public bool drawFEMElements = true;
        public bool drawIsoWithLettering = true;
        public double drawIsoTextHeight = 0.01;
        public bool drawEleNum = true;
        public double drawFreeIsoLineWidth = 0.35;

        /// <summary>
        /// Parallel arrays of free-isotherm slots: index i pairs an on/off switch, a temperature
        /// and a color. Drawing loops over the switch array and indexes the other two with the same
        /// i, so they must be at least as long. Both slots start switched off.
        /// </summary>
        bool[] drawFreeIsoWith = { false, false };
        double[] drawFreeIsoTemp = { 12.6, 0.0 };
        System.Drawing.Color[] drawFreeIsoColor = { Color.Red, Color.Blue }; 

        public V2DPsiThermProperties()
        {
        }

        /// <summary>
        /// The getter returns the stored array itself, so writing an element through it changes the
        /// settings; the setter stores a copy, so the caller's later changes to the passed array
        /// have no effect. The other two arrays behave the same way.
        /// </summary>
        public bool[] DrawFreeIsoWith
        {
            get
            {
                return this.drawFreeIsoWith;
            }
            set
            {
                this.drawFreeIsoWith = (bool[])value.Clone();
            }
        }
        public System.Double[] DrawFreeIsoTemp
        {
            get
            {
                return this.drawFreeIsoTemp;
            }
            set
            {
                this.drawFreeIsoTemp = (double[])value.Clone();
            }
        }
        public System.Drawing.Color[] DrawFreeIsoColor
        {
            get
            {
                return this.drawFreeIsoColor;
            }
            set
            {
                this.drawFreeIsoColor = (Color[])value.Clone();
            }
        }
    }

    [Serializable()]
    public class V2DPsiTherm : V2DObject
    {
        /// <summary>
        /// References, not copies: the settings and plot data are owned by the caller and read on
        /// every draw.
        /// </summary>
        private PlotElementList plotDataRef = null;
        private V2DPsiThermProperties propsRef = null;
        
        // Constructor -----------------------------------------------------------------------------------------------------------------------------------------
        public V2DPsiTherm(PlotElementList plotData, V2DPsiThermProperties props, V2DObjectBehaviorFlags behaviorFlags) : base(behaviorFlags)
        {
            // Übernimm die Referenzen
            this.propsRef = props;
            this.plotDataRef = plotData;
        }
        /// <summary>
        /// Copies and clones share the same plot data and settings, so a Transform on a clone also
        /// moves the original's plot.
        /// </summary>
        public V2DPsiTherm(V2DPsiTherm source) : base(source)
        {
            // Übernimm die Referenzen
            this.propsRef = source.propsRef;
            this.plotDataRef = source.plotDataRef;
        }
        /// <summary>
        /// Neither reference is restored here or written by GetObjectData, so a deserialized
        /// instance holds null plot data and null settings.
        /// </summary>
        protected V2DPsiTherm(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }

        // Members ---------------------------------------------------------------------------------------------------------------------------------------------

        // V2DObject implementation ----------------------------------------------------------------------------------------------------------------------------
        
        /* Gibt die umfassende Boundingbox des Objektes zurück. Wird zum Zoomen in den ganzen Bildschirm benötigt.*/
        public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            // The box spans the plot's minimum corner plus its sizes; for example, minX 0.2 with
            // sizeX 1.5 gives maxX 1.7. Without plot data, a 0.01 square at the origin is returned
            // so that zooming to the full extent still has a box to use.
            if (plotDataRef != null)
            {			 
                double minX = (double)plotDataRef.minX;
                double minY = (double)plotDataRef.minY;
                double maxX = (double)plotDataRef.minX + (double)plotDataRef.sizeX;
                double maxY = (double)plotDataRef.minY + (double)plotDataRef.sizeY;
                BBox2 bBox2 = new BBox2(minX, minY, maxX, maxY);
                return new V2DBoundingBox(bBox2);
            }
            return new V2DBoundingBox(new BBox2(0.0, 0.0, 0.01, 0.01));
        }

        public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            // The drawing rectangle is the same box that GetBoundingBox returns.
            V2DBoundingBox bBox = this.GetBoundingBox( viewMan, viewMap);
            double s = 1.0;
            if (viewMan != null)
            {
                s = viewMan.Scale;
            }
            return bBox;
        }
        // Returns the lines that describe the border of the object.
        // You need only to calculate these lines when the object cannot self-draw itself to a GDI+ graphic because of special needs
        public override Line2List GetLines()
        {
            // Returns an empty list while visible or in selected-only mode, so no border lines are
            // supplied and the object draws itself; otherwise returns null.
            if (this.Visible || this.DrawSelectedOnly)
            {
                Line2List llist = new Line2List(); // empty line list
                return llist;
            }
            else // but when you don’t want your object to draw the borders then return null
            {
                return null;
            }
        }
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            if (viewMan2D == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentNullException("viewMan2D");
            }
            if (viewMan2D.ViewManDoc == null)
            {
                throw new BaseNullReferenceException("viewMan2D.ViewManDoc");
            }
            // No model element is made from the plot; after the argument checks the result is
            // always null.
            return null;
        }
        public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
        {
            if (this.Visible)
            {
                // Drawing happens when the object is visible and either selected-only mode is off,
                // or highlighted-only mode is on with a highlighted owner. The inner check also
                // skips drawing in highlighted-only mode when an owner exists but is not
                // highlighted; with no owner it still draws.
                if(!this.DrawSelectedOnly || (this.DrawHighlightedOnly && this.owner != null && this.owner.IsHighlighted))
                {
                    if (this.DrawHighlightedOnly && this.owner != null && !this.owner.IsHighlighted)
                    {
                        return;
                    }
                    try
                    {
                        // Exceptions raised while plotting are discarded here and do not reach the
                        // caller.
                        this.Draw(viewMap, graphics);
                    }
                    catch
                    {
                    }
                }
            }
        }        
        public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
        {
            if (this.Visible || this.DrawSelectedOnly)
            {
                try
                {
                    //Plot-Manager erzeugen
                    PlotManager plotmanager = new PlotManager(graphics, viewMap);
                    // Converts world to device coordinates through the view map, as in Draw.
                    plotmanager.OnWcToDC += new OnPlotWtoDcEventHandler(InvokeOnPlotWtoDc);

                    Pen selectedBorderPen = new Pen(Application.Settings.Selection.SelectionColor, 1.0f);
                    // With isotherms on, the selection outline follows the isotherm lines in the
                    // selection color; otherwise the border of every FEM element is outlined,
                    // scaled by elementScale.
                    if (this.propsRef.drawIsotherms)
                    {						
                        foreach (PlotIsoThermPoly isoTherm in plotDataRef.IsoThermList)
                        {
                            isoTherm.DrawPoly(plotmanager, plotDataRef, selectedBorderPen.Color, selectedBorderPen.Width);
                        }
                    }
                    else
                    {
                        plotmanager.elementScalFactor = (float)this.propsRef.elementScale;
                        foreach(PlotElementBase item in plotDataRef.EleList)
                        {
                            item.DrawBorder(plotmanager, selectedBorderPen);
                        }                        			            
                    }
                    selectedBorderPen.Dispose();
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// The plot cannot be snapped to or picked; all four queries return false.
        /// </summary>
        public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance)
        {
            return false;
        }
        public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance)
        {
            return false;
        }
        public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance)
        {
            return false;
        }
        public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance)
        {
            return false;
        }

        // Methodes --------------------------------------------------------------------------------------------------------------------------------------------
        public override object Clone()
        {
            return new V2DPsiTherm(this);
        }
        public override void Transform(Matrix4 matrix)
        {
            // Die matrix beschreibt die Lage des View im Dxf World Koordinatensystem:
            // RotA - Der Winkel des Views im Dxf World KS (immer 0 beim Viewer für Drawings)
            // OriginX - X Lage des View im Dxf World KS (immer 0 beim Viewer für Drawings)
            // OriginY - Y Lage des View im Dxf World KS (immer 0 beim Viewer für Drawings)
            // ScaleX - der Skalierungsfaktor des Views (immer 1.0 beim Viewer für Drawings)
            // ScaleY - der Skalierungsfaktor des Views(immer 1.0 beim Viewer für Drawings)

            try
            {
                // Offset
                float x1Off = (float)matrix.Origin.x;
                float y1Off = (float)matrix.Origin.y;

                //Rotation
                Vector3 vecRot = new Vector3(1.0, 0.0, 0.0);
                // The x-axis is transformed by the matrix and normalized, leaving the cosine
                // (spin) and sine of the view rotation. For example, a 90° rotation gives spin 0
                // and sin 1, and normalizing removes any uniform scale.
                vecRot.TransformDirection(matrix);
                double length = vecRot.Normalize();
                float spin = (float)vecRot.x;
                float sin = (float)vecRot.y;

                //Transform
                plotDataRef.Translate2D(x1Off, y1Off, spin, sin);
            }
            catch (System.Exception e)
            {
                // Failures are logged with their stack trace only.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }
        
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
        {
            // Wichtig: die Basisklasse entsprechend belasten
            base.GetObjectData(info, context);
        }

        // private methodes ------------------------------------------------------------------------------------------------------------------------------------
        protected virtual void Draw(ViewMap2D viewMap, Graphics graphics)
        {
            // Layers are painted in a fixed order, each over the previous one: heat fill, FEM
            // element borders, isotherms, free isotherms, then heat-flow arrows.
            PlotManager plotmanager = new PlotManager(graphics, viewMap);                      
            // fillColorTrans 1.0 gives 255, while 0.5 gives 127 because the cast truncates 127.5.
            plotmanager.TransparenceFactor = (int)(propsRef.fillColorTrans * 255);
            plotmanager.OnWcToDC += new OnPlotWtoDcEventHandler(InvokeOnPlotWtoDc);

            if (propsRef.drawFillColor) 
            {
                // The fill is skipped when the plot's temperature range is 0.0001 or less, for
                // example when minT and maxT are both 20.
                if ((float)plotDataRef.maxT - (float)plotDataRef.minT > 0.0001) 
                {
                    foreach ( PlotElementBase ele in plotDataRef.EleList )
                    {
                        ele.FillHeatColor(plotmanager, plotDataRef.fillColorType);
                    }
                }	
            }
            if (this.propsRef.drawFEMElements)
            {
                // FEM borders use a fixed black pen one unit wide, with the configured element
                // scale.
                Pen p = new Pen(Color.Black, 1.0f);                
                plotmanager.elementScalFactor = (float)this.propsRef.elementScale;
                foreach(PlotElementBase item in plotDataRef.EleList)
                {
                    item.DrawBorder(plotmanager, p);
                }
                p.Dispose();
            }
            if (this.propsRef.drawIsotherms)
            {		
                LineProperties lineProp = null;
                Pen p = null;
                // Both branches draw with a black scaled pen of width 0.10; the colored branch
                // passes Color.Empty instead of black to DrawPoly.
                if (this.propsRef.drawIsoWithColor)
                {
                    lineProp = new LineProperties( 0.10f,System.Drawing.Color.Black );
                    p = viewMap.CreateScaledPen(lineProp, graphics);
                    foreach(PlotIsoThermPoly item in plotDataRef.IsoThermList)
                    {
                        item.DrawPoly(plotmanager, plotDataRef, System.Drawing.Color.Empty, p.Width);
                    }
                }
                else
                {
                    lineProp = new LineProperties( 0.10f,System.Drawing.Color.Black );
                    p = viewMap.CreateScaledPen(lineProp, graphics);

                    foreach(PlotIsoThermPoly item in plotDataRef.IsoThermList)
                    {
                        item.DrawPoly(plotmanager, plotDataRef, System.Drawing.Color.Black, p.Width);
                    }
                }
                p.Dispose();
             }
            //Freie Isotherme zeichnen
            for(int i = 0; i < propsRef.DrawFreeIsoWith.Length;i++)
            {
                // For each enabled slot, only the fixed isotherms whose first node lies within
                // 0.0001 of the slot temperature are drawn; for example, slot 12.6 matches a line
                // at 12.60005 but not one at 12.7. Lines with no nodes are skipped.
                if (propsRef.DrawFreeIsoWith[i]==true)
                {
                    float width = (float)propsRef.drawFreeIsoLineWidth;
                    float temp = (float)propsRef.DrawFreeIsoTemp[i];
                    System.Drawing.Color col = propsRef.DrawFreeIsoColor[i];
                    LineProperties lineProp = new LineProperties(width, col);
                    Pen p = viewMap.CreateScaledPen(lineProp, graphics);
                    foreach (PlotIsoThermPoly item in plotDataRef.IsoThermListFix)
                    {
                        if (item.nodes != null)
                        {
                            if(item.nodes.Count > 0)
                            {
                                if(Math.Abs(temp-item.nodes[0].temperature)<0.0001)
                                {
                                    item.DrawPoly(plotmanager, plotDataRef, col, p.Width);
                                }
                            }
                        }
                    }
                    p.Dispose();
                }
            }
            if (this.propsRef.drawHeatFlowArrows)
            {
                // Arrows are drawn only when the plot data is a PlotHeatFlow; any other plot type
                // draws none.
                PlotHeatFlow plotHeatFlow = plotDataRef as PlotHeatFlow;
                if (plotHeatFlow != null)
                {
                    foreach (PlotHeatFlowVector item in plotHeatFlow.FlowVectors)
                    {
                        item.DrawHeatFlow(plotmanager, 1.0f);
                    } 
                }
            }
        }

        /// <summary>
        /// A single buffer shared by every instance; it is overwritten on each conversion and read
        /// straight away.
        /// </summary>
        private static Brivelin.CyMath.Vector2 tempPt = new Brivelin.CyMath.Vector2();
        private void InvokeOnPlotWtoDc(object sender, float x, float y, out System.Drawing.Point outPoint)
        {
            tempPt.x = x;
            tempPt.y = y;
            // The sender must be a ViewMap2D, and the point is mapped by its ViewManCtoDC.
            outPoint = ((ViewMap2D)sender).ViewManCtoDC(tempPt);
        }
    }
}
