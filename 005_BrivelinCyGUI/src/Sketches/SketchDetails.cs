/*
 * Shows a scaled detail view of another sketch's items. CreateView wraps each source item in a new
 * SketchItem, remembers the source sketch and sets the scale from a SketchZoom. OnPaint then has
 * each element of a known type draw its detail at that scale around the zoom position.
 * FindSketchItem hit-tests the mouse against the select polygons of those items.
 */
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyMath;



namespace Brivelin.CyGUI.Sketches {
	/// <summary>
	/// Shows a scaled detail view of another sketch.
	/// </summary>
	public class SketchDetails : SketchDynamic {
		SketchDynamic		sketch			= null;
		SketchZoom			zoom			= null;
		double				scale			= 1.0;
		Vector2				position		= new Vector2 (0, 0);

		#region Constructors
		public SketchDetails () {
			// Mouse events form the Base-Class are delegated
			this.MouseMove			+= new System.Windows.Forms.MouseEventHandler (Sketch_MouseMove);
			this.MouseDown			+= new MouseEventHandler (Sketch_MouseDown);
			this.BackColor = Color.White;
		}
		#endregion

		#region public Methods
		public void CreateView (SketchDynamic sourceSketch, SketchZoom zoom) {
			// The shorter side of the control sets the scale, so the zoom radius fits along it. A
			// 200 by 300 view with zoom radius 50 gets scale 200 / 50 = 4.
			if (this.Size.Height < this.Size.Width) {
				scale = this.Size.Height / zoom.Radius;
			} else {
				scale = this.Size.Width / zoom.Radius;
			}
			sketchItemList = new SketchItemList ();
			foreach (SketchItem item in sourceSketch.ItemList) {
				sketchItemList.Add (new SketchItem (item));
			}
			sketch = sourceSketch;
			// position is the zoom centre in view units. A centre of (10, 5) at scale 4 gives (40,
			// 20).
			position.x = zoom.Position.X * scale;
			position.y = zoom.Position.Y * scale;
			this.zoom = zoom;
		}
		public void CreateView (SketchDynamic sourceSketch, Vector2 originWC, double radiusWC) {
			sketchItemList = new SketchItemList ();
			foreach (SketchItem item in sourceSketch.ItemList) {
				sketchItemList.Add (new SketchItem (item));
			}
			sketch = sourceSketch;
			// zoom is cleared here, so OnPaint uses the base painting until the SketchZoom
			// overload sets a zoom again.
			this.zoom = null;
			CreateView (originWC, radiusWC);
		}
		public override SketchItem FindSketchItem (int mouseX, int mouseY) {
			Vector2 mouse = new Vector2 (mouseX, mouseY);
			foreach (SketchItem item in sketchItemList) {
				// Skips items with no select polygon or an empty one. The first item whose polygon
				// contains the mouse point is returned, and null if none does.
				if (item.Element.SelectPoly != null) {                  
                    if (item.Element.SelectPoly.PointCount > 0) {
						if (item.Element.SelectPoly.IsPointInside (mouse, true, true)) {
							return item;
						}
					}
				}
			}
			return null;
		}
		#endregion
		#region Overrides 
		protected override void OnPaint (System.Windows.Forms.PaintEventArgs e) {
			// Without items or a zoom, the default painting is used.
			if ((sketchItemList == null) || (zoom == null)) {
				base.OnPaint (e);
				return;
			}
			Rectangle clip = new Rectangle (0, 0, this.Size.Width, this.Size.Height);
			e.Graphics.SetClip (clip);
			foreach (SketchItem item in sketchItemList) {
				if (item.Element != null) {
					if (item.Control != null) {
						if (item.Element.Selectable) {
							// On each paint, an item's selection follows the keyboard focus of its
							// control.
							item.Element.Selected = item.Control.Focused;
						}
					}
					// These are exact type checks, so a subclass of any listed type is not drawn.
					if (item.Element.GetType () == typeof (SketchPolygon)) {
						((SketchPolygon)item.Element).DrawDetail (e.Graphics, scale, new Vector2 (zoom.Position.X, zoom.Position.Y));
					} 
					if (item.Element.GetType () == typeof (SketchLine)) {
						((SketchLine)item.Element).DrawDetail (e.Graphics, scale, new Vector2 (zoom.Position.X, zoom.Position.Y));
					}  
					if (item.Element.GetType () == typeof (SketchMeasureLength)) {
						((SketchMeasureLength)item.Element).DrawDetail (e.Graphics, scale , new Vector2 (zoom.Position.X, zoom.Position.Y));
					}
					if (item.Element.GetType () == typeof (SketchMeasureAngle)) {
						((SketchMeasureAngle)item.Element).DrawDetail (e.Graphics, scale , new Vector2 (zoom.Position.X, zoom.Position.Y));
					}
					if (item.Element.GetType () == typeof (SketchMeasureHeight)) {
						((SketchMeasureHeight)item.Element).DrawDetail (e.Graphics, scale , new Vector2 (zoom.Position.X, zoom.Position.Y));
					}
					if (item.Element.GetType () == typeof (SketchControl)) {
						((SketchControl)item.Element).DrawDetail (e.Graphics, scale , new Vector2 (zoom.Position.X, zoom.Position.Y));
					}
				}                       
			}
		}
		#endregion

	}
}
