/*
 * Manages a dormer whose shape comes from up to three child roof sections and its child walls,
 * nested under a roof section of a roof shape. When the property dialog is prepared, template
 * sections from the dormer properties become child BaseRoofSection elements, and a copy of the
 * enclosing roof is taken first so the undo entry holds the earlier tree. SetSectionCoordinates
 * moves the child sections' reference edges next to the parent section's reference edge;
 * insertion, tree updates and delegate setup all call it. Wall layouts are read from stored values
 * first, then looked up through wall GUIDs kept in section wall info. ConstructSolidGeometry
 * builds each child section's solid, then the dormer's own solids, then aligns wall centre lines.
 */
namespace Brivelin.AECPlus.Elements.Roof
{
    using System;
    using System.Collections;
    using System.Diagnostics;
    using System.Runtime.Serialization;
    using GarmeZo;
    using Brivelin.AECPlus;
    using Brivelin.AECPlus.BatiRoof;
    using Brivelin.AECPlus.Elements;
    using Brivelin.AECPlus.Elements.Common;
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Elements;
    using Brivelin.CyAEC.Elements.Layer;
    using Brivelin.CyAEC.Elements.Roof;
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.UndoRedo;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CyNcStruct.Lib3D;
    using Brivelin.PrilaZo;
    using ResourceHelper = Brivelin.AECPlus.ResourceHelper;

    [Serializable]
    public class BaseDormerShape : BaseDormer, IAECTreeElement
    {
        /// <summary>
        /// Copy of the enclosing roof, taken by PreparePageDialog only when template sections
        /// exist. When it is non-null, InitializeUpdateUndo records it instead of using the base
        /// undo behaviour. It is reset to null at the start of each PreparePageDialog call that
        /// gets non-null arguments.
        /// </summary>
        private BaseRoofShape tempClondedRoof;

        public BaseDormerShape(Document doc, eDormerTypes typ, RoofSection parent, Vector2 localPosition, bool cursoring, IList propsList)
          : base(doc, typ, parent, localPosition, cursoring, propsList)
        {
            // Drawing priority is set relative to the wall priority so dormers and walls get
            // distinct priorities.
            this.drawingPriority = AECManager.wallDrawingPriority + 2;
            // The parent section is stored again after the base constructor has run.
            this.ParentSection = parent;
        }

        public BaseDormerShape(BaseDormerShape source)
          : base(source)
        {
        }

        protected BaseDormerShape(SerializationInfo info, StreamingContext context)
          : base(info, context)
        {
        }

        public BaseDormerShape(DormerShapeProperties dormerProps)
          : base(dormerProps)
        {
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        public override object Clone()
        {
            // A clone gets a fresh GUID so it can live in the tree beside the original, whereas
            // CloneUndo does not assign a new one.
            return new BaseDormerShape(this) { objectGuid = Guid.NewGuid() };
        }

        protected override void InitializeUpdateUndo()
        {
            // With a roof copy present, an undo group named after this element's type is opened
            // and the copy of the whole roof is added to it; the result of AddElement is not
            // checked.
            if (this.tempClondedRoof != null)
            {
                if (this.objectDocument != null && this.objectDocument.DocUndoManager != null)
                {
                    string typeName = this.GetTypeName(TypeNameCase.UpperFirstCase);
                    this.objectDocument.DocUndoManager.OpenEntry(UndoManager.UndoType.UndoGroup, typeName);
                    bool rcode = this.objectDocument.DocUndoManager.AddElement(this.tempClondedRoof);
                }
            }
            else
            {
                base.InitializeUpdateUndo();
            }
        }

        public override object CloneUndo()
        {
            return new BaseDormerShape(this);
        }

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            IList result;
            // Null arguments return null without creating any sections or taking a roof copy.
            if (args == null)
            {
                result = null;
            }
            else
            {
                // Cleared first so a roof copy left over from an earlier dialog is never recorded
                // for undo.
                this.tempClondedRoof = null;
                // The roof is copied only when there are template sections. The copy is taken
                // before CreateSectionsFromTemplate changes the tree, so it holds the prior state.
                if (this.DormerProperties.TemplateRoofSections != null && this.DormerProperties.TemplateRoofSections.Count > 0)
                {
                    // If the dormer does not sit under a BaseRoofShape, no copy is taken and
                    // InitializeUpdateUndo falls back to the base behaviour.
                    BaseRoofShape baseRoofShape = base.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                    if (baseRoofShape != null)
                    {
                        this.tempClondedRoof = baseRoofShape.CloneUndo() as BaseRoofShape;
                    }
                }
                // Runs even when the template list is null or empty; a null list throws inside the
                // loop of the overload, which catches and logs it.
                this.CreateSectionsFromTemplate();
                result = base.PreparePageDialog(args);
            }
            return result;
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                if (viewMan != null)
                {
                    // In a top view, the AEC view properties come from the first non-null view
                    // map, or from the application's active view map when there is none.
                    if (viewMan is ViewManTopView)
                    {
                        ViewMap2D viewMap2D = null;
                        foreach (ViewMap2D viewMap2D2 in viewMan)
                        {
                            if (viewMap2D2 != null)
                            {
                                viewMap2D = viewMap2D2;
                                break;
                            }
                        }
                        ViewAECProperties viewAECProperties = null;
                        if (viewMap2D != null)
                        {
                            viewAECProperties = (viewMap2D.ViewFoil.Properties.GetTypedObject(typeof(ViewAECProperties)) as ViewAECProperties);
                        }
                        else
                        {
                            viewAECProperties = (Application.ActiveViewMap.ViewFoil.Properties.GetTypedObject(typeof(ViewAECProperties)) as ViewAECProperties);
                        }
                        if (viewAECProperties != null)
                        {
                            // With view properties available, the whole roof is drawn by the
                            // replacement drawer for this dormer.
                            new RoofReplacementDraw(this).InsertFullRoof2D(viewMan, viewAECProperties);
                        }
                        else
                        {
                            // Without view properties, each roof surface found recursively below
                            // this dormer, with BaseDormer passed as the stop type, is drawn as a
                            // filled polygon.
                            foreach (BaseRoofSurface baseRoofSurface in base.FindChildren(typeof(BaseRoofSurface), true, typeof(BaseDormer)))
                            {
                                GarmeZoSurface roofSurface = baseRoofSurface.RoofSurface;
                                if (roofSurface != null)
                                {
                                    viewMan.InsertPoly3Ex(this, new Poly3Ex(roofSurface), new LineProperties(), new FillProperties(), V2DObjectBehaviorFlags.NON_RECONFIGURABLE | V2DObjectBehaviorFlags.RENDERED_ON_PRINT);
                                    if (roofSurface.Holes != null)
                                    {
                                        foreach (Poly3 poly in roofSurface.Holes)
                                        {
                                            // Holes with fewer than three points cannot form a
                                            // polygon and are skipped; of the rest, only holes
                                            // that are GarmeZoSurface instances flagged as coming
                                            // from a dormer are drawn.
                                            if (poly.Points.Count >= 3)
                                            {
                                                GarmeZoSurface garmeZoSurface = poly as GarmeZoSurface;
                                                if (garmeZoSurface != null && garmeZoSurface.IsFromDormer)
                                                {
                                                    viewMan.InsertPoly3Ex(this, new Poly3Ex(poly), new LineProperties(), new FillProperties(), V2DObjectBehaviorFlags.NON_RECONFIGURABLE | V2DObjectBehaviorFlags.RENDERED_ON_PRINT);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // This check does not depend on the top-view branch, so a section view draws
                    // the dormer's solids instead.
                    if (viewMan is ViewManSection)
                    {
                        this.InsertSolid2DRep(viewMan, new LineProperties(), new FillProperties());
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure stops the rest of the drawing; only the stack trace is logged at
                // debug level.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
            // With no solids built there is nothing to show, so nothing is inserted into the 3D
            // view.
            if (this.solids != null && this.solids.Count > 0)
            {
                base.Insert3DRep(viewMan);
            }
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);
        }

        public override int AddChildElement(IAECElement childElement, bool undoRedo)
        {
            int result = base.AddChildElement(childElement, undoRedo);
            // The child's section parent is set to this dormer whatever index the base add
            // returned.
            BaseRoofShape.SetSectionParent(childElement, this);
            return result;
        }

        public override bool IsMutableBy(Modifications modification)
        {
            bool result;
            // Only moving is allowed; because AnyFlagsSet is used, a combination that includes
            // Move also returns true, while any modification without Move returns false.
            if (FlagSet.AnyFlagsSet(modification, Modifications.Move))
            {
                result = true;
            }
            else
            {
                result = false;
            }
            return result;
        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                // Exceptions from the base update are logged and swallowed, so callers never see a
                // failed update.
                base.UpdateModified(eventArgs);
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Debug);
            }
        }

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            // Precondition: the parent must be a BaseRoofSection. Its section data becomes the
            // ParentSection of the dormer properties, restoring the link after references are
            // rebuilt.
            BaseRoofSection baseRoofSection = this.Parent as BaseRoofSection;
            this.DormerProperties.ParentSection = (RoofSection)baseRoofSection.SectionProperties.Data;
        }

        /// <summary>
        /// No work is done here; solids are built through CreateSolids, which calls
        /// ConstructSolidGeometry.
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
        }

        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
        }

        /// <summary>
        /// Matches each given wall to one child roof section. The wall's centre line is shifted by
        /// half its thickness to one face and compared with every section's reference edge. On the
        /// first match, the section's wall GUID is cleared and the wall's layout is stored as
        /// front, left or right according to the wall subtype (0, 1 or 2). Other subtypes store
        /// nothing. Only direct child sections are searched.
        /// </summary>
        internal void AssignWallLayouts(BaseObjectCollList walls)
        {
            try
            {
                BaseObjectCollList baseObjectCollList = base.FindChildren(typeof(BaseRoofSection), false);
                double secondResult = 0.001;
                foreach (BaseWall baseWall in walls)
                {
                    RayXYZ rayXYZ = new RayXYZ(baseWall.CenterLine, null);
                    // The direction is normalized so the offset below has length exactly half the
                    // thickness.
                    Vector3 vector = rayXYZ.Dir.Normalized();
                    // (-y, x) is the direction turned a quarter turn counterclockwise. Example:
                    // direction (1,0) and thickness 0.3 give v = (0, 0.15); subtracting it moves
                    // the origin from y = 0 to y = -0.15, onto the face to the right of the
                    // direction of travel.
                    Vector3 v = new Vector3(-vector.y, vector.x, 0.0) * (0.5 * baseWall.Thickness);
                    rayXYZ.Org -= v;
                    foreach (BaseRoofSection baseRoofSection in baseObjectCollList)
                    {
                        RayXYZ l = new RayXYZ(baseRoofSection.SectionProperties.Data.ReferenceEdge, null);
                        // Lines within a tolerance of 0.001 count as matching.
                        if (RayXYZ.LineAboutLine(rayXYZ, l, 0.001, ref secondResult))
                        {
                            // The layout is stored through the setter below, and the getters read
                            // that stored value before trying any GUID lookup.
                            baseRoofSection.SectionProperties.Data.WallInfo.WallGuid = Guid.Empty;
                            switch (baseWall.LayoutProps.BaseObjectSubType)
                            {
                                case 0:
                                    this.FrontWallLayoutProps = baseWall.LayoutProps;
                                    break;
                                case 1:
                                    this.LeftWallLayoutProps = baseWall.LayoutProps;
                                    break;
                                case 2:
                                    this.RightWallLayoutProps = baseWall.LayoutProps;
                                    break;
                            }
                            // Stops at the first matching section, so a wall never sets a layout
                            // twice.
                            break;
                        }
                    }
                }
                ((DormerShapeProperties)this.DormerProperties).ClearBuffer();
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Rewires each cloned section's wall GUID to point at this dormer's own walls. It relies
        /// on source and clone listing sections and walls in the same order. Example: if source
        /// section 1 refers to the wall at index 2 in the source's wall list, section 1 here gets
        /// the GUID of this dormer's wall at index 2.
        /// </summary>
        internal void CopyWallReferencesFrom(BaseDormerShape source)
        {
            BaseObjectCollList baseObjectCollList = base.FindChildren(typeof(BaseRoofSection), false);
            BaseObjectCollList baseObjectCollList2 = source.FindChildren(typeof(BaseRoofSection), false);
            BaseObjectCollList baseObjectCollList3 = base.FindChildren(typeof(BaseWall), false);
            BaseObjectCollList baseObjectCollList4 = source.FindChildren(typeof(BaseWall), false);
            // Exactly three section pairs are processed; each pair has its own try, so a missing
            // section or wall is logged and the remaining indices still run.
            for (int i = 0; i < 3; i++)
            {
                try
                {
                    BaseRoofSection baseRoofSection = baseObjectCollList2[i] as BaseRoofSection;
                    BaseRoofSection baseRoofSection2 = baseObjectCollList[i] as BaseRoofSection;
                    int index = baseObjectCollList4.IndexOfKey(baseRoofSection.SectionProperties.Data.WallInfo.WallGuid);
                    // A GUID not found in the source walls gives -1, which leaves this section's
                    // wall GUID unchanged.
                    if (index >= 0 && index < baseObjectCollList3.Count)
                    {
                        BaseWall baseWall = baseObjectCollList3[index] as BaseWall;
                        baseRoofSection2.SectionProperties.Data.WallInfo.WallGuid = baseWall.ObjectGuid;
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(null, ex.StackTrace, LoggingType.Debug);
                }
            }
            ((DormerShapeProperties)this.DormerProperties).ClearBuffer();
        }

        public override void InitDelegates(TreeMutationReason reason)
        {
            // When the roof is the root of the delegate setup, this dormer takes over the
            // delegates itself; otherwise the base class handles them.
            if (BaseRoofShape.InitDelegatesWithRoofAsRoot(true, this, reason))
            {
                switch (reason)
                {
                    case TreeMutationReason.None:
                        break;
                    case TreeMutationReason.Inserted:
                        // On insertion the sections are first placed against the parent section,
                        // and then this dormer supplies both the update data and the update
                        // callbacks.
                        this.SetSectionCoordinates(base.FindParent(typeof(BaseRoofSection)) as BaseRoofSection);
                        base.Tree.SetGetUpdateDataDelegate = this;
                        base.Tree.SetUpdateDelegates = this;
                        break;
                    // Reasons other than None and Inserted register only the update callbacks.
                    default:
                        base.Tree.SetUpdateDelegates = this;
                        break;
                }
            }
            else
            {
                base.InitDelegates(reason);
            }
        }

        /// <summary>
        /// Does nothing in this class; being virtual, a subclass may override it.
        /// </summary>
        public virtual void RebuildTree(AECElement sender, object data)
        {
        }

        public override void UpdateTree(Document.UndoMode undoMode, object updateData, bool reactive, bool replace, bool sendEvents)
        {
            // Sections are repositioned before the base update so it works on their current
            // positions.
            this.SetSectionCoordinates(base.FindParent(typeof(BaseRoofSection)) as BaseRoofSection);
            base.UpdateTree(undoMode, updateData, reactive, replace, sendEvents);
        }

        public override AECElement CloneWithChildren(TypeList types, bool recursive, Type recursiveStop, bool guidsBeOver)
        {
            // The types and recursive arguments are replaced by null and true, so every child is
            // cloned at every depth; only recursiveStop and guidsBeOver are passed through.
            BaseDormerShape baseDormerShape = base.CloneWithChildren(null, true, recursiveStop, guidsBeOver) as BaseDormerShape;
            // The copy's section references and wall GUIDs are then remapped to its own children
            // rather than the source's.
            BaseRoofShape.CopySectionReferences(baseDormerShape, this);
            baseDormerShape.CopyWallReferencesFrom(this);
            return baseDormerShape;
        }

        /// <summary>
        /// Linear search over direct child sections by GUID; returns null when none matches.
        /// </summary>
        public BaseRoofSection FindRoofSection(Guid sectionReference)
        {
            foreach (BaseRoofSection baseRoofSection in base.FindChildren(typeof(BaseRoofSection), false))
            {
                if (baseRoofSection.ObjectGuid == sectionReference)
                {
                    return baseRoofSection;
                }
            }
            return null;
        }

        /// <summary>
        /// Index into the direct child sections in list order; any index out of range gives null
        /// rather than throwing.
        /// </summary>
        public BaseRoofSection GetRoofSection(int index)
        {
            BaseObjectCollList baseObjectCollList = base.FindChildren(typeof(BaseRoofSection), false);
            BaseRoofSection result;
            if (index >= 0 && index < baseObjectCollList.Count)
            {
                result = (baseObjectCollList[index] as BaseRoofSection);
            }
            else
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Clears the properties buffer before the section parents are reassigned; failures are
        /// logged only.
        /// </summary>
        public override void RoofsectionsSetParent()
        {
            try
            {
                DormerShapeProperties dormerShapeProperties = this.DormerProperties as DormerShapeProperties;
                if (dormerShapeProperties != null)
                {
                    dormerShapeProperties.ClearBuffer();
                }
                BaseRoofShape.SetSectionParents(this);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Returns the DormerShapeProperties entry of the property set, or null when it is missing,
        /// of another type, or the lookup throws. Many members here dereference this result
        /// directly.
        /// </summary>
        public override DormerBaseProperties DormerProperties
        {
            get
            {
                DormerBaseProperties result;
                try
                {
                    result = (this.objectProps.GetTypedObject(typeof(DormerShapeProperties)) as DormerBaseProperties);
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                    result = null;
                }
                return result;
            }
        }

        /// <summary>
        /// Uses the same DormerShapeProperties entry, seen as roof style properties; null if it is
        /// not of that type.
        /// </summary>
        public override RoofStyleBaseProperties RoofProps
        {
            get
            {
                return this.objectProps.GetTypedObject(typeof(DormerShapeProperties)) as RoofStyleBaseProperties;
            }
        }

        /// <summary>
        /// Looks up a direct child wall by its GUID key; returns null when there is no such wall.
        /// </summary>
        private BaseLayoutProperties FindWallLayoutProps(Guid wallGuid)
        {
            BaseWall baseWall = base.FindChildren(typeof(BaseWall), false).GetByKey(wallGuid) as BaseWall;
            BaseLayoutProperties result;
            if (baseWall != null)
            {
                result = baseWall.LayoutProps;
            }
            else
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Prefers the layout stored on the base; when that is null it looks up the wall named by
        /// the front section's wall info. Any exception, for example a null DormerProperties, gives
        /// null.
        /// </summary>
        public override BaseLayoutProperties FrontWallLayoutProps
        {
            get
            {
                BaseLayoutProperties result;
                try
                {
                    BaseLayoutProperties frontWallLayoutProps = base.FrontWallLayoutProps;
                    BaseLayoutProperties result2;
                    if (frontWallLayoutProps == null)
                    {
                        result2 = this.FindWallLayoutProps(this.DormerProperties.SecFront.WallInfo.WallGuid);
                    }
                    else
                    {
                        result2 = frontWallLayoutProps;
                    }
                    result = result2;
                }
                catch
                {
                    result = null;
                }
                return result;
            }
            set
            {
                base.FrontWallLayoutProps = value;
            }
        }

        /// <summary>
        /// Same lookup order as the front layout, using the left section's wall GUID.
        /// </summary>
        public override BaseLayoutProperties LeftWallLayoutProps
        {
            get
            {
                BaseLayoutProperties result;
                try
                {
                    BaseLayoutProperties leftWallLayoutProps = base.LeftWallLayoutProps;
                    BaseLayoutProperties result2;
                    if (leftWallLayoutProps == null)
                    {
                        result2 = this.FindWallLayoutProps(this.DormerProperties.SecLeft.WallInfo.WallGuid);
                    }
                    else
                    {
                        result2 = leftWallLayoutProps;
                    }
                    result = result2;
                }
                catch
                {
                    result = null;
                }
                return result;
            }
            set
            {
                base.LeftWallLayoutProps = value;
            }
        }

        /// <summary>
        /// Same lookup order as the front layout, using the right section's wall GUID.
        /// </summary>
        public override BaseLayoutProperties RightWallLayoutProps
        {
            get
            {
                BaseLayoutProperties result;
                try
                {
                    BaseLayoutProperties rightWallLayoutProps = base.RightWallLayoutProps;
                    BaseLayoutProperties result2;
                    if (rightWallLayoutProps == null)
                    {
                        result2 = this.FindWallLayoutProps(this.DormerProperties.SecRight.WallInfo.WallGuid);
                    }
                    else
                    {
                        result2 = rightWallLayoutProps;
                    }
                    result = result2;
                }
                catch
                {
                    result = null;
                }
                return result;
            }
            set
            {
                base.RightWallLayoutProps = value;
            }
        }

        /// <summary>
        /// Turns template sections into child sections. Templates whose reference edge is no longer
        /// than 0.0001 are skipped as degenerate. Each kept template has its parents set, is
        /// wrapped in a BaseRoofSection, is added as a child without undo, and has its shape
        /// structure rebuilt from its own data.
        /// </summary>
        internal void CreateSectionsFromTemplate(RoofSectionList templateSections)
        {
            try
            {
                foreach (RoofSection roofSection in templateSections)
                {
                    if (roofSection.ReferenceEdge.Length > 0.0001)
                    {
                        roofSection.SetParents();
                        BaseRoofSection el = new BaseRoofSection(base.Document, roofSection);
                        int num = this.AddChildElement(el, false);
                        el.ChangeSectionShapeStructure(el.SectionProperties.Data);
                    }
                }
                // Clear runs only after every template has been added; an exception anywhere in
                // the loop skips it.
                this.DormerProperties.Clear();
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Uses the template list held by the dormer properties; errors are logged against this
        /// element.
        /// </summary>
        internal void CreateSectionsFromTemplate()
        {
            try
            {
                this.CreateSectionsFromTemplate(this.DormerProperties.TemplateRoofSections);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
        }

        public override void CopyValuesToGarmeZo(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
        {
            // With no child sections, a trace message is written and the base copy runs on the
            // dormer's own data.
            BaseObjectCollList baseObjectCollList = base.FindChildren(typeof(BaseRoofSection), false);
            if (baseObjectCollList.Count < 1)
            {
                Trace.WriteLine(A.SL.L(209979));
                base.CopyValuesToGarmeZo(parentSection, destination, dormerIndex);
            }
            else
            {
                DormerShapeProperties dormerShapeProperties = this.DormerProperties as DormerShapeProperties;
                if (dormerShapeProperties == null)
                {
                    base.CopyValuesToGarmeZo(parentSection, destination, dormerIndex);
                }
                else
                {
                    try
                    {
                        // Each of the first three sections refreshes its data and stamps it, and
                        // its creases, with their own GUIDs. GetSectionElement later resolves a
                        // section through BaseObjectReference. An exception, such as having fewer
                        // than three sections, ends the stamping silently, and the base copy still
                        // runs.
                        dormerShapeProperties.ClearBuffer();
                        for (int i = 0; i < 3; i++)
                        {
                            BaseRoofSection baseRoofSection = (BaseRoofSection)baseObjectCollList[i];
                            Section data = baseRoofSection.SectionProperties.Data;
                            baseRoofSection.CreateAndFillSectionData(ref data);
                            data.BaseObjectReference = baseRoofSection.ObjectGuid;
                            foreach (BaseRoofCrease baseRoofCrease in baseRoofSection.FindChildren(typeof(BaseRoofCrease), false))
                            {
                                baseRoofCrease.CreaseProperties.Data.BaseObjectReference = baseRoofCrease.ObjectGuid;
                            }
                        }
                    }
                    catch
                    {
                    }
                    base.CopyValuesToGarmeZo(parentSection, destination, dormerIndex);
                }
            }
        }

        /// <summary>
        /// Resolves a computed section back to its tree element. This needs a Section whose
        /// ParentObject is a BaseRoofShape; anything else returns null. As a side effect, the
        /// matched section becomes this dormer's ParentSection.
        /// </summary>
        public override AECElement GetSectionElement(RoofSection parentSection)
        {
            AECElement result;
            if (parentSection == null)
            {
                result = null;
            }
            else
            {
                Section section = parentSection as Section;
                if (section == null)
                {
                    result = null;
                }
                else
                {
                    BaseRoofShape baseRoofShape = section.ParentObject as BaseRoofShape;
                    if (baseRoofShape == null)
                    {
                        result = null;
                    }
                    else
                    {
                        base.ParentSection = section;
                        result = baseRoofShape.FindRoofSection(section.BaseObjectReference);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// If the dormer already sits under the given section, the roof is recomputed from the
        /// current element values. Otherwise the dormer is added under the section, the surfaces
        /// are rebuilt, and the walls are placed on the roof's foil. Returns false for a
        /// non-section argument, a section outside a roof shape, a failed rebuild, or any
        /// exception.
        /// </summary>
        public override bool InsertIntoRoof(AECElement roofSection)
        {
            bool result;
            try
            {
                BaseRoofSection baseRoofSection = roofSection as BaseRoofSection;
                if (baseRoofSection == null)
                {
                    result = false;
                }
                else
                {
                    BaseRoofShape baseRoofShape = baseRoofSection.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                    if (baseRoofShape == null)
                    {
                        result = false;
                    }
                    else
                    {
                        // Before the dormer is added, FindParent may give no BaseRoofSection; the
                        // cast then yields null and PlaceSections leaves the sections where they
                        // are.
                        this.SetSectionCoordinates(base.FindParent(typeof(BaseRoofSection)) as BaseRoofSection);
                        if (baseRoofSection.FindChildren(typeof(BaseDormerShape), false).Contains(this))
                        {
                            baseRoofShape.CopyValuesTo(baseRoofShape.Roof);
                            result = baseRoofShape.Roof.ComputeRoof();
                        }
                        else
                        {
                            baseRoofSection.AddChildElement(this, false);
                            if (baseRoofShape.RebuildSurfaces(true))
                            {
                                base.PlaceWalls(baseRoofShape.Foil, false);
                                result = true;
                            }
                            else
                            {
                                result = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                result = false;
            }
            return result;
        }

        public override bool InsertIntoRoof(RoofSection parentSection, bool addChild)
        {
            // Holds whether the views were disabled here, so the finally block re-enables only
            // what this call disabled.
            bool enableAllViewMans = false;
            bool result;
            try
            {
                enableAllViewMans = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.None);
                Section section = parentSection as Section;
                if (section == null)
                {
                    result = false;
                }
                else
                {
                    BaseRoofShape baseRoofShape = section.ParentObject as BaseRoofShape;
                    if (baseRoofShape == null)
                    {
                        result = false;
                    }
                    else
                    {
                        // The whole roof shape is recorded in a closed undo group before anything
                        // changes, so the insertion can be undone as one step.
                        TreeUndoEntry treeUndoEntry = new TreeUndoEntry(this.Document, UndoManager.UndoType.UndoGroup, ResourceHelper.GetString(A.SL.L(194338)));
                        treeUndoEntry.AddUndoElement(baseRoofShape);
                        treeUndoEntry.CloseEntry();
                        RoofStyleBaseProperties roofProps = baseRoofShape.RoofProps;
                        base.ParentSection = section;
                        // The target section is found through the GUID stamped on the section data
                        // by CopyValuesToGarmeZo; if no child of the roof carries it, false is
                        // returned.
                        BaseRoofSection baseRoofSection = baseRoofShape.FindRoofSection(section.BaseObjectReference);
                        if (baseRoofSection == null)
                        {
                            result = false;
                        }
                        else
                        {
                            this.SetSectionCoordinates(base.FindParent(typeof(BaseRoofSection)) as BaseRoofSection);
                            if (baseRoofSection.FindChildren(typeof(BaseDormerShape), false).Contains(this))
                            {
                                baseRoofShape.CopyValuesTo(baseRoofShape.Roof);
                                result = baseRoofShape.Roof.ComputeRoof();
                            }
                            else
                            {
                                int num = baseRoofSection.AddChildElement(this, false);
                                // Unlike the element overload, this path does not place walls
                                // after rebuilding the surfaces.
                                result = baseRoofShape.RebuildSurfaces(true);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                result = false;
            }
            finally
            {
                if (enableAllViewMans)
                {
                    this.Document.EnableAllViewMans(true);
                }
            }
            return result;
        }

        /// <summary>
        /// Acts only when the dormer sits under a section inside a roof shape: the whole roof is
        /// replaced in the document, then the walls are placed on the given foil.
        /// </summary>
        public override void DocumentInsert(Document doc, BFoil foil)
        {
            BaseRoofSection baseRoofSection = base.FindParent(typeof(BaseRoofSection)) as BaseRoofSection;
            if (baseRoofSection != null)
            {
                BaseRoofShape baseRoofShape = baseRoofSection.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                if (baseRoofShape != null)
                {
                    baseRoofShape.ReplaceRoofInDocument(true, foil);
                    base.PlaceWalls(foil);
                }
            }
        }

        protected override bool CreateSolids()
        {
            // Geometry problems are caught and logged inside ConstructSolidGeometry, so this
            // always reports success.
            this.ConstructSolidGeometry();
            return true;
        }

        /// <summary>
        /// Moves the reference edges of up to three sections into place beside the parent section's
        /// reference edge. In dormer-local coordinates, edge 0 runs from the origin to (Width,0),
        /// edge 1 runs from (0,1) back to the origin, and edge 2 runs from (Width,0) to (Width,1).
        /// Sections beyond the first three, or entries that are not BaseRoofSection, are left
        /// untouched. Nothing happens without a parent section.
        /// </summary>
        internal void PlaceSections(BaseRoofSection parentSection, BaseObjectCollList sections, DormerBaseProperties props)
        {
            if (parentSection != null)
            {
                Line3 referenceEdge = parentSection.SectionProperties.Data.ReferenceEdge;
                Vector3 vector = referenceEdge.p2 - referenceEdge.p1;
                // The transform combines the dormer's local position, a Z rotation by the negated
                // angle of the parent edge, and the parent edge's start point. Example: an edge
                // from (0,0) to (0,5) gives Atan2(5,0) = π/2, so the rotation is by -π/2.
                Matrix34 matrix = Matrix34.Translation(props.LocalPosition.x, props.LocalPosition.y, 0.0) * Matrix34.RotationZ(-Util.Atan2(vector.y, vector.x)) * Matrix34.Translation(referenceEdge.p1.x, referenceEdge.p1.y, referenceEdge.p1.z);
                Line3[] array = new Line3[]
                {
          new Line3(0.0, 0.0, 0.0, props.Width, 0.0, 0.0),
          new Line3(0.0, 1.0, 0.0, 0.0, 0.0, 0.0),
          new Line3(props.Width, 0.0, 0.0, props.Width, 1.0, 0.0)
                };
                for (int i = 0; i < 3; i++)
                {
                    if (i < sections.Count)
                    {
                        BaseRoofSection baseRoofSection = sections[i] as BaseRoofSection;
                        if (baseRoofSection != null)
                        {
                            Section data = baseRoofSection.SectionProperties.Data;
                            data.ReferenceEdge.p1 = matrix.MultPoint(array[i].p1);
                            data.ReferenceEdge.p2 = matrix.MultPoint(array[i].p2);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Works only with DormerShapeProperties; the direct child sections are placed and then the
        /// buffer is cleared, since the edges have changed.
        /// </summary>
        public void SetSectionCoordinates(BaseRoofSection parentSectionElement)
        {
            DormerShapeProperties dormerShapeProperties = this.DormerProperties as DormerShapeProperties;
            if (dormerShapeProperties != null)
            {
                BaseObjectCollList baseObjectCollList = base.FindChildren(typeof(BaseRoofSection), false);
                this.PlaceSections(parentSectionElement, baseObjectCollList, dormerShapeProperties);
                dormerShapeProperties.ClearBuffer();
            }
        }

        /// <summary>
        /// Rebuilds the dormer solids in a fixed order. First the visualization and old solids are
        /// dropped and roof solids and materials are initialised. Then each direct child section
        /// builds its own solid before the dormer's solids are made from them. Finally the child
        /// walls' centre lines are copied from axes computed against the back plane.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            try
            {
                if (this.visualizationObject != null)
                {
                    this.DisposeVisualizationObject(false);
                }
                base.ClearSolidGeometry();
                base.InitRoofSolids();
                base.InitMaterials();
                foreach (BaseRoofSection baseRoofSection in base.FindChildren(typeof(BaseRoofSection), false))
                {
                    baseRoofSection.ConstructSolidGeometry();
                }
                // Roof structure is included only when the dormer lies inside a roof shape whose
                // shape properties are not set to free timber work.
                base.WithRoofStructure = false;
                BaseRoofShape baseRoofShape = base.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                if (baseRoofShape != null && !baseRoofShape.ShapeProps.IsFreeTimberWork)
                {
                    base.WithRoofStructure = true;
                }
                // This calls the base implementation, not this class's CreateSolids override,
                // which would call back into this method.
                base.CreateSolids();
                BaseObjectCollList baseObjectCollList = base.FindChildren(typeof(BaseWall), false);
                if (baseObjectCollList.Count > 0)
                {
                    PlanePN backPlane = base.GetBackPlane();
                    foreach (BaseWall baseWall in baseObjectCollList)
                    {
                        Line3 wallAxis = base.GetWallAxis(baseWall, backPlane);
                        // Walls for which no axis is found keep their current centre line.
                        if (wallAxis != null)
                        {
                            baseWall.CenterLine.CopyValuesFrom(wallAxis);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
        }

        public override bool Rebuild()
        {
            // Always reports that no rebuild took place.
            return false;
        }
    }
}
