/*
 * Draws the finite-element net of a PsiTherm detail in 2D views. On insertion it finds the parent
 * detail element, takes its FEM plot and, unless the detail draws macro elements, wraps the plot
 * in a V2DPsiTherm object that shows only the mesh. It holds no geometry or data of its own: its
 * 2D outline comes from the parent detail, and it adds nothing to 3D views. IsMutableBy refuses
 * every listed geometry, move/rotate, drawing and applied-data flag. Move, Rotate and the
 * point-and-axis Mirror record undo entries, and the last two also remove and reinsert the element
 * in the view manager.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Serialization;
using Brivelin.MeltaBex;
using DLL_6946;
using Infragistics.Shared;

using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;

using Brivelin.PlugIns.PsiTherm.Resources;
using Brivelin.PlugIns.PsiTherm.V2D;


namespace Brivelin.PlugIns.PsiTherm.Elements
{
	[Serializable]
	public class PsiNetElement : AECElement, ICloneable, ISerializable, IPsiThermElement
	{

		/// <summary>
		/// Only the drawing priority is set here, to 19, on top of the base document setup.
		/// </summary>
		public PsiNetElement(Document doc, PsiNetProperties properties)
			: base(doc)
		{
			this.DrawingPriority = 19;
		}
		
		public PsiNetElement(PsiNetElement source)
			: base(source)
		{
		}
		
		protected PsiNetElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{

		}
		
		public override object Clone()
		{
			PsiNetElement ret = new PsiNetElement(this);
			// Clone gives the copy a new GUID, unlike CloneUndo, which returns the copy as the
			// copy constructor leaves it.
			ret.objectGuid = System.Guid.NewGuid();
			return ret;
		}


		#region IPsiTherm Member
		
		public bool IsPartOfPsiTherm
		{
			get
			{
				return true;
			}
		}

		public Boolean NewCalculationIsNecessary
		{
			get
			{
				return false;
			}
		}
		
		#endregion
		
		
		#region BaseObject Member
		
		/// <summary>
		/// Returns false as soon as any of the six listed flags is set in modification, and true
		/// for any combination of other flags.
		/// </summary>
		public override bool IsMutableBy (Modifications modification)
		{
			if (FlagSet.AnyFlagsSet(modification ,
			                        Modifications.BaseObjForceModifiableDirect |
			                        Modifications.Geometry3DModifiableDirect |
			                        Modifications.Geometry2DModifiableDirect|
			                        Modifications.CanBeMovedRotated) == true)
			{
				return false;
			}
			
			if (FlagSet.AnyFlagsSet(modification ,
			                        Modifications.DrawingModifiableDirect|
			                        Modifications.AppliedDataModifiableDirect) == true)
			{
				return false;
			}
			
			return true;
		}
		
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}
		
		public override void Move(Vector3 translation, Boolean createUndoEntry)
		{

			// The element is handed to the undo manager only when an undo entry is requested.
			if (createUndoEntry == true)
			{
				this.Document.DocUndoManager.AddElement(this);
			}
		}
		
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			if (createUndoEntry == true)
			{
				this.Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.GeometryChange, this, ResourceHelper.GetString(Strings.strBaseName));
			}
			// Removing and reinserting the element makes the view manager drop and rebuild its
			// representation.
			this.Document.ViewManRemove(this, true);
			this.Document.ViewManInsert(this, true);
		}
		
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			if (createUndoEntry == true)
			{
				this.Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.GeometryChange, this, ResourceHelper.GetString(Strings.strBaseName));
			}
			Matrix4 m4 = new Matrix4();
			m4.InitMirrored(center, axis);
			this.Document.ViewManRemove(this, true);
			this.Document.ViewManInsert(this, true);
		}
		
		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}
		
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}
		
		
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// The net is drawn only in views whose preference for view-specific objects
				// matches this element's flag.
				if (viewMan.PrefersViewSpecific != this.IsViewSpecific)
				{
					return;
				}
				// With no parent detail, or a FEM plot that is not a PlotElementList, nothing is
				// inserted.
				PsiDetailElement parent = PsiDetailElement.GetParentFromPlotElement(this);
				if (parent == null)
				{
					return;
				}
				PlotElementList plot = parent.GetFemPlot() as PlotElementList;
				if (plot != null)
				{
					// When the detail draws macro elements the net is left out. Otherwise the plot
					// is drawn at the detail's element scale with FEM elements shown, no fill
					// colour, fill transparency 1.0 and no isotherms.
					if (parent.PsiProps.DrawMacroElements == false)
					{
						V2DPsiThermProperties props2D = new V2DPsiThermProperties();
						props2D.elementScale = parent.PsiProps.GetElementScale();
						
						props2D.drawFEMElements = true;
						props2D.drawFillColor = false;
						props2D.fillColorTrans = 1.0f;
						props2D.drawIsotherms = false;
						
						V2DPsiTherm v2dplot = new V2DPsiTherm(plot, props2D, V2DObjectBehaviorFlags.Default);
						viewMan.InsertV2DObject(this, v2dplot);
					}
				}
			}
			catch (Exception Exc)
			{
				// A failure while building the plot is logged and not rethrown.
				Logging.Log(this, Exc.StackTrace);
			}
		}
		
		public override void ConstructSolidGeometry()
		{
			base.ConstructSolidGeometry();
		}
		
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}
		
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			// The outline is the parent detail's; without a PsiDetailElement parent the result is
			// null.
			PsiDetailElement parent = this.Parent as PsiDetailElement;
			if (parent == null)
			{
				return null;
			}
			return parent.GetPoly2D(viewMan);
		}
		
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
		}
		
		protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
		{
			base.OnDocumentBaseObjectModified(sender, eventArgs);
		}

		public override object CloneUndo()
		{
			return new PsiNetElement(this);
		}

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			#region code
			// With a page dialog present, its title is set, pages are added, and data is applied
			// through ApplyData event handling.
			if (args.PageDialog == null)
			{
				// allowed.
				return null;
			}

			args.PageDialog.Text = ResourceHelper.GetString(Strings.strBaseName);
			
			IList result = this.AddDialogPages(args);
			
			args.PageDialog.DataEventHandling = PageEventHandlingType.ApplyData;
			
			
			return result;
			#endregion
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The object version is set to 1 before the base call, so the base serialization sees
			// it.
			base.ObjectVersion = 1;
			base.GetObjectData(info, context);
		}
		
		
		#endregion
	}
}
