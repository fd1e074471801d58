/*
 * Renders a psi detail's geometry inside a user control, using a RenderSqueezer of its own.
 * DataModified finds the PsiDetailView that hosts the control and builds the renderer sized to the
 * control. It takes the scale and foil from the main 2D view, hides every type, then lets
 * PMEventHandler subscribers switch visibility back on. OnPaint draws the renderer through an
 * off-screen bitmap. The selection and update methods forward to the renderer's ViewMan and do
 * nothing until a renderer exists.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo;

using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Utils;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix {
	/// <summary>
	/// A control to display the geometry of the psiRoom/all Rooms.
	/// </summary>
	internal class L2DView:UserControl {
		public delegate void PMEvent (Visibility/*!*/visi, PsiDetailProperties/*!*/psiProps);
		public event PMEvent PMEventHandler;
		public delegate void NewViewHandler(PsiDetailView/*!*/newView);
		/// <summary>Raised when the view is built anew for the dialog's detail.</summary>
		public event NewViewHandler NewView;
		
		private RenderSqueezer viewDE;
		private System.ComponentModel.IContainer components;

		public L2DView() {
			InitializeComponent();
		}
		
		protected override void OnPaint(PaintEventArgs e) {
			try {
				base.OnPaint(e);
				// Builds the renderer on first paint in case InitLayout ran before the control was
				// hosted in a PsiDetailView.
				if (viewDE==null) { bool ok = DataModified(); }		// first init...
				if (viewDE!=null) {
					if (e.ClipRectangle.Width<1 || e.ClipRectangle.Height<1) {
						return;										// invalid clipping, nothing todo...
					}
					// The bitmap has the clip size and is shifted to the clip's place, so the
					// invalidated part is rendered into an off-screen image and copied in one step.
					using (Bitmap bmp=new Bitmap(e.ClipRectangle.Width, e.ClipRectangle.Height)) {
						Graphics g = Graphics.FromImage(bmp);
						Rectangle rect = e.ClipRectangle;
						g.TranslateTransform(-rect.X, -rect.Y);
						using (Brush bkgBrush=new SolidBrush(Color.White)) {
							g.FillRectangle(bkgBrush, rect);
						}
						viewDE.Draw(g);
						e.Graphics.DrawImageUnscaled(bmp, rect.X, rect.Y);
					}
				}
			} catch (Exception exc) {
				Logging.Log(this, exc.StackTrace, LoggingType.Error);
			}
		}

		protected override void InitLayout() {
			DataModified();
			base.InitLayout();
		}

		/// <summary>
		/// Neuzeichnen wegen neuer Daten
		/// </summary>
		public bool DataModified() {
			PsiDetailView psiDetailView;
			Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement psiDetailElement;
			ViewMap2D viewMap2D;
			ViewMan2D viewMan2D;
			BBox3/*!*/ box=null;
			try {
				psiDetailView = PsiDetailView.FromControl(this);
				if (psiDetailView==null) { return false; }
				if (viewDE!=null) {
					// A rebuild happens only when width or height differs by at least one pixel;
					// returning false here also keeps the SizeChanged handler from refreshing.
					if (Math.Abs(viewDE.DrawRectangle.Width-this.Size.Width)<1 && Math.Abs(viewDE.DrawRectangle.Height-this.Size.Height)<1) {
						return false;		// size unchanged, nothing todo...
					}
				}
				psiDetailElement = psiDetailView.PsiDetailElement;
				IView view = psiDetailView.View;
				viewMap2D = view.ViewMap as ViewMap2D;
				viewMan2D = view.ViewMap.ViewMan as ViewMan2D;

				BBox2/*!*/ r = psiDetailElement.BoundContur[0].GetBBox();
				// The padding is 5% of the contour's width and is applied on all four sides.
				// Example: x from 0 to 2 gives delta 0.1 and a box from -0.1 to 2.1, with y padded
				// by the same 0.1.
				double delta = (r.max.x-r.min.x)*0.05;
				box = new BBox3(new Vector3(r.min.x-delta, r.min.y-delta, 0), new Vector3(r.max.x+delta, r.max.y+delta, 0));

				int w = this.Size.Width;
				int h = this.Size.Height;
				viewDE = new RenderSqueezer(box, new Rectangle(0, 0, w, h), viewMap2D.ViewFoil);
				
				viewDE.ViewMan.Scale = viewMan2D.Scale;

				Visibility visi = viewDE.ViewMan.ViewVisibilities;
				// All types are hidden first, so only the types a PMEventHandler subscriber
				// enables get drawn; with no subscriber, nothing is visible.
				visi.SetNoTypesVisible();
				if (PMEventHandler!=null) {
					PMEventHandler(visi, psiDetailElement.PsiProps);
				}

				foreach(BaseObject bo in viewMap2D.ViewFoil.BaseObjectList) {
					viewDE.ViewMan.InsertRepresentation(bo);
				}
				viewDE.ViewMap.ShowAll();
				if (NewView!=null) {
					NewView(psiDetailView);
				}
				return true;
			} catch {
				return false;
			}
		}

		public BaseObject Selected(BaseObject bo) {
			if (viewDE==null) { return null; }
			bo.Select(viewDE.ViewMan);
			return bo;
		}
		
		public void Deselected(BaseObject bo) {
			if (viewDE==null) { return; }
			bo.Deselect(viewDE.ViewMan);
		}

		public void Modified(BaseObject bo) {
			if (viewDE==null) { return; }
			// Removing before inserting keeps the old representation from staying next to the new
			// one.
			viewDE.ViewMan.RemoveBaseObject(bo, false);
			viewDE.ViewMan.InsertRepresentation(bo);
		}

		public void View2DInserted(BaseObject bo) {
			if (viewDE==null) { return; }
			viewDE.ViewMan.RemoveBaseObject(bo, false);
			// Unlike Modified, this inserts through the object's own Insert2DRep instead of
			// InsertRepresentation.
			bo.Insert2DRep(viewDE.ViewMan);
		}

		public void View2DUpdate(BaseObject bo) {
			if (viewDE==null) { return; }
			// Only removes the representation; nothing is inserted again here.
			viewDE.ViewMan.RemoveBaseObject(bo, false);
		}

		public void View2DRemoved(BaseObject bo) {
			if (viewDE==null) { return; }
			viewDE.ViewMan.RemoveBaseObject(bo, false);
		}
		
		private void L2DView_Resize(object sender, EventArgs e) {
		}
		
		private void L2DView_SizeChanged(object sender, EventArgs e) {
			// Repaints only when DataModified actually rebuilt the renderer for the new size.
			if (DataModified()) {
				Refresh();
			}
		}
		
		protected override void Dispose(bool disposing) {
			if(disposing) {
				if(components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary> 
		private void InitializeComponent() {
			this.SuspendLayout();
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "L2DView";
			this.Size = new System.Drawing.Size(366, 364);
			this.Resize += new System.EventHandler(this.L2DView_Resize);
			this.SizeChanged += new System.EventHandler(this.L2DView_SizeChanged);
			this.ResumeLayout(false);
		}
	}
}
