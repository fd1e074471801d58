using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.V2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath.Geo2D;
using System.Resources;
using Brivelin.CyGUI.Base;
using DraraLio.Fem2DHeat.Plot;
using Brivelin.CyCore.UndoRedo;
using A;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	/// <summary>
	/// Represents the heat flow arrows of a psi detail.
	/// </summary>
	[Serializable]
    public class HeatFlowArrowElement : AECElement, ICloneable, ISerializable, IPsiThermElement
	{
        #region Constructors
        /// <summary>
        /// Inits a new instance of the HeatFlowArrowElement class.
        /// </summary>
        /// <param name="doc">Document</param>
        /// <param name="properties">Properties.</param>
        public HeatFlowArrowElement(Document doc, HeatFlowArrowProperties properties) : base(doc)
		{
			this.DrawingPriority=17;
        }
        /// <summary>
        /// Inits a new instance of the HeatFlowArrowElement class from another instance.
        /// </summary>
        /// <param name="source">Source</param>
        public HeatFlowArrowElement(HeatFlowArrowElement source) : base(source)
		{
		}
		
		/// <summary>
		/// Inits a new instance of the HeatFlowArrowElement class. Only for Serialization.
		/// </summary>
		/// <param name="info">SerializationInfo.</param>
		/// <param name="context">StreamingContext</param>
        protected HeatFlowArrowElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
        #endregion

        #region Properties
        /// <summary>
        /// Only stored here. Insert2DRep draws from the parent's flow plot, not from this field.
        /// </summary>
        private PlotHeatFlow ownPlot;

        /// <summary>
        /// Gets or sets OwnPlot.
        /// </summary>
        public PlotHeatFlow OwnPlot
        {
            get { return ownPlot; }
            set { ownPlot = value; }
        }

        #endregion Properties

        #region BaseObject-Implementation
        /// <summary>
        /// Deep Copies the Element.
        /// </summary>
        /// <returns>Copy of this element.</returns>
        public override Object Clone()
        {
            // The copy gets a fresh objectGuid so it is a separate object in the document.
            // CloneUndo keeps the guid instead.
            return new HeatFlowArrowElement(this){objectGuid=Guid.NewGuid()};
        }

        /// <summary>
        /// Check if the geometry of the Element is mutable regarding specified modifications.
        /// </summary>
        /// <param name="modification">Modification that should now be applied.</param>
        /// <returns>True, if the element is mutable.</returns>
        public override bool IsMutableBy(Modifications modification)
        {
            // Any modification carrying one of these flag bits is refused before the second mask
            // is checked.
            const Modifications unmutableModifications = (Modifications)0xE0;
            if(FlagSet.AnyFlagsSet(modification, unmutableModifications))
                return false;

            // Modifications carrying any of these property flag bits are also refused. Everything
            // else is accepted.
            const Modifications activatablePropertyModifications = (Modifications)0xC300;

            if(FlagSet.AnyFlagsSet(modification, activatablePropertyModifications))
                return false;

            return true;
        }

        /// <summary>
		/// Update the modifed
		/// </summary>
		/// <param name="eventArgs">Event Arguments</param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

        /// <summary>
        /// Moves this element.
        /// </summary>
        /// <param name="translation">The translation vector.</param>
        /// <param name="createUndoEntry">True, if a undo entry should be created.</param>
        public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// Only records the undo entry. The element has no own position, because its drawing
			// comes from the parent detail.
			if (createUndoEntry == true)
			{
                Document.DocUndoManager.AddElement(this);
			}
		}

        /// <summary>
        /// Rotates this element.
        /// </summary>
        /// <param name="center">Center of the rotation.</param>
        /// <param name="axis">Rotation axis.</param>
        /// <param name="angle">Rotation angle in radians.</param>
        /// <param name="createUndoEntry">True, if a undo entry should be created.</param>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			if (createUndoEntry == true)
			{
				// Records the undo entry before the views are refreshed, so undo captures the
				// prior state.
				Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.RotateObject, this,
					ResourceHelper.GetString(TF.L(51985)));
			}

			// Removing and then reinserting forces Insert2DRep to run again. Reversing the order
			// would leave a duplicate representation.
			Document.ViewManRemove(this, true);
			Document.ViewManInsert(this, true);
		}

        /// <summary>
        /// Mirrors this element.
        /// </summary>
        /// <param name="center">Center of the mirroring.</param>
        /// <param name="axis">Mirror direction axis.</param>
        /// <param name="createUndoEntry">True, if a undo entry should be created.</param>
        public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			if (createUndoEntry == true)
			{
				Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.RotateObject, this,
					ResourceHelper.GetString(TF.L(51985)));
			}

			// The matrix is built but not applied to any geometry. Only the view refresh below has
			// an effect.
			Matrix4 scalemat = new Matrix4();
			scalemat.InitMirrored(center, axis);
			Document.ViewManRemove(this, true);
			Document.ViewManInsert(this, true);
		}

        /// <summary>
        /// Mirrors this element at the specified plane.
        /// </summary>
        /// <param name="plane">Mirror plane.</param>
        /// <param name="createUndoEntry">True, if a undo entry should be created.</param>
        public override void Mirror(Plane plane, bool createUndoEntry)
		{

		}

        /// <summary>
        /// Transforms this element according to the specified matrix.
        /// </summary>
        /// <param name="matrix">Transformation matrix.</param>
        /// <param name="createUndoEntry">True, if a undo entry should be created.</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{

		}

        /// <summary>
        /// Creates the 2D representation(s) and adds it to the view.
        /// </summary>
        /// <param name="viewMan">ViewMan2D to which the representation should be added.</param>
        public override void Insert2DRep(ViewMan2D viewMan)
		{
            // Any failure is logged rather than thrown, so one bad arrow element does not abort
            // drawing of the whole view.
            try
            {
                // Reset on every insert, matching the constructor, so the arrows keep their
                // drawing order relative to other plot layers.
                DrawingPriority = 17;

                // A view-specific element is drawn only in views that prefer view-specific
                // content, and a general element only in the others.
                if (viewMan.PrefersViewSpecific)
                {
                    if (IsViewSpecific == false)
                        return;
                }
                else
                {
                    if (IsViewSpecific == true)
                        return;
                }

                // With no parent detail or no computed flow plot, nothing is drawn and no error is
                // logged.
                PsiDetailElement parent = PsiDetailElement.GetParentFromPlotElement(this);
                if (parent == null)
                    return;
                PlotHeatFlow flow = parent.GetFlowPlot();
                if (flow == null)
                    return;
                // Settings for arrows only: mesh, fill colour and isotherms are off, so the arrows
                // overlay the other plot layers.
                V2DPsiThermProperties propesX = new V2DPsiThermProperties();
                propesX.elementScale = 1;
                propesX.drawFEMElements = false;
                propesX.drawFillColor = false;
                propesX.drawIsotherms = false;
                propesX.drawHeatFlowArrows = true;
                // The Undo and Destroy flags are handed to the view object, which then takes part
                // in undo and is disposed with the view.
                V2DPsiTherm v = new V2DPsiTherm(flow, propesX, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Undo | V2DObjectBehaviorFlags.Destroy);
                viewMan.InsertV2DObject(this, v);
            }
            catch (Exception error)
            {
                // Only the stack trace is logged. The exception message is not.
                Logging.Log(this, error.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Generates all the underlying Csg nodes for the geometric model of this element.
        /// </summary>
        public override void  ConstructSolidGeometry()
		{
            base.ConstructSolidGeometry();
        }
        /// <summary>
        /// Creates the 3D representation(s) and adds it to the view.
        /// </summary>
        /// <param name="viewMan">ViewMan3D to which the representation should be added.</param>
        public override void Insert3DRep(ViewMan3D viewMan)
		{
        }

        /// <summary>
        /// Gets the 2D projection of this element.
        /// </summary>
        /// <param name="viewMan">ViewMan2D</param>
        /// <returns>2D projection Poly2.</returns>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // Uses the direct Parent, unlike Insert2DRep, which uses GetParentFromPlotElement.
            // Returns null when there is no PsiDetailElement parent.
            PsiDetailElement parent = this.Parent as PsiDetailElement;
            if (parent == null)
                return null;
            return parent.GetPoly2D(viewMan);
        }

        /// <summary>
        /// Method called after ConstructSolidGeometry().
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
        }
        #endregion

        /// <summary>
        /// Method called, if the Document was modified.
        /// </summary>
        /// <param name="sender">Document that has been modified</param>
        /// <param name="eventArgs">Event Arguments, if available, else null.</param>
        protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
        {
            base.OnDocumentBaseObjectModified(sender, eventArgs);
        }

        /// <summary>
        /// Deep copy of this instance of HeatFlowArrowElement, invoked by CloneUndo
        /// </summary>
        /// <returns>Deep copy of this instance of HeatFlowArrowElement</returns>
        public override Object CloneUndo()
        {
            // Keeps the same objectGuid so undo restores the identical object.
            return new HeatFlowArrowElement(this);
        }
        /// <summary>
        /// Prepares the page dialogs - is called when the properties window is displayed.
        /// </summary>
        /// <param name="args">CyDialogPageArgs</param>
        /// <returns>An IList of AEC-DialogPages</returns>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Returns null when there is no page dialog, so the caller gets no pages at all.
            if(args.PageDialog==null)
                return null;
            args.PageDialog.Text = ResourceHelper.GetString(TF.L(51985));

            IList l= AddDialogPages(args);
            // Set after the pages are added, so every page returned here runs under ApplyData
            // handling.
            args.PageDialog.DataEventHandling = PageEventHandlingType.ApplyData;
            return l;
        }

        #region Is-Behavior

        /// <summary>
        /// Returns true.
        /// </summary>
        public bool IsPartOfPsiTherm
        {
            get { return true; }
        }
        #endregion Is-Behavior

        /// <summary>
        /// Always false, so editing this element never triggers a new calculation.
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get
            {
                return false;
            }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Set before the base call, so the stored version is always 1.
            this.ObjectVersion=1;
            base.GetObjectData(info, context);
        }
    }
}
