using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;
using DraraLio.Fem2DHeat.Plot;
using Brivelin.PlugIns.PsiTherm.V2D;
using Brivelin.CyCore.V2D;
using Brivelin.PlugIns.PsiTherm.Views;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	/// <summary>
	/// Colorfield for PsiTherm
	/// </summary>
	[Serializable]
	public class PsiColorElement : AECElement
										 , ICloneable, ISerializable, IPsiThermElement
	{
		/// <summary>
		/// Plot drawn by this field when set. When it is null, the plot is taken from the parent
		/// detail element instead.
		/// </summary>
		private PlotElementList ownPlot = null;
		/// <summary>
		/// Fill transparency used only when there is no parent detail element. With a parent, the
		/// parent's setting takes precedence.
		/// </summary>
		private double ownDrawFillTransparentFactor = 1.0;

		public PsiColorElement(Document doc, PsiColorProperties properties)
			: base(doc)
			{
			// The view draws this element in the order given by its drawing priority.
			DrawingPriority = DrawingPriorities.OrderedByDrawingPriority;
		}

		/// <summary>
		/// Copying initializing a new instance of the <see cref="PsiColorElement"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public PsiColorElement(PsiColorElement source)
			: base(source)
		{
			ownPlot = source.ownPlot;
			ownDrawFillTransparentFactor = source.ownDrawFillTransparentFactor;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="PsiColorElement"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected PsiColorElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		public PlotElementList OwnPlot
		{
			get { return ownPlot; }
			set { ownPlot = value; }
		}

		public double OwnDrawFillTransparentFactor
		{
			get { return ownDrawFillTransparentFactor; }
			set { ownDrawFillTransparentFactor = value; }
		}

		/// <summary>
		/// Produces a clone and assignes a new objectGuid and returns the cloned object.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			// The copy gets a fresh guid so it is a separate object in the document. CloneUndo
			// keeps the guid, so undo restores the same object.
			PsiColorElement rv = new PsiColorElement(this);

			// construct new Guid
			rv.objectGuid = Guid.NewGuid();

			return rv;
		}

		/// <summary>
		/// Returns whether the modifcation may be applied by the user to this object.
		/// </summary>
		/// <param name="modification">The modification.</param>
		/// <returns></returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// Any move-related or resize-related modification is refused. All other modifications
			// are allowed.
			if (Brivelin.PrilaZo.FlagSet.AnyFlagsSet(modification, Modifications.AnyMoveRelated))
				return false;

			if (Brivelin.PrilaZo.FlagSet.AnyFlagsSet(modification, Modifications.AnyResizeRelated))
				return false;

			return true;
		}

		/// <summary>
		/// Called when document modifies a object.
		/// </summary>
		/// <param name="eventArgs">The event args.</param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		/// <summary>
		/// Moves the specified translation.
		/// </summary>
		/// <param name="translation">The translation.</param>
		/// <param name="createUndoEntry">if set to <c>true</c> [create undo entry].</param>
		public override void Move(Brivelin.CyMath.Vector3 translation
								, bool createUndoEntry)
		{
			// add to undo-stack
			if (createUndoEntry)
			{
				bool added = Document.DocUndoManager.AddElement(this);
			}
		}

		/// <summary>
		/// Rotates the specified center.
		/// </summary>
		/// <param name="center">The center.</param>
		/// <param name="axis">The axis.</param>
		/// <param name="angle">The angle.</param>
		/// <param name="createUndoEntry">if set to <c>true</c> [create undo entry].</param>
		public override void Rotate(Brivelin.CyMath.Vector3 center
									, Brivelin.CyMath.Vector3 axis
									, double angle
									, bool createUndoEntry)
		{
			// add to undo-stack
			if (createUndoEntry)
			{
				bool added = Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.Element_Undo
															, this
															, ResourceHelper.GetString("sRotate"));
			}

			// document manager

			Document.ViewManRemove(this, true);
			// Removing and then re-inserting into the view managers rebuilds the view
			// representation after the change.
			Document.ViewManInsert(this, true);
		}

		/// <summary>
		/// Mirrors the specified center.
		/// </summary>
		/// <param name="center">The center.</param>
		/// <param name="axis">The axis.</param>
		/// <param name="createUndoEntry">if set to <c>true</c> [create undo entry].</param>
		public override void Mirror(Brivelin.CyMath.Vector3 center
									, Brivelin.CyMath.Vector3 axis
									, bool createUndoEntry)
		{
			// add to undo-stack
			if (createUndoEntry)
			{
				bool added = Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.Element_Undo
															, this
															, ResourceHelper.GetString("sRotate"));
			}

			Matrix4 m = new Matrix4();
			m.InitMirrored(center, axis);

			// document manager

			Document.ViewManRemove(this, true);
			Document.ViewManInsert(this, true);
		}

		/// <summary>
		/// Mirrors the specified plane.
		/// </summary>
		/// <param name="plane">The plane.</param>
		/// <param name="createUndoEntry">if set to <c>true</c> [create undo entry].</param>
		public override void Mirror(Plane plane
									, bool createUndoEntry)
		{
			// not in a 2D-View
		}

		/// <summary>
		/// Transforms the specified matrix.
		/// </summary>
		/// <param name="matrix">The matrix.</param>
		/// <param name="createUndoEntry">if set to <c>true</c> [create undo entry].</param>
		public override void Transform(Brivelin.CyMath.Matrix4 matrix
									  , bool createUndoEntry)
		{
		}

		/// <summary>
		/// Inserts the V2D structure for a 2D view.
		/// </summary>
		/// <param name="viewMan">The viewMan.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// The field is inserted only when the view's view-specific preference matches this
				// element's flag. On a mismatch nothing is inserted.
				if ((viewMan.PrefersViewSpecific == true && IsViewSpecific == true) ||
					(viewMan.PrefersViewSpecific == false && IsViewSpecific == false))
				{
					PsiDetailElement ownParent = PsiDetailElement.GetParentFromPlotElement(this);
					// With neither a parent detail nor an own plot there is nothing to draw.
					if (ownParent == null && ownPlot == null)
						return;

					// An own plot takes precedence over the parent's FEM plot.
					PlotElementList actPlot = ownPlot;
					if (actPlot == null && ownParent != null)
						actPlot = ownParent.GetFemPlot();

					if (actPlot != null)
					{
						V2DPsiThermProperties V2DPsiThermProps = new V2DPsiThermProperties();

						// Only the colour fill is drawn. FEM elements and isotherms are switched
						// off, so this element shows just the coloured field.
						V2DPsiThermProps.elementScale = 1.0;
						V2DPsiThermProps.drawFEMElements = false;

						V2DPsiThermProps.drawFillColor = true;
						if (ownParent != null)
							V2DPsiThermProps.fillColorTrans = ownParent.PsiProps.DrawFillTransparentFactor;
						else
							V2DPsiThermProps.fillColorTrans = ownDrawFillTransparentFactor;

						V2DPsiThermProps.drawIsotherms = false;

						V2DPsiTherm V2DPsiThermObj = new V2DPsiTherm(actPlot, V2DPsiThermProps
																	 , V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.MouseSensitive | V2DObjectBehaviorFlags.Saveable);

						// The inserted object is mouse-sensitive and saveable, per the flags given
						// to it above.
						viewMan.InsertV2DObject(this, V2DPsiThermObj);
					}
				}
				return;
			}
			catch (Exception e)
			{
				// An exception is logged at debug level, and the element is left out of the view
				// rather than breaking the redraw.
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Constructs the cached solid geometry.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			base.ConstructSolidGeometry();
		}

		/// <summary>
		/// Inserts the 3D.
		/// </summary>
		/// <param name="viewMan">The view man.</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		/// <summary>
		/// Gets the PolyLines of a object which defines it geometric representation in
		/// a 2D orthogonal view.
		/// </summary>
		/// <param name="viewMan">The View manager.</param>
		/// <returns></returns>
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			// An outline needs both a parent detail and an own plot. The parent's outline is then
			// reused as this field's outline.
			PsiDetailElement ownParent = this.Parent as PsiDetailElement;
			if (ownParent == null)
				return null;

			if (ownPlot == null)
				return null;

			// A temperature span below 0.001 counts as a flat field and yields no outline. For
			// example, min 20.0 and max 20.0005 give a span of 0.0005.
			if (ownPlot.maxT - ownPlot.minT < 0.001f)
				return null;

			return ownParent.GetPoly2D(viewMan);
		}

		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
		}

		#region Events

		/// <summary>
		/// Called when a base object is modified.
		/// </summary>
		/// <param name="sender">The object which sends the message.</param>
		/// <param name="eventArgs">The event args.</param>
		protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
		{
			base.OnDocumentBaseObjectModified(sender, eventArgs);
		}
		#endregion

		#region BaseObject Members

		/// <summary>
		/// Clone the object for undo/redo operations.
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			// Undo copies keep the same guid, unlike Clone.
			return new PsiColorElement(this);
		}
		#endregion

		#region ICyDialogPageProvider-Member

		/// <summary>
		/// Prepares the page dialog.
		/// </summary>
		/// <param name="args">The args.</param>
		public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Without a page dialog there is nothing to prepare, so null is returned.
			if (args.PageDialog == null)
				return null;
			args.PageDialog.Text = ResourceHelper.GetString("sRotate");

			System.Collections.IList dialogPages = AddDialogPages(args);

			// Event handling is set after the pages are added, so both page events and
			// property-value changes are handled.
			args.PageDialog.DataEventHandling = PageEventHandlingType.Page | PageEventHandlingType.PropertyValueChanged;

			return dialogPages;
		}

		#endregion

		#region ISerializable-Member

		/// <summary>
		/// Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"/> with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
		/// <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
		[System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags = System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// object version
			//
			// updated the value when something changed in the serialization context of this class

			ObjectVersion = 1;

			// then add base values
			base.GetObjectData(info, context);
		}
		#endregion

		#region IPsiThermElement-Member

		public bool IsPartOfPsiTherm
		{
			// The element always counts as part of PsiTherm.
			get { return true; }
		}

		public bool NewCalculationIsNecessary
		{
			// Changing this element never requires a new calculation.
			get { return false; }
		}

		#endregion
	}
}
