/*
 * Represents a circular zoom marker whose bounding square is held in pixels: xField and yField
 * give the upper-left corner, and radiusField gives the side length. Draw, DrawBorder and
 * DrawBitmap all use radiusField as the ellipse size or the copy size. The double constructor
 * converts metric values using only the parent transformation's scale factors, while the int
 * constructor takes pixels directly. Clone goes through the int constructor and then copies the
 * fill and base values. Position and size are fixed once constructed.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;

namespace Brivelin.CyGUI.Sketches {
  public class SketchZoom : SketchPrimitive {
    public SketchZoom(ISketchDynamic parentSketch, double xPos, double yPos, double radius) : base(parentSketch) {
      // Shifts the metric point back by half the radius before scaling, and no transformation
      // offset is added. Example: xPos 10, radius 4 and ScaleX 2 give xField (10 - 2) * 2 = 16 and
      // radiusField 8. ScaleY is negative, so negating it gives a positive factor.
      xPos -= (0.5 * radius);
      yPos -= (0.5 * radius);

      xField = (int) Util.Round(xPos * parentSketch.BaseSketch.Transformation.ScaleX, 0);
      yField = (int) Util.Round(yPos * -parentSketch.BaseSketch.Transformation.ScaleY, 0);
      radiusField = (int) Util.RoundToInt(radius * parentSketch.BaseSketch.Transformation.ScaleX);
    }


    public SketchZoom(ISketchDynamic parentSketch, int xPos, int yPos, int radius) : base(parentSketch) {
      // Subtracts the full radius from the given pixel point. Clone relies on this by passing
      // xField + radiusField, so the copy ends at the same corner.
      xField = xPos - radius;
      yField = yPos - radius;
      radiusField = radius;
    }

    public override object Clone() {
      SketchZoom result = new SketchZoom(parent, this.xField + this.radiusField, this.yField + this.radiusField, this.radiusField);
      CopyValues(result);
      return result;
    }

    readonly int xField;
    /// <summary>
    /// Upper-left corner position of the bounding box.
    /// </summary>
    public Point Position {
      get { return new Point(xField, yField); }
    }

    readonly int yField;

    readonly int radiusField;
    /// <summary>
    /// Radius of the circle bounding the zoom sketch.
    /// </summary>
    public float Radius {
      get { return radiusField; }
    }

    private bool disposed = false;

    readonly FillProperties fillField = new FillProperties(FillStyle.Hatch, Color.Black, HatchStyle.Percent30); // zoom default

    protected override void Dispose(bool disposing) {
      try {
        // fillField is disposed only on the first call with disposing true, and the finally block
        // still passes every call on to the base class.
        if (!this.disposed) {
          if (disposing) {
            if (fillField != null) {
              fillField.Dispose();
            }
          }
        }
        disposed = true;
      } finally {
        base.Dispose(disposing);
      }
    }

    public override void Draw(Graphics g, SketchTransformation trans) {
      Pen drawPen = new Pen(lineProps.LineColor);
      lineProps.SetPenStyle(drawPen);

      Brush drawBrush = fillField.CreateBrush();
      // The outline is drawn first and the fill afterwards, so the hatch is painted over the inner
      // side of the pen stroke.
      g.DrawEllipse(drawPen, xField, yField, radiusField, radiusField);
      g.FillEllipse(drawBrush, xField, yField, radiusField, radiusField);

      drawPen.Dispose();

      if (drawBrush != null)
        drawBrush.Dispose();
    }

    protected override void CopyValues(SketchPrimitive clone) {
      base.CopyValues(clone);
      
      SketchZoom sketch = clone as SketchZoom;
      // When clone is not a SketchZoom, only the base values are copied.
      if (sketch == null) return;
      sketch.fillField.CopyValuesFrom(this.fillField);
    }

    /// <summary>
    /// Draws outer ring of the zoom object on the GDI+ context
    /// using LineProperties, hence not distorted or scaled.
    /// </summary>
    /// <param name="g">GDI+ graphics context</param>
    /// <param name="trans">SketchTransformation properties</param>
    public void DrawBorder(Graphics g, SketchTransformation trans) {
      Pen drawPen = new Pen(lineProps.LineColor);
      lineProps.SetPenStyle(drawPen);
      g.DrawEllipse(drawPen, xField, yField, radiusField, radiusField);

      drawPen.Dispose();
    }

    public Image DrawBitmap(Bitmap sourceBitmap) {
      // Bitmap requires a positive size, so a zero or negative radius yields a 1x1 image instead.
      if (radiusField <= 0) return new Bitmap(1, 1); // return dummy image
      Bitmap zoomBitmap = new Bitmap(radiusField, radiusField);
      for (int x = 0; x < radiusField; x++) {
        for (int y = 0; y < radiusField; y++) {
          // Copies the radius-sized square at Position. Source pixels past the width or height, or
          // below index 0, become Color.Empty, which is transparent.
          if (sourceBitmap.Size.Width > x + xField) {
            if (sourceBitmap.Size.Height > y + yField && y + yField >= 0 && x + xField >= 0){
              zoomBitmap.SetPixel(x, y, sourceBitmap.GetPixel(x + xField, y + yField));
            } else {
              zoomBitmap.SetPixel(x, y, Color.Empty);
            }
          } else {
            zoomBitmap.SetPixel(x, y, Color.Empty);
          }
        }
      }
      return zoomBitmap;
    }

    public FillProperties Filling {
      get { return fillField; }
    }

    public void Select() {
    }
  } // class SketchZoom
}
