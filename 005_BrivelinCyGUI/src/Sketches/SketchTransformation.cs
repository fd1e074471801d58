using System;

using System.Drawing;

using Brivelin.CyMath;

namespace Brivelin.CyGUI.Sketches {
  /// <summary>
  ///   A mapping from OADBMS coordinates to DC coordinates and back where OADBMS is a right-handed Cartesian metric measurement coordinate system 
  ///   with positive directions X=right, Y=up while DC is a right-handed Cartesian coordinate system with positive directions X=right, Y=down.
  /// </summary>
  public class SketchTransformation {
    /// <summary>
    /// Pixel = metric * scaleX + offsetX horizontally and metric * scaleY + offsetY vertically. scaleY carries the sign flip
    /// between Y-up and Y-down.
    /// </summary>
    private double scaleX, scaleY;
    private double offsetX, offsetY;

    /// <summary>
    ///   Construct a new sketch transformation instance and calculate 
    ///   scaling factors and offsets depending on the given client-area
    ///   base rectangle (which may be scrolled) and local bounding box.
    /// </summary>
    /// <param name="viewRect">base rect of the view. This should usually be the visible client area.</param>
    /// <param name="ocMin">min vertex of local bounding box of the sketch</param>
    /// <param name="ocMax">max vertex of local bounding box of the sketch.</param>
    /// <param name="distorted">preserve aspect ratio or not.</param>
    public SketchTransformation(Rectangle viewRect, Vector2 ocMin, Vector2 ocMax, bool distorted) {
      scaleX = 1;
      scaleY = -1;
      offsetX = 0;
      offsetY = 0;
      
      Construct(viewRect, ocMin, ocMax, distorted);
    }

    /// <summary>
    /// Default mapping: one pixel per unit, metric origin at pixel (0,0), Y flipped.
    /// </summary>
    public SketchTransformation() {
      scaleX = 1;
      scaleY = -1;
      offsetX = 0;
      offsetY = 0;
    }
    
    public SketchTransformation(SketchTransformation copy) {
      scaleX = copy.scaleX;
      scaleY = copy.scaleY;
      offsetX = copy.offsetX;
      offsetY = copy.offsetY;
    }

    public void Construct(Rectangle viewRect, Vector2 ocMin, Vector2 ocMax, bool distorted) {
      double w = viewRect.Width;
      double h = viewRect.Height;
      double dx = Math.Abs(ocMax.x - ocMin.x);
      double dy = Math.Abs(ocMax.y - ocMin.y);
      // Fit the box by taking the width-based scale, and switch to the height-based one if the
      // height would overflow. Example: a 400x200 view with a 100x100 box gives 4, then 2.
      double scale = w / dx;
      if (scale * dy > h) scale = h / dy; // preserves aspect ratio, but not perfectly
      double xmid = ocMin.x + 0.5 * (ocMax.x - ocMin.x);
      double ymid = ocMin.y + 0.5 * (ocMax.y - ocMin.y);
      // Only the view size is used, not viewRect.X/Y, so the box centre lands at the centre of a
      // rectangle anchored at pixel (0,0).
      double xc = viewRect.Width / 2.0;
      double yc = viewRect.Height / 2.0;

      scaleX = distorted ? w / dx : scale;
      scaleY = distorted ? -h / dy : -scale;
      offsetX = -xmid * scaleX + xc;
      offsetY = -ymid * scaleY + yc;
   }


    public void ZoomFactor(double zoomFactor, Rectangle viewRect) {
      // Read the metric point under the view centre before scaleX and scaleY change, then rebuild offsetX and offsetY so
      // that point stays centred.
      Vector2 offset = DCtoViewManC(new Vector2(viewRect.Width / 2.0, viewRect.Height / 2.0));

      scaleX *= zoomFactor;
      scaleY *= zoomFactor;
      offsetX = -offset.x * scaleX + viewRect.Width / 2.0;
      offsetY = offset.y * -scaleY + viewRect.Height / 2.0; 
    }

    public void SetZoomFactor(Vector2 offset, double scaleFactor) {
      scaleX *= scaleFactor;
      scaleY *= scaleFactor;
      // The result is scaleFactor * (pixel - offset): the pixel at offset moves to (0,0), and
      // everything is scaled about it.
      offsetX *= scaleFactor;
      offsetY *= scaleFactor;
      offsetX -= offset.x * scaleFactor;
      offsetY -= offset.y * scaleFactor;
    }

    public void PanStepX(int PanStep) {
      // Moves all drawn content PanStep pixels left; PanStepY moves it up.
      offsetX -= PanStep;
    }

    public void PanStepY(int PanStep) {
      offsetY -= PanStep;
    }

    /// <summary>
    /// Converts pixel point to OADBMS point.
    /// </summary>
    /// <param name="pixPoint">a pixel point</param>
    /// <returns>the same point in metric coordinates</returns>
    public Vector2 DCtoViewManC(Point pixPoint) {
      // Inverse of pixel = metric * scaleX + offsetX, that is (pixel - offsetX) / scaleX. scaleX and scaleY must be nonzero.
      double dflx = 1.0 / scaleX;
      double dfly = 1.0 / scaleY;
      double x = pixPoint.X * dflx - dflx * offsetX;
      double y = pixPoint.Y * dfly - dfly * offsetY;
      return new Vector2(x, y);
    }

    /// <summary>
    /// cf. DCtoViewManC(Point)
    /// </summary>
    public Vector2 DCtoViewManC(Vector2 pixPoint) {
      double dflx = 1.0 / scaleX;
      double dfly = 1.0 / scaleY;
      return new Vector2(pixPoint.x * dflx - dflx * offsetX, pixPoint.y * dfly - dfly * offsetY);
    }

    /// <summary>
    /// Reverse of DCtoViewManC.
    /// </summary>
    public Point ViewManCtoDC(Vector2 ocPoint) {
      double xDouble = ocPoint.x * scaleX + offsetX;
      double yDouble = ocPoint.y * scaleY + offsetY;
      // Rounding makes a round trip through DCtoViewManC exact only to within half a pixel.
      return new Point(Util.RoundToInt(xDouble), Util.RoundToInt(yDouble));
    }

    /// <summary>
    /// Scale factor applied to OADBMS-x-values to get DC-x-values, always positive.
    /// </summary>
    public double ScaleX {
      get { return scaleX; }
    }

    /// <summary>
    /// Scale factor applied to OADBMS-y-values to get DC-y-values, always negative
    /// to convert between the different Y-up (OADBMS) and Y-down (DC) conventions. 
    /// </summary>
    public double ScaleY {
      get { return scaleY; }
    }

    /// <summary>
    /// X-Offset applied to OADBMS to get DC-points (DC = (OADBMS * Scale) + Offset).
    /// </summary>
    public int OffsetX {
      get { return Util.RoundToInt(offsetX); }
      // Setting drops any fractional offset left by Construct or zooming.
      set { offsetX = value; }
    }

    /// <summary>
    /// Y-Offset applied to OADBMS to get DC-points (DC = (OADBMS * Scale) + Offset).
    /// </summary>
    public int OffsetY {
      get { return Util.RoundToInt(offsetY); }
      set { offsetY = value; }
    }
  } // class SketchTransformation
} //namespace
