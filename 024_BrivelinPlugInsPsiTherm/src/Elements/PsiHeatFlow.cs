/*
 * Provides two drawable layers for the heat-flow plot of a parent PsiDetailElement: a colour fill
 * (HeatFlowColorElement) and isotherm lines with temperature labels (HeatFlowIsoElement), plus two
 * property classes that pass copying, serialization, dialog pages and defaults through to
 * AECProperties. The elements store no geometry of their own. Each time Insert2DRep runs, the
 * element finds its parent detail, takes that parent's flow plot, fills a V2DPsiThermProperties
 * with flags from the parent's PsiProps, and inserts a V2DPsiTherm into the 2D view manager. The
 * iso layer then places rounded temperature labels along each polyline in the plot's
 * IsoLetteringList, keeping a minimum gap between labels. Move, rotate and mirror only record undo
 * entries and refresh the view representations, because the drawing always comes from the parent's
 * plot.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.V2D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath.Geo2D;
using Brivelin.PlugIns.PsiTherm.V2D;


// Heat flow visualization

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    [Serializable]
    public class HeatFlowArrowProperties : AECProperties, ICloneable, System.Runtime.Serialization.ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Properties keyed by the element type and subtype; the base class holds all state, since
        /// this class adds no fields.
        /// </summary>
        public HeatFlowArrowProperties(System.Type baseObjectType, int subType)
            :
            base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// Overload resolution picks the private HeatFlowArrowProperties overload of CopyValuesTo
        /// here, not the public CyDialogData one, so this copies only this type's own values after
        /// base(source) has copied the shared ones.
        /// </summary>
        public HeatFlowArrowProperties(HeatFlowArrowProperties source)
            :
            base(source)
        {
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Deserialization constructor required by ISerializable; everything is read by
        /// AECProperties.
        /// </summary>
        protected HeatFlowArrowProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            :
            base(info, context)
        {
        }

        /// <summary>
        /// Nothing of this type's own is written, so the stream layout is exactly that of
        /// AECProperties.
        /// </summary>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// A new instance built by the copy constructor, so it has the same base and own values as
        /// this one.
        /// </summary>
        public override object Clone()
        {
            return new HeatFlowArrowProperties(this);
        }

        private void CopyValuesTo(HeatFlowArrowProperties destination)
        {
        }

        private static void AssignValuesFrom(HeatFlowArrowProperties destination, HeatFlowArrowProperties source)
        {
        }

        /// <summary>
        /// Copies values from this object into destination. It throws when destination is null,
        /// returns at once when it is this same object, and throws when it is some other
        /// CyDialogData type. The local named source is the cast destination.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentNullException(StringID.D_PROPERTERIES_COPY_S001);
            }

            if (destination == this)
            {
                return;
            }

            HeatFlowArrowProperties source = destination as HeatFlowArrowProperties;

            if (source == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(StringID.D_PROPERTERIES_COPY_S002, StringID.D_PROPERTERIES_COPY_S001);
            }

            // The base values are copied first and the type-specific ones after, so the latter
            // come last.
            base.CopyValuesTo(destination);

            this.CopyValuesTo(source);
        }

        /// <summary>
        /// A failure while references are rebuilt after loading is logged with its stack trace and
        /// not rethrown, so loading continues with this object as far as the base got.
        /// </summary>
        public override void OnReconstructReferences()
        {
            try
            {
                base.OnReconstructReferences();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Fires the adding and added events with the same event args and adds no pages of its own
        /// in between, so handlers of both events see one page list; it always reports true.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
            base.FireAddingDialogPages(eventArgs);

            base.FireAddedDialogPages(eventArgs);

            return true;
        }

        /// <summary>
        /// Returns true when the args carry a config category, and false when they do not or when
        /// reading throws. No value is read from the category.
        /// </summary>
        public bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                bool result = false;
                CyConfigCategory category = eventArgs.ConfigCategory;
                if (category != null)
                {

                    result = true;
                }
                return result;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);

                return false;
            }
        }


        /// <summary>
        /// Returns false on both paths; the category is fetched but nothing is written to it.
        /// </summary>
        public bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;

                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);

                return false;
            }
        }
    }

    // color detail
    
    [Serializable]
    public class HeatFlowColorProperties : AECProperties, ICloneable, System.Runtime.Serialization.ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Same pattern as HeatFlowArrowProperties: all state lives in AECProperties and this type
        /// adds no fields.
        /// </summary>
        public HeatFlowColorProperties(System.Type baseObjectType, int subType)
            :
            base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// The private HeatFlowColorProperties overload is chosen here over the public CyDialogData
        /// one, after base(source) has copied the shared values.
        /// </summary>
        public HeatFlowColorProperties(HeatFlowColorProperties source)
            :
            base(source)
        {
            source.CopyValuesTo(this);
        }

        protected HeatFlowColorProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            :
            base(info, context)
        {
        }

        /// <summary>
        /// Writes only what AECProperties writes; this type adds nothing to the stream.
        /// </summary>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        public override object Clone()
        {
            return new HeatFlowColorProperties(this);
        }

        private void CopyValuesTo(HeatFlowColorProperties destination)
        {
        }

        private static void AssignValuesFrom(HeatFlowColorProperties destination, HeatFlowColorProperties source)
        {
        }

        /// <summary>
        /// Copies this object's values into destination. It rejects null, does nothing when
        /// destination is this same object, and rejects any destination that is not a
        /// HeatFlowColorProperties.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentNullException(StringID.D_PROPERTERIES_COPY_S001);
            }

            if (destination == this)
            {
                return;
            }

            HeatFlowColorProperties source = destination as HeatFlowColorProperties;

            if (source == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(StringID.D_PROPERTERIES_COPY_S002, StringID.D_PROPERTERIES_COPY_S001);
            }

            base.CopyValuesTo(destination);

            this.CopyValuesTo(source);
        }

        /// <summary>
        /// Exceptions from rebuilding base references are logged and swallowed, so deserialization
        /// of the document is not aborted.
        /// </summary>
        public override void OnReconstructReferences()
        {
            try
            {
                base.OnReconstructReferences();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Lets listeners contribute pages through the adding and added events; always returns
        /// true.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
            base.FireAddingDialogPages(eventArgs);

            base.FireAddedDialogPages(eventArgs);

            return true;
        }

        /// <summary>
        /// True only when a config category is present; no stored defaults are applied.
        /// </summary>
        public bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                bool result = false;
                CyConfigCategory category = eventArgs.ConfigCategory;
                if (category != null)
                {

                    result = true;
                }
                return result;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);

                return false;
            }
        }


        /// <summary>
        /// Returns false whether or not the category is present or an exception occurs.
        /// </summary>
        public bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;

                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);

                return false;
            }
        }
    }

    [Serializable]
    public class HeatFlowColorElement : AECElement, ICloneable, System.Runtime.Serialization.ISerializable, IPsiThermElement
    {
        // detail properties
        DraraLio.Fem2DHeat.Plot.PlotHeatFlow ownPlot;
        /// <summary>
        /// Used as the fill transparency only when there is no parent detail; Insert2DRep returns
        /// earlier in that case.
        /// </summary>
        double ownDrawFillTransparentFactor = 1.0;

        /// <summary>
        /// DrawingPriority 16 differs from the 18 set by HeatFlowIsoElement, which gives the fill
        /// and isotherm layers a fixed order relative to each other.
        /// </summary>
        public HeatFlowColorElement(Brivelin.CyCore.Document doc, HeatFlowColorProperties properties)
            :
            base(doc)
        {
            this.DrawingPriority = 16;
        }

        public HeatFlowColorElement(HeatFlowColorElement source)
            :
            base(source)
        {
        }

        protected HeatFlowColorElement(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            :
            base(info, context)
        {
        }

        /// <summary>
        /// The plot held by this element itself; Insert2DRep draws from the parent detail's plot
        /// instead.
        /// </summary>
        public DraraLio.Fem2DHeat.Plot.PlotHeatFlow OwnPlot
        {
            set 
            { 
                ownPlot = value;
            }
            get
            {
                return ownPlot;
            }
        }

        public double OwnDrawFillTransparentFactor
        {
            set
            {
                ownDrawFillTransparentFactor = value;
            }
            get
            {
                return ownDrawFillTransparentFactor;
            }
        }



        /// <summary>
        /// A copy gets a fresh objectGuid so it is a separate document element; CloneUndo does not
        /// do this, because an undo snapshot must keep its identity.
        /// </summary>
        public override object Clone()
        {
            HeatFlowColorElement result = new HeatFlowColorElement(this);
            result.objectGuid = System.Guid.NewGuid(); // create new guid the element
            return result;
        }

        /// <summary>
        /// Refuses cancel, undo/redo, delete, load and copy modifications and any tie change; every
        /// other modification, such as a move, is allowed.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (modification.AnyFlagsSet(
                Modifications.Cancel |
                Modifications.UndoRedo |
                Modifications.Delete |
                Modifications.Load |
                Modifications.Copy))
            {
                return false;
            }

            if (modification.AnyFlagsSet(
                Modifications.TieAdd |
                Modifications.TieChange |
                Modifications.TieDelete |
                Modifications.TieInsert |
                Modifications.TieMove))
            {
                return false;
            }

            return true;
        }


        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        // translation
        public override void Move(Brivelin.CyMath.Vector3 translation, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                bool success = this.Document.DocUndoManager.AddElement(this);
            }
        }

        /// <summary>
        /// After the optional undo entry, the view representation is removed and then inserted
        /// again, so the view rebuilds it from the current parent plot; the removal must come first
        /// so that no stale representation is left.
        /// </summary>
        public override void Rotate(Brivelin.CyMath.Vector3 center, Brivelin.CyMath.Vector3 axis, double angle, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                bool success = this.Document.DocUndoManager.AddOneEntry(Brivelin.CyCore.UndoRedo.UndoManager.UndoType.ArrayEntry, this, ResourceHelper.GetString(StringID.PSITHERM_DETAIL_ELEMENT));
            }

            this.Document.ViewManRemove(this, true);

            this.Document.ViewManInsert(this, true);
        }

        /// <summary>
        /// A mirror matrix is built from center and axis, then the view representation is refreshed
        /// in the same remove-then-insert order as in Rotate.
        /// </summary>
        public override void Mirror(Brivelin.CyMath.Vector3 center, Brivelin.CyMath.Vector3 axis, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                this.Document.DocUndoManager.AddOneEntry(Brivelin.CyCore.UndoRedo.UndoManager.UndoType.ArrayEntry, this, ResourceHelper.GetString(StringID.PSITHERM_DETAIL_ELEMENT));
            }
            Matrix4 matrix = new Matrix4();
            matrix.InitMirrored(center, axis);

            this.Document.ViewManRemove(this, true);

            this.Document.ViewManInsert(this, true);
        }

        public override void Mirror(Brivelin.CyMath.Plane plane, bool createUndoEntry)
        {
        }

        public override void Transform(Brivelin.CyMath.Matrix4 matrix, bool createUndoEntry)
        {
        }

        // graphics

        public override void Insert2DRep(Brivelin.CyCore.ViewMan2D viewMan)
        {
            try
            {
                // Continues only when the view's preference for view-specific elements matches
                // this element's flag. For example, a view that prefers view-specific elements
                // skips this element when it is not view-specific, and the reverse holds too.
                if ((viewMan.PrefersViewSpecific && !this.IsViewSpecific) ||
                    (!viewMan.PrefersViewSpecific && this.IsViewSpecific))
                {
                    return;
                }

                // The parent detail owns the calculated plot; without one, nothing is drawn.
                PsiDetailElement detailElement = PsiDetailElement.GetParentFromPlotElement(this);

                if (detailElement == null)
                {
                    return;
                }

                DraraLio.Fem2DHeat.Plot.PlotHeatFlow flowPlot = detailElement.GetFlowPlot();
                
                if (flowPlot != null)
                {
                    // Fill only: FEM element outlines and isotherms are off, and the scale is 1.0.
                    V2DPsiThermProperties drawProperties = new V2DPsiThermProperties();
                    drawProperties.elementScale = 1.0;
                    drawProperties.drawFEMElements = false;

                    drawProperties.drawFillColor = true;
                    if (detailElement != null)
                    {
                        // Transparency follows the parent detail's heat-flow setting, so every
                        // colour layer under one detail is drawn alike.
                        drawProperties.fillColorTrans = detailElement.PsiProps.DrawHeatFlowTransparentFactor;
                    }
                    else
                    {
                        drawProperties.fillColorTrans = ownDrawFillTransparentFactor;
                    }

                    drawProperties.drawIsotherms = false;
                    
                    V2DPsiTherm psiTherm = new V2DPsiTherm(flowPlot, drawProperties, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.DrawFrame | V2DObjectBehaviorFlags.VectorDraw);

                    if (psiTherm != null)
                    {
                        viewMan.InsertV2DObject(this, psiTherm);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        public override void ConstructSolidGeometry()
        {
            base.ConstructSolidGeometry();
        }

        public override void Insert3DRep(Brivelin.CyCore.ViewMan3D viewMan)
        {
        }

        /// <summary>
        /// The outline is taken directly from the Parent property, not through
        /// GetParentFromPlotElement; it returns null when the parent is not a PsiDetailElement.
        /// </summary>
        public override Brivelin.CyMath.Geo2D.Poly2 GetPoly2D(Brivelin.CyCore.ViewMan2D viewMan)
        {
            PsiDetailElement detail = this.Parent as PsiDetailElement;
            if (detail == null)
            {
                return null;
            }
            return detail.GetPoly2D(viewMan);
        }

        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
        }

        protected override void OnDocumentBaseObjectModified(Brivelin.CyCore.Document sender, Brivelin.CyCore.BaseObjectEventArgs eventArgs)
        {
            base.OnDocumentBaseObjectModified(sender, eventArgs);
        }

        /// <summary>
        /// Undo snapshot: a plain copy without the new guid that Clone assigns.
        /// </summary>
        public override object CloneUndo()
        {
            return new HeatFlowColorElement(this);
        }

        /// <summary>
        /// Returns null without changes when there is no page dialog; otherwise it sets the title,
        /// collects pages, and sets element-properties data handling after the pages are added.
        /// </summary>
        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            if (args.PageDialog == null)
            {
                return null;
            }

            args.PageDialog.Text = Brivelin.PlugIns.PsiTherm.ResourceHelper.GetString(StringID.PSITHERM_DETAIL_ELEMENT);

            System.Collections.IList collection = this.AddDialogPages(args);

            args.PageDialog.DataEventHandling = PageEventHandlingType.ElementProperties;

            return collection;
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // The version is set before the base writes, so that it is part of the serialized
            // data.
            base.ObjectVersion = 1; // current implementation version
            base.GetObjectData(info, context);
        }

        #region IPsiThermElement Members

        public bool IsPartOfPsiTherm
        {
            get { return true; }
        }

        /// <summary>
        /// Reports that this layer causes no new heat calculation.
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get { return false; }
        }


        #endregion
    }


    [Serializable]
    public class HeatFlowIsoElement : AECElement, ICloneable, System.Runtime.Serialization.ISerializable, IPsiThermElement
    {
        /// <summary>
        /// DrawingPriority 18 places this isotherm layer in a fixed order relative to the fill
        /// layer, which uses 16.
        /// </summary>
        public HeatFlowIsoElement(Brivelin.CyCore.Document doc, HeatFlowIsoProperties properties)
            :
            base(doc)
        {
            this.DrawingPriority = 18;
        }

        public HeatFlowIsoElement(HeatFlowIsoElement source)
            :
            base(source)
        {
        }

        protected HeatFlowIsoElement(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            :
            base(info, context)
        {
        }

        /// <summary>
        /// A fresh objectGuid makes the clone a distinct element; CloneUndo keeps the copied
        /// identity.
        /// </summary>
        public override object Clone()
        {
            HeatFlowIsoElement result = new HeatFlowIsoElement(this);
            result.objectGuid = System.Guid.NewGuid(); // create new guid the element
            return result;
        }

        /// <summary>
        /// Same rules as the fill layer: cancel, undo/redo, delete, load, copy and all tie
        /// modifications are refused, and all others are accepted.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (modification.AnyFlagsSet(
                Modifications.Cancel |
                Modifications.UndoRedo |
                Modifications.Delete |
                Modifications.Load |
                Modifications.Copy))
            {
                return false;
            }

            if (modification.AnyFlagsSet(
                Modifications.TieAdd |
                Modifications.TieChange |
                Modifications.TieDelete |
                Modifications.TieInsert |
                Modifications.TieMove))
            {
                return false;
            }

            return true;
        }


        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        // translation
        public override void Move(Brivelin.CyMath.Vector3 translation, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                bool success = this.Document.DocUndoManager.AddElement(this);
            }
        }

        /// <summary>
        /// The view representation is removed and then inserted again after the optional undo
        /// entry, so the drawing is rebuilt from the parent plot.
        /// </summary>
        public override void Rotate(Brivelin.CyMath.Vector3 center, Brivelin.CyMath.Vector3 axis, double angle, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                bool success = this.Document.DocUndoManager.AddOneEntry(Brivelin.CyCore.UndoRedo.UndoManager.UndoType.ArrayEntry, this, ResourceHelper.GetString(StringID.PSITHERM_DETAIL_ELEMENT));
            }

            this.Document.ViewManRemove(this, true);

            this.Document.ViewManInsert(this, true);
        }

        /// <summary>
        /// Builds a mirror matrix and refreshes the view representation the same way as in Rotate.
        /// </summary>
        public override void Mirror(Brivelin.CyMath.Vector3 center, Brivelin.CyMath.Vector3 axis, bool createUndoEntry)
        {
            if (createUndoEntry)
            {
                this.Document.DocUndoManager.AddOneEntry(Brivelin.CyCore.UndoRedo.UndoManager.UndoType.ArrayEntry, this, ResourceHelper.GetString(StringID.PSITHERM_DETAIL_ELEMENT));
            }
            Matrix4 matrix = new Matrix4();
            matrix.InitMirrored(center, axis);

            this.Document.ViewManRemove(this, true);

            this.Document.ViewManInsert(this, true);
        }

        public override void Mirror(Brivelin.CyMath.Plane plane, bool createUndoEntry)
        {
        }

        public override void Transform(Brivelin.CyMath.Matrix4 matrix, bool createUndoEntry)
        {
        }

        // graphics

        public override void Insert2DRep(Brivelin.CyCore.ViewMan2D viewMan)
        {
            try
            {
                // The element is skipped unless its view-specific flag agrees with what the view
                // manager prefers.
                if ((viewMan.PrefersViewSpecific && !this.IsViewSpecific) ||
                    (!viewMan.PrefersViewSpecific && this.IsViewSpecific))
                {
                    return;
                }

                PsiDetailElement detailElement = PsiDetailElement.GetParentFromPlotElement(this);
                if (detailElement == null)
                {
                    return;
                }

                DraraLio.Fem2DHeat.Plot.PlotHeatFlow flowPlot = detailElement.GetFlowPlot();

                if (flowPlot != null)
                {
                    // Lines only: fill and FEM outlines are off, and colour, lettering and text
                    // height come from the parent's PsiProps.
                    V2DPsiThermProperties drawProperties = new V2DPsiThermProperties();
                    drawProperties.elementScale = 1.0;
                    drawProperties.drawFEMElements = false;
                    drawProperties.drawFillColor = false;
                    drawProperties.fillColorTrans = 1.0;
                    drawProperties.drawIsotherms = true;
                    drawProperties.drawIsoWithColor = detailElement.PsiProps.DrawIsoColored;
                    drawProperties.drawIsoWithLettering = detailElement.PsiProps.DrawIsoWithLettering;
                    drawProperties.drawIsoTextHeight = detailElement.PsiProps.DrawIsoLetteringHeight;


                    V2DPsiTherm psiTherm = new V2DPsiTherm(flowPlot, drawProperties, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.DrawFrame | V2DObjectBehaviorFlags.VectorDraw);
                    if (psiTherm != null)
                    {
                        viewMan.InsertV2DObject(this, psiTherm);


                        // Labels are added as separate text objects after the line drawing, one
                        // pass per polyline in the plot's lettering list.
                        if (detailElement.PsiProps.DrawIsoWithLettering)
                        {
                            foreach (DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly poly in flowPlot.IsoLetteringList)
                            {
                                DrawIsoText(flowPlot, viewMan, poly, detailElement.PsiProps);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }


        /// <summary>
        /// Places labels along one isotherm polyline. The first label goes on node 0, and each
        /// further node gets a label only once its position along the first-to-last chord has
        /// passed the previous label by 0.75 of the lettering height.
        /// </summary>
        private void DrawIsoText(DraraLio.Fem2DHeat.Plot.PlotElementList detail, 
            Brivelin.CyCore.ViewMan2D viewMan, 
            DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly isoPoly,
            PsiDetailProperties detailProps)
        {
            try
            {

                // Changes the decimal digits of the current thread culture's number format only
                // when that format is writable; the change stays on that culture object after this
                // call returns.
                System.Globalization.NumberFormatInfo nfi = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat;

                if (nfi.IsReadOnly == false)
                {
                    nfi.NumberDecimalDigits = 1; //number of decimals
                }

                int minNode = 0;

                // The anchor node always gets a label, before any spacing test.
                DraraLio.Fem2DHeat.Plot.HeatNode anchorNode = isoPoly.nodes[minNode];
                Vector2 anchorPos = new Vector2(anchorNode.X, anchorNode.Y);

                DrawIsoText(detail, viewMan, isoPoly, detailProps, anchorNode);

                // The forward pass runs only when the polyline has nodes after the anchor.
                if (minNode < isoPoly.nodes.Count - 1)     // not the last node
                {
                    DraraLio.Fem2DHeat.Plot.HeatNode endNode = isoPoly.nodes[minNode];
                    DraraLio.Fem2DHeat.Plot.HeatNode lastNode = isoPoly.nodes[isoPoly.nodes.Count - 1];

                    Vector2 endNodePos = new Vector2(endNode.X, endNode.Y);
                    Vector2 lastNodePos = new Vector2(lastNode.X, lastNode.Y);

                    double segmentLen = (new Line2(endNodePos, lastNodePos)).Length;

                    // When the first and last nodes are closer than 0.0001, there is no usable
                    // chord direction, so only the anchor label is drawn.
                    if (segmentLen > 0.0001)
                    {
                        double posTextPix = PsiDetailElement.GetProjectionParameter(anchorPos, endNodePos, lastNodePos) + 
                            0.75 * detailProps.DrawIsoLetteringHeight;

                        double posPix = detailProps.DrawIsoStepDistance;

                        for (int i = minNode + 1; i < isoPoly.nodes.Count; i++)
                        {
                            DraraLio.Fem2DHeat.Plot.HeatNode textNode = isoPoly.nodes[i];
                            // The node's projection onto the chord, scaled by segmentLen, gives
                            // its position along the line.
                            double posTextNodePix = PsiDetailElement.GetProjectionParameter(new Vector2(textNode.X, textNode.Y), endNodePos, lastNodePos) * segmentLen;

                            // Spacing rule. With a lettering height of 2 the gap is 1.5, so after
                            // a label at position 10, the next label needs a position above 11.5;
                            // nodes at 11 and 11.4 are skipped and one at 12 gets a label, which
                            // moves the threshold to 13.5.
                            if (posTextNodePix > posTextPix)
                            {
                                DrawIsoText(detail, viewMan, isoPoly, detailProps, textNode);
                                posTextPix = posTextNodePix + 0.75 * detailProps.DrawIsoLetteringHeight;
                            }

                            posPix += detailProps.DrawIsoStepDistance;
                        }
                    }
                }

                // The backward pass, from minNode toward node 0, runs only when minNode is above
                // zero, and uses the same spacing rule with node 0 as the far end.
                if (minNode > 0)
                {
                    DraraLio.Fem2DHeat.Plot.HeatNode endNode = isoPoly.nodes[minNode];
                    DraraLio.Fem2DHeat.Plot.HeatNode lastNode = isoPoly.nodes[0];

                 
                    Vector2 endNodePos = new Vector2(endNode.X, endNode.Y);
                    Vector2 lastNodePos = new Vector2(lastNode.X, lastNode.Y);

                    double segmentLen = (new Line2(endNodePos, lastNodePos)).Length;

                    if (segmentLen > 0.0001)
                    {
                        double posTextPix = PsiDetailElement.GetProjectionParameter(anchorPos, endNodePos, lastNodePos) +
                            0.75 * detailProps.DrawIsoLetteringHeight;

                        double posPix = detailProps.DrawIsoStepDistance;

                        for (int i = minNode - 1; i >= 0; i--)
                        {
                            DraraLio.Fem2DHeat.Plot.HeatNode textNode = isoPoly.nodes[i];
                            double posTextNodePix = PsiDetailElement.GetProjectionParameter(new Vector2(textNode.X, textNode.Y), endNodePos, lastNodePos) * segmentLen;

                            if (posTextNodePix > posTextPix)
                            {
                                DrawIsoText(detail, viewMan, isoPoly, detailProps, textNode);
                                posTextPix = posTextNodePix + 0.75 * detailProps.DrawIsoLetteringHeight;
                            }

                            posPix += detailProps.DrawIsoStepDistance;
                        }
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Inserts one temperature label at the given node, turned perpendicular to the polyline's
        /// first-to-last chord.
        /// </summary>
        private void DrawIsoText(DraraLio.Fem2DHeat.Plot.PlotElementList detail, 
            Brivelin.CyCore.ViewMan2D viewMan, 
            DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly isoPoly,
            PsiDetailProperties detailProps,
            DraraLio.Fem2DHeat.Plot.HeatNode node)
        {
            Brivelin.CyCore.Text.TextProperties textProps = new Brivelin.CyCore.Text.TextProperties(typeof(HeatFlowIsoElement), 0);

            // Rounded to one decimal, so 21.46 becomes 21.5; the character with code 176 is then
            // appended.
            double temp = System.Math.Round(node.temperature, 1);
            string tempText = temp.ToString();
            char achar = (char)176;
            tempText += achar;

            textProps.Text = tempText;

            DraraLio.Fem2DHeat.Plot.HeatNode firstNode = isoPoly.nodes[0];
            DraraLio.Fem2DHeat.Plot.HeatNode lastNode = isoPoly.nodes[isoPoly.nodes.Count - 1];

            Vector2 p1 = new Vector2(firstNode.X, firstNode.Y);
            Vector2 p2 = new Vector2(lastNode.X, lastNode.Y);

            // After Normalize, dir is the chord direction from the first to the last node, and
            // dirPerp is that direction turned a quarter turn counter-clockwise. For example, dir
            // (1,0) gives dirPerp (0,1).
            Vector2 dir = p2 - p1;
            double dirlen = dir.Normalize();

            Vector2 dirPerp = new Vector2(-dir.y, dir.x);

            Vector2 nodePos = new Vector2(node.X, node.Y);
            Vector2 nodePosPerp = nodePos + dirPerp;

            // IsPoint2Left gets both points by reference, and textDir is read only after the call,
            // so any change it makes to nodePosPerp sets the text direction.
            bool convRes = ModellArea.IsPoint2Left(ref nodePos, ref nodePosPerp);

            Vector2 textDir = nodePosPerp - nodePos;

            Vector3 dirPerp3D = new Vector3(dirPerp);
            Vector3 textDir3D = new Vector3(textDir);

            // Both vectors have unit length here, so a dot product near -1 means textDir points
            // opposite dirPerp. For example, dirPerp (0,1) and textDir (0,-1) give -1, which flips
            // the justification to Left.
            double scalarProd = Vector3.DotProduct(dirPerp3D, textDir3D);

            bool toggleJustify = (System.Math.Abs(1 + scalarProd) < 1e-4);
            // The text baseline follows textDir; textDir (0,1) gives an angle of pi/2, so the text
            // runs across the isotherm.
            textProps.Angle = System.Math.Atan2(textDir.y, textDir.x);

            if (toggleJustify)
            {
                textProps.TextData.HAlign = HAlignment.Left;
                textProps.TextData.VAlign = VAlignment.Center;
            }
            else
            {
                textProps.TextData.HAlign = HAlignment.Right;
                textProps.TextData.VAlign = VAlignment.Center;
            }

            textProps.TextData.Scaled = true;

            
            double textHeight = detailProps.DrawIsoLetteringHeight;
            // The text box is assumed to be three text heights long.
            double textLen = 3.0 * textHeight;

            // The label is shifted along the chord by a tenth of the text height, for example 0.25
            // for height 2.5, and the shift is reversed when the justification is flipped.
            double dlambda = 0.1 * textHeight;

            if (toggleJustify)
            {
                dlambda = dlambda * -1.0;
            }

            Vector3 textPos = new Vector3(node.X + dir.x * dlambda, node.Y + dir.y * dlambda, 0.0);

            viewMan.InsertText(this, textPos, textProps, textHeight, textLen, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.DrawFrame | V2DObjectBehaviorFlags.VectorDraw);
        }



        public override void ConstructSolidGeometry()
        {
            base.ConstructSolidGeometry();
        }

        public override void Insert3DRep(Brivelin.CyCore.ViewMan3D viewMan)
        {
        }

        /// <summary>
        /// Returns the parent detail's outline, or null when the direct parent is not a
        /// PsiDetailElement.
        /// </summary>
        public override Brivelin.CyMath.Geo2D.Poly2 GetPoly2D(Brivelin.CyCore.ViewMan2D viewMan)
        {
            PsiDetailElement detail = this.Parent as PsiDetailElement;
            if (detail == null)
            {
                return null;
            }
            return detail.GetPoly2D(viewMan);
        }

        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
        }

        protected override void OnDocumentBaseObjectModified(Brivelin.CyCore.Document sender, Brivelin.CyCore.BaseObjectEventArgs eventArgs)
        {
            base.OnDocumentBaseObjectModified(sender, eventArgs);
        }

        /// <summary>
        /// Undo copy without a new guid, so undo restores the same element.
        /// </summary>
        public override object CloneUndo()
        {
            return new HeatFlowIsoElement(this);
        }

        /// <summary>
        /// Leaves the dialog unchanged and returns null when there is no page dialog; otherwise it
        /// titles the dialog, collects the pages and then sets element-properties data handling.
        /// </summary>
        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            if (args.PageDialog == null)
            {
                return null;
            }

            args.PageDialog.Text = Brivelin.PlugIns.PsiTherm.ResourceHelper.GetString(StringID.PSITHERM_DETAIL_ELEMENT);

            System.Collections.IList collection = this.AddDialogPages(args);

            args.PageDialog.DataEventHandling = PageEventHandlingType.ElementProperties;

            return collection;
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // The version is set before the base serializes, so it is stored with the object.
            base.ObjectVersion = 1; // current implementation version
            base.GetObjectData(info, context);
        }


        #region IPsiThermElement Members

        public bool IsPartOfPsiTherm
        {
            get { return true; }
        }

        /// <summary>
        /// The isotherm layer never asks for the heat calculation to be run again.
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get { return false; }
        }

        #endregion
    }
}
