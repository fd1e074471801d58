/*
 * Draws a control's text label at a fixed world position in a sketch and keeps a rectangle around
 * it for hit testing. The position is stored in world coordinates and converted to device
 * coordinates on each Draw. Draw also rebuilds selectPoly from the measured text size. The colour
 * reflects the control's state: gray when disabled, red when selected, and brush otherwise.
 */
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyMath;


namespace Brivelin.CyGUI.Sketches {
	/// <summary>
	/// Summary description for SketchControl.
	/// </summary>
	public class SketchControl : SketchPrimitive {
		readonly Control    ctl;
		readonly string     text;
		readonly Font       fnt;
		readonly Vector2    position;

        bool disposed = false;

		protected Brush brush = Brushes.Blue;
		/// <summary>
		/// This overload takes a position already in world coordinates and copies it.
		/// </summary>
		public SketchControl (ISketchDynamic parentSketch, Control control, string text, Vector2 position) : base (parentSketch) {
			this.parent = parentSketch;
			this.ctl = control;
			this.text = text;
			// position in world coordinates
			this.position = new Vector2 (position);				
			this.fnt = new Font (control.Font.FontFamily, control.Font.Size);				
		}
		/// <summary>
		/// Converts a device-coordinate point to world coordinates through the parent sketch's
		/// transformation, so that transformation must exist before construction.
		/// </summary>
		public SketchControl (ISketchDynamic parentSketch, Control control, string text, Point position) : base (parentSketch) {
			this.parent = parentSketch;
			this.ctl = control;
			this.text = text;
			// position in world coordinates
			this.position = parentSketch.BaseSketch.Transformation.DCtoViewManC (position);				
			this.fnt = (Font)control.Font.Clone ();				
		}

        public override object Clone () {
            // Uses the Vector2 constructor, so the clone gets the already converted world position
            // and a font of its own.
            SketchControl clone = new SketchControl(parent, ctl, text, this.position);
            CopyValues(clone);
            return clone;
        }

        protected override void Dispose(bool disposing) {
            try {
                // The disposed flag keeps the font from being disposed twice. base.Dispose runs in
                // the finally block even if disposing the font throws.
                if (!disposed) {
                    if (disposing) {
                        if (fnt != null) {
                            fnt.Dispose();
                        }
                    }
                }

                disposed = true;

            } finally {
                base.Dispose(disposing);
            }
        }

        public override void Draw (Graphics g, SketchTransformation trans) {
			System.Drawing.Point p = trans.ViewManCtoDC(position);
			Vector2 pos = new Vector2 (p.X, p.Y);
			if (ctl.Enabled) {
				if (selected) {
					g.DrawString (text, fnt, Brushes.Red, (float)pos.x, (float)pos.y);
				} else {
					g.DrawString (text, fnt, brush, (float)pos.x, (float)pos.y);
				}
			} else {
				g.DrawString (text, fnt, Brushes.Gray, (float)pos.x, (float)pos.y);
			}
			SizeF size = g.MeasureString (text, fnt);
			// Rebuilds selectPoly in device coordinates in the order top-left, top-right,
			// bottom-right, bottom-left. Text measuring 40 by 12 drawn at (10, 20) gives (10,20),
			// (50,20), (50,32), (10,32).
			selectPoly.Points.Clear ();
			int idx = selectPoly.Points.Add (new Vector2 (pos.x, pos.y));
			selectPoly.Points.Add (new Vector2 (pos.x + size.Width, pos.y));
			int idx_1 = selectPoly.Points.Add (new Vector2 (selectPoly.Points[1].x, selectPoly.Points[1].y + size.Height));
			int idx_2 = selectPoly.Points.Add (new Vector2 (selectPoly.Points[0].x, selectPoly.Points[2].y));
		}
	}
}
