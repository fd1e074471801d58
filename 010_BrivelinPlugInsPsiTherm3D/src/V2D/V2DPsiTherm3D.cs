/*
 * Draws a precomputed thermal plot held in a PlotElementList inside a 2D view, driven by flags and
 * values of a shared properties object. Draw calls DrawPlot, which layers fill colors, element
 * borders, isotherms and fixed-temperature isotherms in that order; DrawSelected redraws either
 * the isotherms or the element borders in the selection color. Both build a PlotManager and attach
 * TransformWC2DC to its OnWcToDC event to map plot coordinates to device points. The object never
 * snaps or gets selected, contributes no lines, and Transform passes the matrix's translation and
 * rotation on to the plot data.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

using DraraLio.Fem2DHeat.Plot;
using A;


namespace Brivelin.PlugIns.PsiTherm3D.V2D
{
  /// <summary>
  /// A representation of a thermal result plot.
  /// </summary>
  [Serializable()]
  internal class V2DPsiTherm3D: V2DObject
  {

    #region Construction and Disposal

    public V2DPsiTherm3D(ViewMan2D viewMan2D, PlotElementList plotData, V2DPsiTherm3DProperties props, V2DObjectBehaviorFlags behaviorFlags)
      : base(behaviorFlags)
    {
      this.viewMan2DRef = viewMan2D;
      this.propsRef = props;

      this.plotDataRef = plotData;
    }

    /// <summary>
    /// Copy Konstruktor
    /// </summary>
    public V2DPsiTherm3D(V2DPsiTherm3D arg)
      : base(arg)
    {
      this.propsRef = arg.propsRef;

      this.plotDataRef = arg.plotDataRef;
    }

    /// <summary>
    /// Constructor used by serialization.
    /// </summary>
    protected V2DPsiTherm3D(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
    }

    #endregion


    #region Methods for Access and Manipulation

    /// <summary>
    /// One scratch vector shared by every instance, reused by TransformWC2DC instead of allocating
    /// a point per conversion.
    /// </summary>
    static private Vector2 tempPoint = new Vector2();

    public ViewMan2D ViewMan2DRef
    {
      get { return viewMan2DRef; }
    }

    /// <summary>
    /// Computes and retrieves the bounding box.
    /// </summary>
    public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
    {
      // The box comes only from the plot data's origin and size, e.g. minX 2 and sizeX 5 give maxX
      // 7; viewMan and viewMap are not used.
      double minX, minY, maxX, maxY;
      minX = plotDataRef.minX;
      minY = plotDataRef.minY;

      maxX = plotDataRef.minX + plotDataRef.sizeX;
      maxY = plotDataRef.minY + plotDataRef.sizeY;
                
      BBox2 bBox = new BBox2(minX, minY, maxX, maxY);
      return new V2DBoundingBox(bBox);
    }

    public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
    {
      // The drawing rectangle is the bounding box unchanged.
      V2DBoundingBox boundingBox = GetBoundingBox(viewMan, viewMap);
      if (viewMan != null)
      {
        double n = viewMan.Scale;
      }
      return boundingBox;
    }

    /// <summary>
    /// Return an empty list of lines, or null if the object is hidden.
    /// </summary>
    public override Line2List GetLines()
    {
      // A hidden object returns null unless it is drawn only when selected; otherwise an empty
      // list, since the plot supplies no line geometry.
      if (!Visible && !DrawSelectedOnly)
      {
        return null;
      }

      Line2List lines = new Line2List();
      return lines;

    }

    /// <summary>
    /// Converts a V2D Object into a Base Object
    /// </summary>
    public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
    {
      if (viewMan2D == null)
      {
        throw new BaseArgumentNullException(CLL.L(19150));
      }

      if (viewMan2D.ViewManDoc == null)
      {
        throw new BaseNullReferenceException(CLL.L(19169));
      }
      // After both checks it returns null, so no base object is produced for the plot.
      return null;
    }

    public override void Draw(ViewMap2D viewMap, System.Drawing.Graphics graphics, V2DObjectDrawingFlags drawingFlags)
    {
      if (this.Visible)
      {
        // Drawing needs visibility and then either normal mode, or highlight-only mode with a
        // highlighted owner; the inner check also returns in highlight-only mode when a present
        // owner is not highlighted.
        if (!this.DrawSelectedOnly || (this.DrawHighlightedOnly && (this.owner != null && this.owner.IsHighlighted)))
        {
          if (this.DrawHighlightedOnly && this.owner != null && !this.owner.IsHighlighted)
          {
            return;
          }

          try
          {
            // Exceptions from DrawPlot are caught here and do not reach the caller.
            DrawPlot(viewMap, graphics);
          }
          catch
          {
          }

          return;
        }
      }
    }

    public override void DrawSelected(ViewMap2D viewMap, System.Drawing.Graphics graphics)
    {
      if (this.Visible || this.DrawSelectedOnly)
      {
        try
        {
          PlotManager plotManager = new PlotManager(graphics, viewMap);
          plotManager.OnWcToDC += new DraraLio.MeFemThermEvents.OnPlotWtoDcEventHandler (TransformWC2DC);
        
          // The selection color at width 1 is used for both branches: isotherm polygons when
          // isotherms are on, otherwise element borders scaled by elementScale.
          Pen sPen = new Pen(Brivelin.CyCore.Application.Settings.Selection.SelectionColor,(float) (1));

          if(propsRef.drawIsotherms)
          {
            foreach (PlotIsoThermPoly poly in (List<PlotIsoThermPoly>)plotDataRef.IsoThermList)
            {
              poly.DrawPoly(plotManager, plotDataRef, sPen.Color, sPen.Width);
            }
          }
          else
          {
            plotManager.elementScalFactor = (float) propsRef.elementScale;
            foreach (PlotElementBase ele in plotDataRef.EleList)
            {
              ele.DrawBorder(plotManager, sPen);
            }
          }
          sPen.Dispose();

        }
        catch
        {
        }        
      }
    }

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

    public override object Clone()
    {
      return (new V2DPsiTherm3D(this));
    }

    public override void Transform(Matrix4 matrix)
    {
      try
      {
        // The translation comes from the matrix origin and the rotation from where the unit x axis
        // lands; normalizing removes any scale, so the origin (10, 5) with no rotation calls
        // Translate2D(10, 5, 1, 0), and a 90 degree turn about z gives sy 0 and cy 1.
        float tlx = (float)(matrix.Origin.x);
        float tly = (float)(matrix.Origin.y);

        Vector3 vx = new Vector3(1, 0, 0);
        vx.TransformDirection(matrix);
        double fc = vx.Normalize();
        float sy = (float) (vx.x);
        float cy = (float) (vx.y);

        plotDataRef.Translate2D(tlx, tly, sy, cy);
      }
      catch(Exception ex)
      {
        // Failures are logged with their stack trace and the plot data is left as it stood.
        CyUtil.Logging.Log(this, ex.StackTrace, CyUtil.LoggingType.Error);
      }
      
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
    }

    #endregion

    # region Drawing Geometry


    protected virtual void DrawPlot(ViewMap2D viewMap, System.Drawing.Graphics graphics)
    {
      PlotManager plotManager = new PlotManager(graphics, viewMap);
      // Transparency maps the 0 to 1 fraction onto 0 to 255 with truncation, e.g. 0.5 gives 127.
      plotManager.TransparenceFactor = (int)(propsRef.fillColorTrans*255);
      plotManager.OnWcToDC += new DraraLio.MeFemThermEvents.OnPlotWtoDcEventHandler(TransformWC2DC);

      if(propsRef.drawFillColor)
      {
        // Fill is skipped when the temperature range is 0.0001 or less, e.g. a uniform temperature
        // field.
        if(plotDataRef.maxT - plotDataRef.minT > 0.0001)
        {
          foreach (PlotElementBase ele in plotDataRef.EleList)
          {
            ele.FillHeatColor(plotManager, plotDataRef.fillColorType);
          }
        }
      }

      if(propsRef.drawFEMElements)
      {
        Pen sPen = new Pen(Color.Black, (float) (1));

        // Apply the global scaling factor for the elements
        plotManager.elementScalFactor = (float) propsRef.elementScale;        
        foreach (PlotElementBase ele in plotDataRef.EleList)
        {
          ele.DrawBorder(plotManager, sPen);
        }
        sPen.Dispose();
      }

      if(propsRef.drawIsotherms)
      {
        LineProperties linePs = null;
        System.Drawing.Pen lPen= null;
        // Both branches use a scaled 0.1 pen width; with drawIsoWithColor, Color.Empty is passed
        // so the polygon chooses its color, otherwise black.
        if(propsRef.drawIsoWithColor)
        {
          linePs = new LineProperties((float) 0.1, Color.Black);
          lPen = viewMap.CreateScaledPen(linePs, graphics);

          foreach (PlotIsoThermPoly poly in (List<PlotIsoThermPoly>)plotDataRef.IsoThermList)
          {
            poly.DrawPoly(plotManager, plotDataRef, Color.Empty, lPen.Width);
          }
        }
        else
        {
          linePs = new LineProperties((float) 0.1, Color.Black);
          lPen = viewMap.CreateScaledPen(linePs, graphics);

          foreach (PlotIsoThermPoly poly in (List<PlotIsoThermPoly>)plotDataRef.IsoThermList)
          {
            poly.DrawPoly(plotManager, plotDataRef, Color.Black, lPen.Width);
          }
        }
        lPen.Dispose();

        // Fixed isotherms are drawn only when isotherms are on; DrawFreeIsoTemp and
        // DrawFreeIsoColor are indexed by the same i and must be at least as long as
        // DrawFreeIsoWith.
        for(int i=0; i<propsRef.DrawFreeIsoWith.Length; i++)
        {
          if(propsRef.DrawFreeIsoWith[i])
          {
            float Dwidth = (float) propsRef.drawFreeIsoLineWidth;
            float temp = (float) propsRef.DrawFreeIsoTemp[i];
            
            Color lColor = propsRef.DrawFreeIsoColor[i];
            linePs = new LineProperties(Dwidth, lColor);
            lPen = viewMap.CreateScaledPen(linePs, graphics);

            foreach (PlotIsoThermPoly poly in (List<PlotIsoThermPoly>)plotDataRef.IsoThermListFix)
            {
              if(poly.nodes != null)
              {
                if(poly.nodes.Count > 0)
                {
                  // A polygon matches when its first node's temperature is within 0.0001 of the
                  // requested value, compared after the cast to float.
                  if(Math.Abs(temp - poly.nodes[0].temperature) < 0.0001)
                  {
                    poly.DrawPoly(plotManager, plotDataRef, lColor, lPen.Width);
                  }
                }
              }
            }
            lPen.Dispose();
          }
        }
      }

    }
    #endregion

    private void TransformWC2DC(object sender, float x, float y, out System.Drawing.Point DCPoint)
    {
      tempPoint.x = x;
      tempPoint.y = y;
      // The cast requires the event sender to be a ViewMap2D; the result is written into the out
      // parameter.
      DCPoint = ((ViewMap2D)sender).ViewManCtoDC(tempPoint);    
    }

    /// <summary>
    /// Plot geometry and temperatures, moved in place by Transform.
    /// </summary>
    private DraraLio.Fem2DHeat.Plot.PlotElementList plotDataRef;

    /// <summary>
    /// Display flags, scales, colors and fixed isotherm settings read on every draw.
    /// </summary>
    private V2DPsiTherm3DProperties propsRef;

    private ViewMan2D viewMan2DRef;
  }
}
