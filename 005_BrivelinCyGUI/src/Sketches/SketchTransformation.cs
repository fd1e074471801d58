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
    /// Pixel = metric * L + P horizontally and metric * M + T vertically. M carries the sign flip
    /// between Y-up and Y-down.
    /// </summary>
    private double L, M;
    private double P, T;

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
      L = 1;
      M = -1;
      P = 0;
      T = 0;
      
      Construct(viewRect, ocMin, ocMax, distorted);
    }

    /// <summary>
    /// Default mapping: one pixel per unit, metric origin at pixel (0,0), Y flipped.
    /// </summary>
    public SketchTransformation() {
      L = 1;
      M = -1;
      P = 0;
      T = 0;
    }
    
    public SketchTransformation(SketchTransformation copy) {
      L = copy.L;
      M = copy.M;
      P = copy.P;
      T = copy.T;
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

      L = distorted ? w / dx : scale;
      M = distorted ? -h / dy : -scale;
      P = -xmid * L + xc;
      T = -ymid * M + yc;
   }


    public void ZoomFactor(double zoomFactor, Rectangle viewRect) {
      // Read the metric point under the view centre before L and M change, then rebuild P and T so
      // that point stays centred.
      Vector2 offset = DCtoViewManC(new Vector2(viewRect.Width / 2.0, viewRect.Height / 2.0));

      L *= zoomFactor;
      M *= zoomFactor;
      P = -offset.x * L + viewRect.Width / 2.0;
      T = offset.y * -M + viewRect.Height / 2.0; 
    }

    public void SetZoomFactor(Vector2 offset, double scaleFactor) {
      L *= scaleFactor;
      M *= scaleFactor;
      // The result is scaleFactor * (pixel - offset): the pixel at offset moves to (0,0), and
      // everything is scaled about it.
      P *= scaleFactor;
      T *= scaleFactor;
      P -= offset.x * scaleFactor;
      T -= offset.y * scaleFactor;
    }

    public void PanStepX(int PanStep) {
      // Moves all drawn content PanStep pixels left; PanStepY moves it up.
      P -= PanStep;
    }

    public void PanStepY(int PanStep) {
      T -= PanStep;
    }

    /// <summary>
    /// Converts pixel point to OADBMS point.
    /// </summary>
    /// <param name="pixPoint">a pixel point</param>
    /// <returns>the same point in metric coordinates</returns>
    public Vector2 DCtoViewManC(Point pixPoint) {
      // Inverse of pixel = metric * L + P, that is (pixel - P) / L. L and M must be nonzero.
      double dflx = 1.0 / L;
      double dfly = 1.0 / M;
      double x = pixPoint.X * dflx - dflx * P;
      double y = pixPoint.Y * dfly - dfly * T;
      return new Vector2(x, y);
    }

    /// <summary>
    /// cf. DCtoViewManC(Point)
    /// </summary>
    public Vector2 DCtoViewManC(Vector2 pixPoint) {
      double dflx = 1.0 / L;
      double dfly = 1.0 / M;
      return new Vector2(pixPoint.x * dflx - dflx * P, pixPoint.y * dfly - dfly * T);
    }

    /// <summary>
    /// Reverse of DCtoViewManC.
    /// </summary>
    public Point ViewManCtoDC(Vector2 ocPoint) {
      double xDouble = ocPoint.x * L + P;
      double yDouble = ocPoint.y * M + T;
      // Rounding makes a round trip through DCtoViewManC exact only to within half a pixel.
      return new Point(Util.RoundToInt(xDouble), Util.RoundToInt(yDouble));
    }

    /// <summary>
    /// Scale factor applied to OADBMS-x-values to get DC-x-values, always positive.
    /// </summary>
    public double ScaleX {
      get { return L; }
    }

    /// <summary>
    /// Scale factor applied to OADBMS-y-values to get DC-y-values, always negative
    /// to convert between the different Y-up (OADBMS) and Y-down (DC) conventions. 
    /// </summary>
    public double ScaleY {
      get { return M; }
    }

    /// <summary>
    /// X-Offset applied to OADBMS to get DC-points (DC = (OADBMS * Scale) + Offset).
    /// </summary>
    public int OffsetX {
      get { return Util.RoundToInt(P); }
      // Setting drops any fractional offset left by Construct or zooming.
      set { P = value; }
    }

    /// <summary>
    /// Y-Offset applied to OADBMS to get DC-points (DC = (OADBMS * Scale) + Offset).
    /// </summary>
    public int OffsetY {
      get { return Util.RoundToInt(T); }
      set { T = value; }
    }
  } // class SketchTransformation
} //namespace
