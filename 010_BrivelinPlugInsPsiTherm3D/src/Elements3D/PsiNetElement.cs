using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using DraraLio.Fem2DHeat.Plot;
using Brivelin.PlugIns.PsiTherm3D.V2D;
using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Collections.Generic;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    /// <summary>
    /// Summary description for PsiNetElement.
    /// </summary>
    [Serializable]
    public class PsiNetElement : AECElement, ICloneable, ISerializable, IPsiTherm3DElement, IPsiTherm3DPlotElement
    {
        //----------------------------------------
        // constructors / destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="T:PsiNetElement"/> class
        /// </summary>
        /// <param name="doc">The document</param>
        /// <param name="properties">The element properties</param>
        public PsiNetElement(Document doc, PsiNetProperties properties)
            : base(doc)
        {
            // PsiIsoElement uses the same drawing priority 9.
            DrawingPriority = 9;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:PsiNetElement"/> class
        /// </summary>
        /// <param name="source">The source element</param>
        public PsiNetElement(PsiNetElement source)
            : base(source)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:PsiNetElement"/> class
        /// </summary>
        /// <param name="info">The serialization info</param>
        /// <param name="context">The streaming context</param>
        protected PsiNetElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }

        //----------------------------------------
        // general operations

        /// <summary>
        /// Copies this element
        /// </summary>
        /// <returns>The copied element</returns>
        public override object Clone()
        {
            // A clone gets a fresh identity, so it is a separate object in the document. CloneUndo
            // keeps the identity instead.
            PsiNetElement clone = new PsiNetElement(this);
            clone.objectGuid = Guid.NewGuid();
            return clone;
        }

        /// <summary>
        /// Returns wheater this element is part of a PsiTherm2D Module
        /// </summary>
        public bool IsPartOfPsiTherm
        {
            get
            {
                // Always true.
                return true;
            }
        }

        /// <summary>
        /// Checks if there are any modifications affecting the element
        /// </summary>
        /// <param name="modification">The modification</param>
        /// <returns>True if mutable</returns>
        public override bool IsMutableBy(Modifications modification)
        {
            // Any of these four flags makes the element immutable. Every other modification is
            // accepted.
            if (FlagSet.AnyFlagsSet
                (modification,
                Modifications.FlipNormal |
                Modifications.FlipQuad |
                Modifications.Repaired |
                Modifications.AddedHole))
                return false;

            return true;
        }

        /// <summary>
        /// Updates the modification information
        /// </summary>
        /// <param name="eventArgs">The event arguments</param>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        /// <summary>
        /// Specifies whether this element is to be saved to the symbol file
        /// </summary>
        public override bool SaveToSymbolFile
        {
            // Never written to the symbol file.
            get { return false; }
        }

        //----------------------------------------
        // geometric operations

        /// <summary>
        /// Move the element
        /// </summary>
        /// <param name="translation">The translation vector</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            // Only the undo entry is recorded. The mesh drawing is derived from the parent plot.
            if (createUndoEntry)
            {
                bool hr = Document.DocUndoManager.AddElement(this);
            }
        }

        /// <summary>
        /// Rotate the element
        /// </summary>
        /// <param name="center">The center of the rotation</param>
        /// <param name="axis">The axis of the rotation</param>
        /// <param name="angle">The rotation angle</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Rotate(Vector3 center, Vector3 axis,
            double angle, bool createUndoEntry)
        {
            // add the element to the undo history
            if (createUndoEntry)
            {
                bool hr = Document.DocUndoManager.AddOneEntry
                    (CyCore.UndoRedo.UndoManager.UndoType.MODIFIED,
                    this, ResourceHelper.GetString(IDS.PsiControlProps));
            }

            // Removing before inserting rebuilds the 2D representation, so the element is not
            // inserted twice.
            Document.ViewManRemove(this, true); //V2D
            Document.ViewManInsert(this, true);
        }

        /// <summary>
        /// Mirrors the element
        /// </summary>
        /// <param name="center">The center of the mirroring</param>
        /// <param name="axis">The axis of the mirroring</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Mirror(Vector3 center, Vector3 axis,
            bool createUndoEntry)
        {
            // add the element to the undo history
            if (createUndoEntry)
            {
                bool hr = Document.DocUndoManager.AddOneEntry
                    (CyCore.UndoRedo.UndoManager.UndoType.MODIFIED,
                    this, ResourceHelper.GetString(IDS.PsiControlProps));
            }

            Matrix4 mat = new Matrix4();
            mat.InitMirrored(center, axis);

            // The 2D representation is rebuilt the same way as in Rotate.
            Document.ViewManRemove(this, true); //V2D
            Document.ViewManInsert(this, true);
        }

        /// <summary>
        /// Mirror a plane
        /// </summary>
        /// <param name="plane">The plane to be mirrored</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Mirror(Plane plane, bool createUndoEntry)
        {
        }

        /// <summary>
        /// Transform the element
        /// </summary>
        /// <param name="matrix">The transformation matrix</param>
        /// <param name="createUndoEntry">Specifies whether undos are created</param>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
        }

        //----------------------------------------
        // representation


        /// <summary>
        /// Inserts the 2D Representation
        /// </summary>
        /// <param name="viewMan">The 2D view manager</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                // The element is drawn only in views whose preference matches its IsViewSpecific
                // flag.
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


                // Draws the finite-element mesh of the parent plot. It draws nothing without a
                // Plot2DElement parent.
                Plot2DElement pe = Parent as Plot2DElement;
                if (pe == null) return;

                // The plot's DrawFEMElements setting controls the mesh. Isotherms are switched
                // separately by DrawIsotherms.
                if (!pe.Plot2DProps.DrawFEMElements) return;

                PlotElementList plElem = pe.OwnPlotForViewManager(viewMan);
                if (plElem != null)
                {
                    // Only mesh lines are drawn: no fill and no isotherms. The isotherms are drawn
                    // by PsiIsoElement.
                    V2DPsiTherm3DProperties prop = new V2DPsiTherm3DProperties();
                    prop.elementScale = 1.0;
                    prop.drawFEMElements = true;
                    prop.drawFillColor = false;
                    prop.fillColorTrans = 1;
                    prop.drawIsotherms = false;

                    // The object is redrawn on view changes, and its boundary is recalculated on
                    // zoom.
                    V2DPsiTherm3D v2dEleme = new V2DPsiTherm3D
                        (viewMan, plElem, prop, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.RedrawOnChangingView | V2DObjectBehaviorFlags.RecalcBoundaryOnZoom);
                    viewMan.InsertV2DObject(this, v2dEleme);
                }
            }
            catch (Exception err)
            {
                // Failures are only logged at silent debug level.
                Logging.Log(this, err.StackTrace, LoggingType.SILENT_DEBUG);
            }
        }
       
        /// <summary>
        /// Constructs the solid geometry
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            base.ConstructSolidGeometry();
        }

        /// <summary>
        /// Inserts the 3D Representation
        /// </summary>
        /// <param name="viewMan">The 3D view manager</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        /// <summary>
        /// Returns the Poly2 of the Element
        /// </summary>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // The outline comes from the parent plot. A parent that is not a Plot2DElement is
            // passed on as null.
            return (Parent as Plot2DElement)?.GetPoly2D(viewMan);
        }

        //----------------------------------------
        // event handlers

        /// <summary>
        /// Invoked before the solid of the element is to be reconstructed
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
        }

        /// <summary>
        /// Invoked after a base object has been modified in the document
        /// </summary>
        /// <param name="sender">The document</param>
        /// <param name="eventArgs">The event arguments</param>
        protected override void OnDocumentBaseObjectModified
            (Document sender, BaseObjectEventArgs eventArgs)
        {
            base.OnDocumentBaseObjectModified(sender, eventArgs);
        }

        /// <summary>
        /// Called when this element is to be stored to the undo history
        /// </summary>
        public override object CloneUndo()
        {
            // The undo copy keeps the same identity, so restoring it replaces this element.
            PsiNetElement undoClone = new PsiNetElement(this);
            return undoClone;
        }

        /// <summary>
        /// Called when the element is to be added a dialog page in order to 
        /// create dialog pages
        /// </summary>
        /// <param name="args">Additional arguments</param>
        /// <returns>A list containing the pages or null</returns>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Without a page dialog no pages are prepared, and null is returned.
            if (args.PageDialog == null)
                return null;

            args.PageDialog.Text = ResourceHelper.GetString(IDS.PsiControlProps);

            IList ret = AddDialogPages(args);

            // The dialog reacts to Add and Subtract data events.
            args.PageDialog.DataEventHandling = PageEventHandlingType.Add |
                                                PageEventHandlingType.Subtract;

            return ret;
        }

        /// <summary>
        /// Called when the element is to be serialized
        /// </summary>
        /// <param name="info">The serialization info</param>
        /// <param name="context">The streaming context</param>
        public override void GetObjectData(SerializationInfo info,
            StreamingContext context)
        {
            // Version 1 is stamped before the base data is written.
            ObjectVersion = 1;
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Die Methode liefert weiterhin Infos über die Plotelement-Eigenschaft
        /// für das Objekt. Dies wird benutzt die Elemente aus dem PsiTherm 2D Plot
        /// referenzieren zu können. Es kann somit auf den Moduleigenschaften zugegriffen werden.
        /// </summary>
        /// <returns>bool</returns>
	    public bool IsPlotElement
        {
            get
            {
                // Always true.
                return true;
            }
        }

    }
}
