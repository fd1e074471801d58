using System;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Represents a scrollable, dynamic sketch control.
	/// </summary>
	public class SketchDynamic : System.Windows.Forms.ScrollableControl, ISketchDynamic, ISketch
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// The item list of the sketch.
		/// </summary>
		private readonly SketchItemList itemList = new SketchItemList();

		/// <summary>
		/// The list of dynamic sketch items.
		/// </summary>
		protected SketchItemList sketchItemList = new SketchItemList();

		/// <summary>
		/// The initial sketch object.
		/// </summary>
		private SketchPolygon baseSketch;

		/// <summary>
		/// The sized of the accessible part of the control (in display units).
		/// </summary>
		private Size virtualSize;

		/// <summary>
		/// The world size of this sketch control.
		/// </summary>
		private readonly Vector2 world = new Vector2(1.0, 1.0);

		/// <summary>
		/// The position of the sketch image in the control.
		/// </summary>
		private System.Drawing.Point position = new System.Drawing.Point(0, 0);

		/// <summary>
		/// Indicates whether the layout has been created.
		/// </summary>
		private bool layoutInit = true;

		/// <summary>
		/// The world origin of this object.
		/// </summary>
		private Vector2 origin = null;

		/// <summary>
		/// The cached bitmap that contains all fixed sketch elements.
		/// </summary>
		private Bitmap bmpFixed = null;

		/// <summary>
		/// The unit factor used for the unit conversion.
		/// </summary>
		private readonly double factorUnit;

		/// <summary>
		/// The unit name as a string.
		/// </summary>
		private readonly string nameUnit = string.Empty;

		/// <summary>
		/// The number of decimal places to be shown.
		/// </summary>
		private int decimals = 2;

		/// <summary>
		/// The tool tip object of this control.
		/// </summary>
		private System.Windows.Forms.ToolTip toolTip1;

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchDynamic"/> class.
		/// </summary>
		public SketchDynamic()
		{
			// Painting is done entirely in OnPaint onto an off-screen bitmap, so the background is
			// not erased separately and the image is buffered to avoid flicker when scrolling or
			// resizing.
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);

			// Display settings come from the second entry of GlobalConfig.Units; it is cloned so
			// the fields read here do not depend on later changes to the shared entry.
			var un = (Unit)GlobalConfig.Units[1].Clone();
			decimals = un.PresentationDescription.DecimalPlaces;
			nameUnit = un.PresentationDescription.Token;
			factorUnit = un.PresentationDescription.Factor;

			// InitializeComponent runs last, after the unit fields are set; it creates the tool
			// tip and hooks the mouse handlers.
			this.InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing)
				{
					if (this.components != null) this.components.Dispose();

					// Both lists are walked by hand so each element can be disposed; items with no
					// element (text items) hold nothing to dispose here.
					var e1 = this.sketchItemList.GetEnumerator();
					while (e1.MoveNext())
					{
						var si = e1.Current;
						if (si.Element != null) si.Element.Dispose();
					}
					// The enumerator is disposed only if it implements IDisposable, which matches
					// what a foreach loop would do.
					var disposable = e1 as IDisposable;
					if (disposable != null) disposable.Dispose();

					var e2 = this.itemList.GetEnumerator();
					while (e2.MoveNext())
					{
						var si = e2.Current;
						if (si.Element != null) si.Element.Dispose();
					}
					disposable = e2 as IDisposable;
					if (disposable != null) disposable.Dispose();
				}
			}
			finally
			{
				// The base control is always disposed, even when disposing an element throws.
				base.Dispose(disposing);
			}
		}

		/// <summary>
		/// Adds a Bitmap to the sketch.
		/// </summary>
		/// <param name="image">The bitmap to add.</param>
		public void AddBitmap(Bitmap image)
		{
		}

		/// <summary>
		/// Adds a primitive to the sketch.
		/// </summary>
		/// <param name="primitive">The primitive to add.</param>
		/// <param name="control">The control of the primitive.</param>
		/// <param name="controlListIndex">The index of the control within an 'ItemsList' e.g. of a 'ComboBox'.</param>
		/// <returns>The iterator value of the added primitive.</returns>
		public int AddPrimitive(SketchPrimitive primitive, Control control, int controlListIndex)
		{
			return this.AddPrimitive(primitive, control, controlListIndex, null);
		}

		/// <summary>
		/// Adds a primitive to the sketch.
		/// </summary>
		/// <param name="primitive">The primitive to add.</param>
		/// <param name="control">The control of the primitive.</param>
		/// <returns>The iterator value of the added primitive.</returns>
		public int AddPrimitive(SketchPrimitive primitive, Control control)
		{
			return this.AddPrimitive(primitive, control, -1, null);
		}

		/// <summary>
		/// Adds a primitive with a tag but without control to the sketch.
		/// </summary>
		/// <param name="primitive">The primitive to add.</param>
		/// <param name="tag">An object that contains data to associate with this primitive (if no control is assigned).</param>
		/// <returns>The iterator value of the added primitive.</returns>
		public int AddPrimitive(SketchPrimitive primitive, object tag)
		{
			return this.AddPrimitive(primitive, null, -1, tag);
		}

		/// <summary>
		/// Adds a primitive to the sketch.
		/// </summary>
		/// <param name="primitive">The primitive to add.</param>
		/// <returns>The iterator value of the added primitive.</returns>
		public int AddPrimitive(SketchPrimitive primitive)
		{
			return this.AddPrimitive(primitive, null, -1, null);
		}

		/// <summary>
		/// Clears the sketch control.
		/// </summary>
		/// <param name="includeBase">Indicates whether the base plane should be removed as well.</param>
		public void Clear(bool includeBase)
		{
			this.sketchItemList.Clear();
			this.Invalidate();

			if (includeBase) this.baseSketch = null;
		}

		/// <summary>
		/// Removes an item from the sketch by its index.
		/// </summary>
		/// <param name="index">The index of the item to remove.</param>
		/// <returns><c>True</c> on success or <c>false</c> otherwise.</returns>
		public bool RemovePrimitive(int index)
		{
			// Out-of-range indices return false and change nothing.
			if (index < 0 || index >= this.sketchItemList.Count) return false;

			// An item with no element is not removed, but true is still returned and the view is
			// still invalidated.
			if (this.sketchItemList[index].Element != null) this.sketchItemList.Remove(this.sketchItemList[index]);
			this.Invalidate();

			return true;
		}

		/// <summary>
		/// Remvoes an item from the sketch by specifying the connected primitive.
		/// </summary>
		/// <param name="item">The primitive associteted with the item to be removed.</param>
		/// <returns><c>True</c> on success or <c>false</c> otherwise.</returns>
		public bool RemovePrimitive(SketchPrimitive item)
		{
			if (item == null) return false;

			for (int i = 0; i < this.sketchItemList.Count; i++)
			{
				// Matching is by reference, so only the first item holding this exact primitive is
				// removed; equal copies are not matched.
				if ((object)this.sketchItemList[i].Element == (object)item)
				{
					// The view is invalidated so the removed shape disappears from the screen.
					this.sketchItemList.Remove(this.sketchItemList[i]);
					this.Invalidate();
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Shows all sketch items within the view.
		/// </summary>
		public void ShowAll()
		{
			this.Invalidate();
		}

		/// <summary>
		/// Selects all primitives of a sketch item identified via the control.
		/// </summary>
		/// <param name="control">The control of the item to highlight.</param>
		/// <param name="color">The new color of the item to be selected.</param>
		public void SelectSketchItem(Control control, Color color)
		{
			foreach (SketchItem si in this.sketchItemList)
			{
				if (si.Element != null)
				{
					// Every other item with an element is deselected, so at most the items bound
					// to this one control stay selected.
					if (si.Control == control)
						si.Element.Selected = true;
					else
						si.Element.Selected = false;
				}
			}

			this.Invalidate();
		}

		/// <summary>
		/// Gets the sketch item with the specified index.
		/// </summary>
		/// <param name="index">The index of the item.</param>
		/// <returns>The specified sketch item, or <c>null</c> if no item was found.</returns>
		public SketchItem GetItem(int index)
		{
			if (index >= 0 && index < this.sketchItemList.Count) return this.sketchItemList[index];

			return null;
		}

		/// <summary>
		/// Zooms at the specified location with the given radius.
		/// </summary>
		/// <param name="zoom">The zoom object data.</param>
		public void ZoomAt(SketchZoom zoom)
		{
			// A zoom with a radius of zero or less is ignored.
			if (zoom.Radius > 0.0f)
			{
				int iIndex = this.sketchItemList.Add(new SketchItem(zoom, null));
			}
		}

		/// <summary>
		/// Zooms all items that are within the sketch; a certain border (in %; w.r.t. the actual sketch size) is added.
		/// </summary>
		/// <param name="border">The border (in %; w.r.t. the actual sketch size) to be added.</param>
		public void ZoomAll(double border)
		{
			// The bounds start at plus and minus 1e99 so the first box always replaces them.
			var p1 = new Vector2(1e99, 1e99);
			var p2 = new Vector2(-1e99, -1e99);

			foreach (var it in this.ItemList)
			{
				// Items without an element (text items) have no box and are skipped.
				if (it.Element == null) continue;
				var box = it.Element.GetBox();
				if (box != null)
				{
					p1.x = Math.Min(p1.x, box.min.x);
					p1.y = Math.Min(p1.y, box.min.y);

					p2.x = Math.Max(p2.x, box.max.x);
					p2.y = Math.Max(p2.y, box.max.y);
				}
			}

			double width = p2.x - p1.x;
			double height = p2.y - p1.y;
			// When no item has a box, width stays near -2e99, its magnitude is not below 1e99, and
			// the view is left unchanged. For example, with boxes covering x from 0 to 10 and a
			// border of 10, f is 1.1, so the width becomes 11.
			if (Math.Abs(width) < 1e99)
			{
				// Create width and height that are enough to show all items including a small border.
				double f = 1.0 + border / 100.0;
				// Each World setter rebuilds the base frame, so the frame is built three times and
				// only the last build uses all three new values.
				this.WorldWidth = width * f;
				this.WorldHeight = height * f;
				this.WorldOrigin = (p1 + p2) * 0.5;
			}
		}

		/// <summary>
		/// Gets the zoom factor of this sketch, i.e. the average of the size of sketch items and the sketch control.
		/// </summary>
		/// <returns>The factor.</returns>
		public double GetZoomFactor()
		{
			var p1 = new Vector2(1e99, 1e99);
			var p2 = new Vector2(-1e99, -1e99);

			foreach (var si in this.ItemList)
			{
				if (si.Element == null) continue;
				var box = si.Element.GetBox();
				if (box != null)
				{
					p1.x = Math.Min(p1.x, box.min.x);
					p1.y = Math.Min(p1.y, box.min.y);

					p2.x = Math.Max(p2.x, box.max.x);
					p2.y = Math.Max(p2.y, box.max.y);
				}
			}

			double width = p2.x - p1.x;
			double height = p2.y - p1.y;
			// This averages the width and height of the combined bounds. With no boxes the result
			// is about -2e99, so callers should check for a negative value.
			double e = 0.5 * (width + height);

			return e;
		}

		/// <summary>
		/// Creates the view for this sketch.
		/// </summary>
		/// <param name="originWC">The new origin of the view (in world coordinates).</param>
		/// <param name="radiusWC">The radius of the view (in world coordinates).</param>
		public void CreateView(Vector2 originWC, double radiusWC)
		{
			// The view is square: both world extents are set to the diameter. For example, a
			// radius of 5 gives 10 by 10 around the origin.
			this.WorldWidth = 2 * radiusWC;
			this.WorldHeight = 2 * radiusWC;

			// Set the rotation center.
			this.WorldOrigin = new Vector2(originWC);
		}

		/// <summary>
		/// Gets a list of sketch items.
		/// </summary>
		/// <returns>A sketc items list.</returns>
		public SketchItemList GetPrimitives()
		{
			return this.sketchItemList;
		}

		/// <summary>
		/// Returns the <see cref="SketchItem"/> for a specific mouse position.
		/// </summary>
		/// <param name="mouseX">The x coordinate of the mouse position.</param>
		/// <param name="mouseY">The y coordinate of the mouse position.</param>
		/// <returns><c>null</c> if no suitable item was found or the specified <see cref="SketchItem"/> otherwise.</returns>
		public virtual SketchItem FindSketchItem(int mouseX, int mouseY)
		{
			// Convert the sketch coordinates to user coordinates by considering
			// the user-control transformation.
			var items = new SketchItemList();
			// The mouse position is shifted by the scroll offset, which is zero or negative, so
			// that hit testing uses coordinates in the full virtual image.
			double xWoTrans = mouseX - this.AutoScrollPosition.X;
			double yWoTrans = mouseY - this.AutoScrollPosition.Y;

			var mouse = new Vector2(xWoTrans, yWoTrans);
			foreach (SketchItem item in this.sketchItemList)
			{
				// Check whether item is within the item's select polygon,
				// if so add it to the list (i.e. there may be more than one item at a specific
				// mouse position).
				if (item.Element != null && item.Element.SelectPoly != null)
				{
					// Items with an empty select polygon can never be hit.
					if (item.Element.SelectPoly.PointCount > 0)
					{
						// Every item under the cursor is collected, and the last match in list
						// order is returned.
						if (item.Element.SelectPoly.IsPointInside(mouse, true, true))
						{
							int iNumber = items.Add(item);
						}
					}
				}
			}

			if (items.Count >= 1)
			{
				// The last matching item is the one added most recently, so it is drawn on top of
				// the others and wins the click.
				return items[items.Count - 1];
			}

			return null;
		}

		/// <summary>
		/// Creates a flat bitmap (in RGB mode) of a specified width and height that contains all items of this sketch.
		/// The item parameters are adapted (the item parameters wont be resetted afterwards).
		/// </summary>
		/// <param name="width">The width of the bitmap.</param>
		/// <param name="height">The heigth of the bitmap.</param>
		/// <returns></returns>	
		public Bitmap CreateBitmap(int width, int height)
		{
			if (this.baseSketch == null) return null;

			// The virtual size and transformation are swapped out only for this export and
			// restored afterwards. The export ignores the scroll offset, so the bitmap always
			// starts at the top-left of the sketch.
			var size = this.virtualSize;
			this.virtualSize.Width = width;
			this.virtualSize.Height = height;
			this.baseSketch.SetTransformation(this.virtualSize, false);

			// Create the new bitmap.
			// Note that we dont want to take into account the user-control transformation, thus
			// we differ from the rendering (for now, at least).
			var bmp = new Bitmap(this.virtualSize.Width, this.virtualSize.Height);
			this.RenderBitmap(bmp);

			this.virtualSize = size;
			// The transformation must be reset for the restored size, otherwise later drawing
			// would use the export scale.
			var transform = this.baseSketch.SetTransformation(this.virtualSize, false);

			return bmp;
		}

		/// <summary>
		/// Called if a sketch item was clicked.
		/// </summary>
		protected virtual void OnItemClicked(SketchItem item)
		{
			if (item == null) return;

			item.FireClickedEvent();
		}

		/// <summary>
		/// Adds a primitive to the sketch.
		/// </summary>
		/// <param name="primitive">The primitive to add.</param>
		/// <param name="control">The control of the primitive.</param>
		/// <param name="controlListIndex">The index of the control within an 'ItemsList' e.g. of a 'ComboBox'.</param>
		/// <param name="tag">An object that contains data to associate with this primitive (if no control is assigned).</param>
		/// <returns>The iterator value of the added primitive.</returns>
		private int AddPrimitive(SketchPrimitive primitive, Control control, int controlListIndex, object tag)
		{
			// Every primitive shares the base transformation, so all shapes map from world to
			// screen in the same way.
			if (this.baseSketch != null)
			{
				// Set the transformation of the new primitive to the transformation of the base primitive.
				// This ensures a valid transformation of the primitive itself as well (see SketchPrimitive.cs).
				primitive.Transformation = this.baseSketch.Transformation;
			}
			else if (primitive.GetType() == typeof(SketchPolygon))
			{
				// Set the first added polygon as canvas.
				this.baseSketch = (SketchPolygon)primitive;
				var transform = this.baseSketch.SetTransformation(this.Size);
			}

			var si = new SketchItem(primitive, control, controlListIndex, tag);
			this.sketchItemList.Add(si);
			this.Invalidate();

			// This returns the index of the new item.
			return this.sketchItemList.Count - 1;
		}

		/// <summary>
		/// Creates the bitmap that contains sketch background.
		/// </summary>
		private void CreateFixedBitmap()
		{
			if (this.baseSketch == null) return;

			// The previous cache is disposed before it is replaced, because this runs on every
			// paint and would otherwise leak GDI handles.
			if (this.bmpFixed != null)
				this.bmpFixed.Dispose();

			this.bmpFixed = new Bitmap(this.virtualSize.Width, this.virtualSize.Height);
			this.RenderBitmap(this.bmpFixed);
		}

		/// <summary>
		/// Renders the elements of the specified Bitmap object. The transformation of individual primitives *is* taken into account.
		/// </summary>
		/// <param name="bmp">Indicates on which bitmap the sketch is to be rendered.</param>
		private void RenderBitmap(Bitmap bmp)
		{
			if (bmp == null) return;

			// Pixels matching BackColor are made transparent so that the bitmap can be layered
			// over the cleared background.
			bmp.MakeTransparent(this.BackColor);

			var graphics = Graphics.FromImage(bmp);
			graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
			graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;

			// Render BackgroundImage of the underlying control (if any).
			if (this.BackgroundImage != null)
			{
				graphics.DrawImage(this.BackgroundImage, 0, 0, this.virtualSize.Width, this.virtualSize.Height);
			}

			// Draw fixed primitives first.
			foreach (var si in this.itemList)
			{
                si.Element.Draw(graphics, this.baseSketch.Transformation);
			}

			// Draw dynamic primitives.
			foreach (var si in this.sketchItemList)
			{
				if (si.Element != null)
				{
					if (si.Control != null)
					{
						if (si.Element.Selectable)
						{
							// A negative list index means the whole control is tracked; otherwise
							// the item is selected only while the combo box shows this entry.
							if (si.ControlListIndex < 0)
							{
								// Background transparency if any item has focus.
								si.Element.Selected = si.Control.Focused;
							}
							else
							{
								// Background transparency if specific item has focus (works with 'ComboBox' only).
								si.Element.Selected = si.Control.Focused && (si.ControlListIndex == si.ControlSelectedIndex);
							}
						}
					}

					si.Element.Draw(graphics, this.baseSketch.Transformation);
				}
				else if (si.Control != null)
				{
					if (si.Control.Enabled)
						graphics.DrawString(si.Text, si.Font, System.Drawing.Brushes.Blue, (float)((int)si.Position.x), (float)((int)si.Position.y));
					else
						graphics.DrawString(si.Text, si.Font, System.Drawing.Brushes.Gray, (float)((int)si.Position.x), (float)((int)si.Position.y));

					// Update the size of the item to stay consistent.
					var fSize = graphics.MeasureString(si.Text, si.Font);
					// The measured size is stored back on the item, so its size reflects the last
					// render.
					si.Size = new Vector2(fSize.Width, fSize.Height);
				}
			}

			graphics.Dispose();
		}

		/// <summary>
		/// Sets the caption.
		/// </summary>
		private void SetCaption()
		{
			// Before InitLayout has run, the frame is not rebuilt, so designer-time World values
			// are only stored.
			if (this.layoutInit == false)
			{
				// Add a default frame.
				Vector2List arFrame = new Vector2List(4);
				arFrame.Add(new Vector2(0.0, 0.0));
				arFrame.Add(new Vector2(this.world.x, 0.0));
				arFrame.Add(new Vector2(this.world.x, this.world.y));
				arFrame.Add(new Vector2(0.0, this.world.y));

				var poly = new Poly2(arFrame);
				if (this.origin != null)
				{
					// The frame is a rectangle of world size centred on the origin. For example,
					// an origin of (5, 5) with a 10 by 10 world gives a frame from (0, 0) to (10,
					// 10).
					double dTransX = this.origin.x - 0.5 * this.world.x;
					double dTransY = this.origin.y - 0.5 * this.world.y;
					poly.Translate(dTransX, dTransY);
				}

				this.baseSketch = new SketchPolygon(this, poly);
				var transform = this.baseSketch.SetTransformation(this.virtualSize);
			}
		}

		/// <summary>
		/// Initializes the layout of the control.
		/// </summary>
		protected override void InitLayout()
		{
			// The virtual size starts equal to the client size; the VirtualSize setter can later
			// enlarge it for scrolling.
			this.virtualSize = this.Size;
			// From here on, World setters rebuild the base frame.
			this.layoutInit = false;

			// Add a default frame.
			var verts = new Vector2List(4);
			int i0 = verts.Add(new Vector2(0.0, 0.0));
			int i1 = verts.Add(new Vector2(1.0, 0.0));
			int i2 = verts.Add(new Vector2(1.0, 1.0));
			int i3 = verts.Add(new Vector2(0.0, 1.0));

			var poly = new Poly2(verts);
			// The property setter is used so the transformation is applied against the new virtual
			// size.
			this.BaseSketch = new SketchPolygon(this, poly);

			base.InitLayout();
		}

		/// <summary>
		/// Rasies the <seealso cref="System.Windows.Forms.Control.Paint"/> event.
		/// </summary>
		/// <param name="e">The event data.</param>
		protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
		{
			// Clear this control.
			e.Graphics.Clear(this.BackColor);

			// This is required to create a transparent area in the ScrollableMetafileControl.
			this.CreateFixedBitmap();

			// Draw the saved bitmap.
			e.Graphics.DrawImage(this.bmpFixed, this.AutoScrollPosition.X, this.AutoScrollPosition.Y);

			// Draw a clearly visible border around the grace window (if sketch is not scrolled).
			if (this.position == this.AutoScrollPosition)
			{
				// The border is drawn only when the scroll position is unchanged since the last
				// paint, so it disappears once the view is scrolled.
				Rectangle rect = new Rectangle(0, 0, this.Size.Width, this.Size.Height);
				ControlPaint.DrawBorder3D(e.Graphics, rect, Border3DStyle.Flat);
				this.position = this.AutoScrollPosition;
			}
		}

		/// <summary>
		/// Fires if a mouse button was clicked.
		/// </summary>
		/// <param name="sender">The sender object.</param>
		/// <param name="e">The event data.</param>
		protected void Sketch_MouseDown(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Only the topmost hit item reacts to the click.
			SketchItem si = this.FindSketchItem(e.X, e.Y);
			if (si != null)
			{
				// We need a control object or a user primitive.
				if (si.Control == null && si.Tag == null) return;

				// A specific page of a shown dialog was clicked, i.e. the page will be activated.
				if (si.Control is Brivelin.CyGUI.Base.CyUserDialogPage)
				{
					try
					{
						var page = si.Control as Brivelin.CyGUI.Base.CyUserDialogPage;
						var node = page.PageNode;
						// Selecting a dialog page goes through its parent's container. The catch
						// covers a null node or parent, and the click is always consumed here.
						if (node.Parent.DialogPage != null)
							node.Parent.DialogPage.PageNode.DialogPageContainer.SelectedPageNode = node;
					}
					catch (Exception ex)
					{
						Logging.Log(this, "Failed to activate the selected item.", ex, LoggingType.Error);
					}
					return;
				}

				// Activate the tab page if the item is part of a 'CyTabControl' and it has not been activated.
				if (si.Control != null)
				{
					// The tab is switched before focusing, because a control on an inactive tab
					// page cannot take focus.
					if (si.Control.Parent is System.Windows.Forms.TabPage)
					{
						var page =	si.Control.Parent as System.Windows.Forms.TabPage;
						var control = page.Parent as System.Windows.Forms.TabControl;
						if (page != null && control != null)
							control.SelectedTab = page;
					}
				}

				// Control was clicked, so focus that control.
				if (si.Control != null) si.Control.Focus();

				// Set the selected index of a combo box that has been clicked.
				if (si.ControlListIndex >= 0) si.ControlSelectedIndex = si.ControlListIndex;

				// Subscribers are notified after focus and selection have changed.
				this.OnItemClicked(si);
				this.Invalidate();
			}
		}

		/// <summary>
		/// Fires if a mouse button was moved.
		/// </summary>
		/// <param name="sender">The sender object.</param>
		/// <param name="e">The event data.</param>
		protected void Sketch_MouseMove(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// A dialog page sets its tip text and then falls through to the hand cursor below,
			// because it has a control.
			SketchItem si = this.FindSketchItem(e.X, e.Y);
			if (si != null)
			{
				// Control references a dialog page, so we show the corresponding '.Text' text,
				// which is usually the command name of the underlying task.
				if (si.Control is Brivelin.CyGUI.Base.CyUserDialogPage)
				{
					try
					{
						var page = si.Control as Brivelin.CyGUI.Base.CyUserDialogPage;
						if (page != null) this.toolTip1.SetToolTip(this, page.Text);
					}
					catch (Exception ex)
					{
						Logging.Log(this, "No tool tip text could be assigned.", ex, LoggingType.Error);
					}
				}

				// See if a valid action could be performed: A control is assigned or a user primitive. Otherwise
				// take the tool-tip text of the primitive if available.
				if (si.Control != null || si.Tag != null)
				{
					this.Cursor = Cursors.Hand;
					return;
				}

				// An item with neither a control nor a tag shows its element's tip text but keeps
				// the default cursor.
				if (si.Control == null && si.Element.ToolTipText != null)
				{
					this.toolTip1.SetToolTip(this, si.Element.ToolTipText);
					this.Cursor = Cursors.Default;
					return;
				}
			}

			// When nothing applies, all tips are removed, so stale text does not remain.
			this.Cursor = Cursors.Default;
			this.toolTip1.RemoveAll();
		}

		#region Properties

		/// <summary>
		/// Gets or sets the base polygon of this control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public SketchPolygon BaseSketch
		{
			get { return this.baseSketch; }
			set
			{
				this.baseSketch = value;
				// A null value clears the base and skips setting the transformation.
				if (this.baseSketch != null) 
					this.baseSketch.SetTransformation(this.virtualSize);
			}
		}

		/// <summary>
		/// Gets the number of elements of this sketch.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public int ItemCount
		{
			get { return this.sketchItemList.Count; }
		}

		/// <summary>
		/// Gets the list of primitives.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public SketchItemList ItemList
		{
			get { return this.sketchItemList; }
		}

		/// <summary>
		/// Gets or sets the virtual (absolute) size of the control, i.e. the accessible area.
		/// </summary>
		[System.ComponentModel.Category("Sketch"), System.ComponentModel.Description("The virtual size of the control which may be larger than 'Size'."), System.ComponentModel.Browsable(true)]
		public System.Drawing.Size VirtualSize
		{
			get { return this.virtualSize; }
			set
			{
				this.virtualSize = value;
				// Setting AutoScrollMinSize is what makes the area beyond the client size
				// reachable by scrolling.
				this.AutoScrollMinSize = this.virtualSize;
			}
		}

		/// <summary>
		/// Gets or sets the world width of the control.
		/// </summary>
		[System.ComponentModel.Category("Sketch"), System.ComponentModel.Description("The world width of the control."), System.ComponentModel.Browsable(true)]
		[System.ComponentModel.DefaultValue(1.0)]
		public double WorldWidth
		{
			// Width and height is used to set the scale for both dimensions.
			get { return this.world.x; }
			set
			{
				this.world.x = value;
				this.SetCaption();
			}
		}

		/// <summary>
		/// Gets or sets the world height of the control.
		/// </summary>
		[System.ComponentModel.Category("Sketch"), System.ComponentModel.Description("The world height of the control."), System.ComponentModel.Browsable(true)]
		[System.ComponentModel.DefaultValue(1.0)]
		public double WorldHeight
		{
			get { return this.world.y; }
			set
			{
				this.world.y = value;
				this.SetCaption();
			}
		}

		/// <summary>
		/// Gets or sets the world origin of the control.
		/// </summary>
		[System.ComponentModel.Category("Sketch"), System.ComponentModel.Description("The world origin of the control."), System.ComponentModel.Browsable(true)]
		[System.ComponentModel.DefaultValue((string)null)]
		public Vector2 WorldOrigin
		{
			get { return this.origin; }
			set
			{
				this.origin = value;
				this.SetCaption();
			}
		}

		/// <summary>
		/// Gets the plane/sketch control name of the unit used for this sketch.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public String UnitName
		{
			get { return this.nameUnit; }
		}

		/// <summary>
		/// Gets the unit factor of the unit used for this sketch between actual and presentation values.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public double UnitFactor
		{
			get { return this.factorUnit; }
		}

		/// <summary>
		/// Gets or sets the number of decimal places for the separator ruler.
		/// </summary>
		[System.ComponentModel.Category("Sketch"), System.ComponentModel.Browsable(true), System.ComponentModel.Description("The number of decimal places to be shown."), System.ComponentModel.DefaultValue(2)]
		public int DecimalPlaces
		{
			get { return this.decimals; }
			set { this.decimals = value; } 
		}
		#endregion

		#region Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);

			this.SuspendLayout();

			// toolTip1
			this.toolTip1.AutoPopDelay = 5000;
			this.toolTip1.InitialDelay = 0;
			this.toolTip1.ReshowDelay = 100;
			this.BackColor = Color.White;

			// register event handlers
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.Sketch_MouseDown);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.Sketch_MouseMove);

			this.ResumeLayout(false);
		}
		#endregion

		#region ISketchDynamic Members

		/// <summary>
		/// This is an explicit interface implementation, so ISketchDynamic callers get the
		/// control's client size.
		/// </summary>
		System.Drawing.Size ISketchDynamic.Size
		{
			get { return Size; }
		}

		#endregion
	}
}
