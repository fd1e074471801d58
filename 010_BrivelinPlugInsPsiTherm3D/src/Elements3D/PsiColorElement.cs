/*
 * Draws the fill colour of the parent Plot2DElement's plot in 2D views and has no 3D
 * representation. Insert2DRep asks the parent plot for the element list that belongs to the
 * current view manager and wraps it in a V2DPsiTherm3D object that draws only filled colour, using
 * the plot's transparency. Rotating and mirroring add an undo entry and then remove and re-insert
 * the element's view representation so that the views redraw. The same modifications as for the
 * other plot elements are rejected through IsMutableBy. Its outline is taken from the parent plot.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;


using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	[Serializable]
	public class PsiColorElement : AECElement, ICloneable, global::System.Runtime.Serialization.ISerializable, IPsiTherm3DElement, IPsiTherm3DPlotElement
	{
		PlotElementList ownPlot;
		#region Construction and Destruction
		/// <summary>
		/// The properties argument is not stored; only the drawing priority is set, to 7 here
		/// compared with 20 for the print box.
		/// </summary>
		public PsiColorElement(Document doc, PsiColorProperties properties)
			: base(doc)
		{
			this.DrawingPriority = 7;
		}
		public PsiColorElement(PsiColorElement source)
			: base(source)
		{
		}
		protected PsiColorElement(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{

		}
		#endregion

		public PlotElementList OwnPlot
		{
			get { return ownPlot; }
			set { ownPlot = value; }
		}

		#region ICloneable Members
		public override object Clone()
		{
			return new PsiColorElement(this) { objectGuid = Guid.NewGuid() };
		}
		#endregion

		public override bool SaveToSymbolFile
		{
			get { return false; }
		}

		public override bool IsMutableBy(Modifications modification)
		{
			if (CyUtil.FlagSet.AnyFlagsSet(modification, Modifications.MovedAlone | Modifications.Resized | Modifications.Rotated | Modifications.Mirrored | Modifications.SurfacesChanged))
			{
				return false;
			}
			return true;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{

		}

		#region Transformation
		/// <summary>
		/// called when object is moved programmatically
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// Only an undo entry is recorded and no translation is applied; the 2D drawing is
			// derived from the parent plot.
			if (createUndoEntry)
			{
				this.Document.DocUndoManager.AddElement(this);
			}
		}

		/// <summary>
		/// called when object is rotated programmatically
		/// </summary>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			// The undo entry must be taken before the view representation is removed and
			// re-inserted, so that undo captures the earlier state.
			if (createUndoEntry)
			{
				this.Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.ObjectModified, this, ResourceHelper.GetString("PsiTherm_3D.PsiColorElement.UI.UndoRedoName"));
			}

			// remove the current ViewMan rep
			this.Document.ViewManRemove(this, true);
			// redraw the new ViewMan rep
			this.Document.ViewManInsert(this, true);
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			if (createUndoEntry)
			{
				this.Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.ObjectModified, this, ResourceHelper.GetString("PsiTherm_3D.PsiColorElement.UI.UndoRedoName"));
			}

			// The mirror matrix is built here, but only the remove-and-reinsert step below affects
			// the views.
			Matrix4 m = new Matrix4();
			m.InitMirrored(center, axis);

			// remove and redraw the new ViewMan rep
			this.Document.ViewManRemove(this, true);
			this.Document.ViewManInsert(this, true);
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}
		#endregion

		#region Geometry
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// An element whose view-specific flag differs from what the view manager prefers
				// is not drawn in that view.
				if (viewMan.PrefersViewSpecific)
				{
					if (!this.IsViewSpecific)
						return;
				}
				else
				{
					if (this.IsViewSpecific)
						return;
				}

				// Nothing is drawn unless the parent is a plot whose properties ask for a fill
				// colour.
				Plot2DElement plot = this.Parent as Plot2DElement;
				if (plot == null)
					return;

				if (!plot.Plot2DProps.DrawFillColor)
					return;

				// The plot supplies the element list for this particular view manager; a null list
				// means nothing is drawn.
				var eList = plot.OwnPlotForViewManager(viewMan);
				if (eList != null)
				{
					global::Brivelin.PlugIns.PsiTherm3D.V2D.V2DPsiTherm3DProperties specProps = new global::Brivelin.PlugIns.PsiTherm3D.V2D.V2DPsiTherm3DProperties();
					// FEM element outlines are switched off and the fill colour is switched on, so
					// this object contributes only the colour fill at scale 1.0, with the plot's
					// transparency factor.
					specProps.elementScale = 1.0;
					specProps.drawFEMElements = false;
					specProps.drawFillColor = true;
					specProps.fillColorTrans = plot.Plot2DProps.DrawFillTransparentFactor;
					// The object is visible, draws its outline, and clears openings in the fill.
					global::Brivelin.PlugIns.PsiTherm3D.V2D.V2DPsiTherm3D T3DobjekTemp = new global::Brivelin.PlugIns.PsiTherm3D.V2D.V2DPsiTherm3D(viewMan, eList, (Brivelin.PlugIns.PsiTherm3D.V2D.V2DPsiTherm3DProperties)specProps, CyCore.V2D.V2DObjectBehaviorFlags.Visible | CyCore.V2D.V2DObjectBehaviorFlags.DrawOutline | CyCore.V2D.V2DObjectBehaviorFlags.DrawFillClearOpenings);
					viewMan.InsertV2DObject(this, T3DobjekTemp);
				}
			}
			catch (Exception ex)
			{
				// Drawing errors are logged so that a failed plot does not abort the view update.
				Logging.Log(this, ex.StackTrace);
			}
		}

		public override void ConstructSolidGeometry()
		{
			base.ConstructSolidGeometry();
		}
		/// <summary>
		/// Intentionally empty: this element has no 3D representation.
		/// </summary>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}


		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			// Returns null when the parent is not a Plot2DElement.
			return (this.Parent as Plot2DElement)?.GetPoly2D(viewMan);
		}
		#endregion

		#region IReconstructReferences members
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
		}
		#endregion

		protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
		{
			base.OnDocumentBaseObjectModified(sender, eventArgs);
		}

		public override object CloneUndo()
		{
			return new PsiColorElement(this);
		}

		#region IUICanCreateDialogPages members
		public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Without a page dialog no pages are prepared and null is returned.
			if (args.PageDialog == null) 
				return null;
			((System.Windows.Forms.Control)args.PageDialog).Text = ResourceHelper.GetString("PsiTherm_3D.PsiColorElement.UI.UndoRedoName");
			System.Collections.IList arrayList = this.AddDialogPages(args);
			args.PageDialog.DataEventHandling = Brivelin.CyGUI.Base.PageEventHandlingType.AfterDataChange;
			return arrayList;
		}
		#endregion

		public override void GetObjectData(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
		{
			// The version is set before the base writes the object data, so version 1 is what gets
			// stored.
			this.ObjectVersion = 1;
			base.GetObjectData(info, context);
		}

		#region IPsiTherm3D Members
		public bool IsPartOfPsiTherm
		{
			get { return true; }
		}
		#endregion

		#region IPsiTherm3DPlotElement Members
		public bool IsPlotElement
		{
			get { return true; }
		}
		#endregion
	}
}
