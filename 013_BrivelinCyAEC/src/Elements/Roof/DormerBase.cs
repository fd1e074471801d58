/*
 * Lets the user place a dormer on a roof section by hovering over it and clicking. DormerToolBase
 * loads the dormer, wall and layout property sets, keeps a static list of roof surfaces, and
 * builds preview faces from a temporary dormer computed through GarmeZoStyle. DormerToolOnePoint
 * picks the section under the mouse on each move to refresh the preview, and again on mouse down.
 * TransferPoint then converts the point to section-local coordinates and shows a dialog. If the
 * dialog is accepted, it inserts the dormer into the roof and the document with view managers and
 * clipping suspended, then rebuilds the surface list.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using GarmeZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyCatalog;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Elements.Layer;

using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyAEC.Elements.Roof
{
    #region Abstract DormerToolBase class
    /// <summary>
    /// This class allows for insertion of dormers.
    /// </summary>
    public abstract class DormerToolBase : Tool
    {
        #region Private Fields
        /// <summary>
        /// Wall property entries, one per wall location, added by the constructor in Front, Left,
        /// Right order; every property list built for a dormer appends them right after the dormer
        /// properties.
        /// </summary>
        private BasePropertiesCollList m_wallProps    = new BasePropertiesCollList();
        private BasePropertiesCollList m_layoutProps  = new BasePropertiesCollList();
        #endregion

        #region Protected Fields
        /// <summary>
        /// Assigned by OnInitProperties; CreateTheCursor and TransferPoint overwrite its parent
        /// section and local position each time they run.
        /// </summary>
        protected DormerBaseProperties    dormerProps             = null;

        /// <summary>
        /// Roof section last picked under the mouse, or null when nothing was hit; TransferPoint
        /// and GetWallOfDormer read its reference edge without a null check.
        /// </summary>
        protected RoofSection             mCurrentSection         = null;
        protected eDormerTypes            mType                   = eDormerTypes.Gable;

        /// <summary>
        /// Preview faces for the cursor; null after a failed pick or when CreateTheCursor refuses
        /// the dormer type, empty when the roof computation fails.
        /// </summary>
        public    Poly3List               mCursorFaces            = null;

        /// <summary>
        /// Static, so every dormer tool instance shares one buffer; ClearRoofSurfaceBuffer sets it
        /// to null and PickRoofSurface rebuilds it on demand.
        /// </summary>
        protected static List<AECRoofSurface> mSurfaces           = new List<AECRoofSurface>();
        #endregion

        #region Constructors
        public DormerToolBase(Document doc, BFoil foil, string undoText, Cursor cursor,
                              Tool.ExclusiveMode exclusiveMode, eDormerTypes dtyp)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            // Must be set before OnInitProperties, because the property lookup there is keyed by
            // the dormer type.
            mType = dtyp;
            // A virtual call from the constructor: an override runs before the derived constructor
            // body, so it cannot rely on fields that constructor sets; dormerProps must be
            // non-null afterwards for the next statement.
            OnInitProperties();

            // Instantiate Material Records
            dormerProps.Materials.InstantiateVisuMaterials(true);

            // Wall entries must be added in this order, since the dormer receives them as one flat
            // list after its own properties.
            this.InitializeWallProps(WallLocation.Front);
            this.InitializeWallProps(WallLocation.Left);
            this.InitializeWallProps(WallLocation.Right);

            this.InitializeLayoutProps(WallLocation.Front);
            this.InitializeLayoutProps(WallLocation.Left);
            this.InitializeLayoutProps(WallLocation.Right);

            // Each new tool replaces the shared surface buffer with a fresh scan of its own foil.
            CreateSufaceBuffer();

            // Replaces the cursor passed to the base constructor with one bound to this tool, so
            // it can read the preview faces.
            this.cursor = new CursorDormer(this);
        }

        private void InitializeWallProps(WallLocation wallLoc)
        {
            // Entries are keyed by the BaseDormer type plus the wall location as an int, so each
            // location has its own set.
            var wallProp = (BaseWallProperties)Application.BaseProps.FindBaseProperties(typeof(BaseDormer),
                                                    (int)wallLoc, typeof(BaseWallProperties));

            if (wallProp == null)
            {
                // With no stored entry, a new one is created and filled from the Tools
                // configuration category for that property type.
                wallProp = new BaseWallProperties(typeof(BaseDormer), (int)wallLoc, true);

                // Read defaults from the Config
                var ded = new CyDialogDefaultsEventArgs();
                ded.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.Tools, wallProp)];
                wallProp.ReadDefaults(ded);
            }

            // Found entries can also lack materials, so this check runs after both lookup paths.
            if (wallProp.Materials.Count == 0)
            {
                wallProp.CreateDefaultMaterials();
            }

            wallProp.Materials.InstantiateVisuMaterials(true);
            m_wallProps.Add(wallProp);
        }

        private void InitializeLayoutProps(WallLocation wallLoc)
        {
            // Same lookup and default handling as the wall entries, but without the
            // default-material step.
            var layoutProp = (BaseLayoutProperties)Application.BaseProps.FindBaseProperties(typeof(BaseDormer), (int)wallLoc,
                                                       typeof(BaseLayoutProperties));
            if (layoutProp == null)
            {
                layoutProp = new BaseLayoutProperties(typeof(BaseDormer), (int)wallLoc, true);

                // Read defaults from the Config
                var ded = new CyDialogDefaultsEventArgs();
                ded.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.Tools, layoutProp)];
                bool didReadDefaults = layoutProp.ReadDefaults(ded);
            }

            layoutProp.Materials.InstantiateVisuMaterials(true);
            int indexProp = m_layoutProps.Add(layoutProp);
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Collects every AECRoofSurface below each BaseRoof on the tool's foil into the shared
        /// buffer; errors are logged and not rethrown.
        /// </summary>
        protected virtual void CreateSufaceBuffer()
        {
            try
            {
                // The list is replaced before the scan, so after an exception it holds only the
                // surfaces found up to that point.
                mSurfaces = new List<AECRoofSurface>();
                foreach (BaseObject baseObj in foil.BaseObjectList)
                    if (baseObj as BaseRoof != null)
                    {
                        BaseRoof roof = baseObj as BaseRoof;
                        if (roof != null)
                        {
                            #region Process child roof surfaces under the passed base object
                            foreach (AECRoofSurface roofSurface in roof.FindChildren(typeof(AECRoofSurface), true, typeof(BaseDormer)))
                            {
                                mSurfaces.Add(roofSurface);
                            }
                            #endregion
                        }
                    }
            }
            catch (Exception exc)
            {
                #region Log error info
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
                #endregion
            }
        }

        /// <summary>
        /// Returns the first wall under interPt that lies on the tool's foil and runs parallel to
        /// the current section's reference edge, or null when none matches or an error occurs.
        /// </summary>
        internal BaseWall GetWallOfDormer(Vector3 interPt, ViewMapGeo viewMap)
        {
            try
            {
                Line3 ctrLine = mCurrentSection.ReferenceEdge;
                // Find Wall to host this thing
                Vector3 pivotpoint = (ctrLine.p1 + ctrLine.p2) * 0.5;
                Vector3 vDir = Vector3.Normalize(ctrLine.p2 - ctrLine.p1);

                BaseWall result = null;

                #region Find a wall of the same foil with a parallel direction
                ObjectDetectionArgs odArgs = new ObjectDetectionArgs();
                odArgs.IncludeTypes.Add(typeof(BaseWall));
                // The world point is mapped to device coordinates so the view's hit test can be
                // used, limited to BaseWall objects.
                BaseObjectCollList bocl = viewMap.ObjectsUnderCursor(viewMap.WCtoDC(interPt), odArgs);
                if (bocl != null)
                    foreach (BaseObject baseObj in bocl)
                    {
                        BaseWall tmpWall = baseObj as BaseWall;
                        if (tmpWall != null)
                        {
                            if (foil.Equals(tmpWall.Foil))
                            {
                                Vector3 wallDir = tmpWall.Direction;
                                // For unit vectors the cross product length is the sine of the
                                // angle between them, and 0.0017 is about sin 0.1°; walls pointing
                                // the opposite way pass as well.
                                if (Vector3.CrossProduct(vDir, wallDir).Length < 0.0017/*_10th_deg*/)
                                {
                                    result = tmpWall;
                                    break;
                                }
                            }
                        }
                    }
                #endregion
                return result;
            }
            catch (Exception exc)
            {
                #region Log error info
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
                #endregion
                return null;
            }
        }

        /// <summary>
        /// A null buffer, as left by ClearRoofSurfaceBuffer, is rebuilt before any pick.
        /// </summary>
        protected virtual AECRoofSurface PickRoofSurface(Ray viewRay, ref Vector3 outInterPt)
        {
            if (mSurfaces == null)
            {
                CreateSufaceBuffer();
                if (mSurfaces == null)
                    return null;
            }

            return null;
        }

        /// <summary>
        /// Fills dormerProps either from a clone of the stored entry for mType or, when none
        /// exists, from a new set read from configuration, and makes sure it has materials.
        /// </summary>
        protected virtual void OnInitProperties()
        {
            // Find first in properties for this type of tool
            var foundProp = (DormerBaseProperties)Application.BaseProps.FindBaseProperties(typeof(BaseDormer),
                                                    (int)mType, typeof(DormerBaseProperties));

            if (foundProp == null)
            {
                dormerProps = new DormerBaseProperties(mType);

                // Read defaults from the Config
                var ded     = new CyDialogDefaultsEventArgs();
                ded.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.Tools, dormerProps)];
                bool didReadDefaults = dormerProps.ReadDefaults(ded);
            }
            else
            {
                // The tool works on a clone of the stored entry rather than on the entry itself.
                dormerProps = (foundProp.Clone() as DormerBaseProperties);
            }

            if (dormerProps.Materials.Count == 0)
            {
                dormerProps.CreateDefaultMaterials();
            }
        }

        /// <summary>
        /// Factory that derived tools can override; cursorring is true for preview dormers built by
        /// CreateTheCursor and false for the one TransferPoint inserts.
        /// </summary>
        protected virtual BaseDormer NewDormer(Vector2 refPoint, RoofSection pickedSection, BasePropertiesCollList propsList, bool cursorring)
        {
            var dormer = new BaseDormer(document, mType, pickedSection, refPoint, cursorring, propsList);
            return dormer;
        }
        #region CreateTheCursor
        /// <summary>
        /// Builds a temporary dormer at interPt and returns only the faces the roof solver
        /// attributes to the dormer, raised by the story level. Returns null for eyebrow,
        /// trapezoidal and prismatic dormers on sections with more than one crease.
        /// </summary>
        protected Brivelin.CyMath.Collections.Poly3List CreateTheCursor(RoofSection pickedSection, Vector3 interPt)
        {
            Brivelin.CyMath.Collections.Poly3List cursorFaces = new Brivelin.CyMath.Collections.Poly3List();

            Line3 refEdge = pickedSection.ReferenceEdge;
            Vector3 dir = refEdge.p2 - refEdge.p1;

            // Moves the point into a frame with its origin at the reference edge's start and its
            // axis along the edge; only x and y are used (z is passed as 0), giving a 2D position
            // on the section.
            Brivelin.CyMath.Vector2 localPos = (Matrix34.Translation(-refEdge.p1.x, -refEdge.p1.y, -refEdge.p1.z) *
                                      Matrix34.RotationZ(Brivelin.CyMath.Util.Atan2(dir.y, dir.x))).MultPointUV(interPt.x, interPt.y, 0);
            
            DormerProps.ParentSection = pickedSection;
            DormerProps.LocalPosition = localPos;

            // The list order is the dormer properties, then the three wall entries, then the three
            // layout entries.
            var propsList = new BasePropertiesCollList();
            int indexDorm = propsList.Add(DormerProps);

            propsList.AddRange(m_wallProps);
            propsList.AddRange(m_layoutProps);

            if (pickedSection.RoofCreases.Count > 1)
            {
                if (dormerProps.Typ == eDormerTypes.Eyebrow || dormerProps.Typ == eDormerTypes.Trapezoidal || dormerProps.Typ == eDormerTypes.Prismatic)
                    return null;
            }

            // A preview dormer: it is used only to get the temporary roof for the solver.
            BaseDormer dormer = NewDormer(localPos, pickedSection, propsList, true);
            
            // Create garmeZo out of it
            GarmeZoStyle garmeZo = new GarmeZoStyle();

            // The temporary roof may be null; garmeZo then keeps its default values.
            BaseRoof tmpBaseRoof = dormer.ParentRoofTemporary;

            if (tmpBaseRoof != null)
                tmpBaseRoof.CopyValuesTo(garmeZo);

            // Solver coordinates are relative to the story, so the story level is added to z for
            // the faces to sit at their world height; with no story, the offset stays 0.
            double levelOffset = 0.0;
            #region Determine Parent's level
            BStory myStory = AECManager.GetStoryFromFoil(this.Document, this.foil);
            if (myStory != null)
                levelOffset = myStory.Level;
            #endregion

            // If the solver fails, the list is returned empty instead of null.
            if (garmeZo.ComputeRoof())
            {
                foreach (GarmeZoSurface rs in garmeZo.GetRoofPolygons())
                {
                    // Faces of the host roof itself are skipped, so the cursor draws only the
                    // dormer.
                    if (rs.IsFromDormer)
                    {
                        Poly3 polyProj = new Poly3();
                        foreach (Vector3 vec in rs.Points)
                            polyProj.Points.Add(new Vector3(vec.x, vec.y, vec.z + levelOffset));
                        cursorFaces.Add(polyProj);
                    }
                }
            }
            return cursorFaces;
        }
        #endregion

        /// <summary>
        /// Overload for callers that hold a view map: only a ViewMapGeo can produce a view ray, so
        /// any other map yields null.
        /// </summary>
        protected AECRoofSurface PickRoofSurface(IViewMapGeo viewMap, Point mousePt, ref Vector3 interPt)
        {
            ViewMapGeo vMap = viewMap as ViewMapGeo;
            if (vMap != null)
            {
                Ray viewRay = vMap.GetViewRay(mousePt);
                return PickRoofSurface(viewRay, ref interPt);
            }
            return null;
        }

        /// <summary>
        /// Returns the section that owns the roof surface hit by the ray through mousePt. It
        /// returns null for non-geometric views, when no surface is hit, or after a logged
        /// exception.
        /// </summary>
        protected RoofSection PickRoofSection(IViewMapGeo viewMap, Point mousePt, ref Vector3 interPt)
        {
            try
            {
                ViewMapGeo vMap = viewMap as ViewMapGeo;
                if (vMap != null)
                {
                    // Get View Parameters
                    Ray viewRay = vMap.GetViewRay(mousePt);

                    // Identify Roof surface
                    AECRoofSurface rSurface = PickRoofSurface(viewRay, ref interPt);

                    if (rSurface != null)
                        return rSurface.ParentRoofSectionData;
                }
                return null;
            }
            catch (Exception exc)
            {
                #region Log error info
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
                #endregion
                return null;
            }
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Reads the tool's last snap result and copies an Intersection snap point into outInterpt.
        /// Quadrant and Tangent snaps are only traced, and outInterpt is left unchanged when there
        /// is no snap data.
        /// </summary>
        internal static void transferPointToDormerTool(Tool dormTool, ref Vector3 outInterpt)
        {
            try
            {
                SnapInfo sInfo = dormTool.LastSnapInfo;

                if (sInfo != null)
                {
                    if (sInfo.Count > 0)
                    {
                        foreach (SnapData sData in sInfo)
                        {
                            switch (sData.Type)
                            {
                                // Each intersection entry overwrites outInterpt, so the last one
                                // in the snap list wins.
                                case SnapData.SnapType.Intersection:
                                    {
                                        System.Diagnostics.Trace.WriteLine(sData.Type.ToString());
                                        outInterpt.CopyValuesFrom(sData.SnapPointWC);
                                    }
                                    break;

                                case SnapData.SnapType.Quadrant:
                                    {
                                        System.Diagnostics.Trace.WriteLine(sData.Type.ToString());
                                    }
                                    break;

                                case SnapData.SnapType.Tangent:
                                    {
                                        System.Diagnostics.Trace.WriteLine(sData.Type.ToString());
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                #region Log error info
                Logging.Log(null, exc.StackTrace, LoggingType.Error);
                #endregion
            }
        }
        #endregion

        #region static ClearBufferSurface
        /// <summary>
        /// The next PickRoofSurface call on any dormer tool rebuilds the buffer from that tool's
        /// foil.
        /// </summary>
        public static void ClearRoofSurfaceBuffer()
        {
            if (mSurfaces != null)
                mSurfaces = null;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Virtual so derived tools can supply another property object; CreateTheCursor and
        /// TransferPoint go through this property.
        /// </summary>
        public virtual DormerBaseProperties DormerProps
        {
            get { return dormerProps; }
        }

        public BasePropertiesCollList WallProps
        {
            get { return m_wallProps; }
        }

        public BasePropertiesCollList LayoutProps
        {
            get { return m_layoutProps; }
        }
        #endregion
    }
    #endregion


    #region DormerToolOnePoint
    /// <summary>
    /// Single-click dormer tool: the mouse position is tracked for the preview, and the click point
    /// becomes the dormer's position on the picked section.
    /// </summary>
    public class DormerToolOnePoint : DormerToolBase
    {
        #region Constructors
        public DormerToolOnePoint(Document doc, BFoil foil, string undoText, Cursor cursor,
                              Tool.ExclusiveMode exclusiveMode, eDormerTypes dtyp)
            : base(doc, foil, undoText, cursor, exclusiveMode, dtyp)
        {
    
        }
        #endregion
        #region Private Fields
        /// <summary>
        /// Hit point of the last mouse-down pick, filled by PickRoofSection through the ref
        /// argument.
        /// </summary>
        private Vector3 m_currentRaysInterpt = null;
        #endregion

        #region Private Methods
        /// <summary>
        /// Clears the preview first, so a move over empty space leaves mCursorFaces null and the
        /// cursor draws nothing.
        /// </summary>
        private void multipurposeMouseShenanigans(IViewMapGeo viewMap, Point mousePt)
        {
            Vector3 interpolPt = null;
            this.mCursorFaces = null;
            mCurrentSection = PickRoofSection(viewMap, mousePt, ref interpolPt);
            if (mCurrentSection != null)
            {
                System.Diagnostics.Trace.WriteLine("PickingDormerRay=" + interpolPt.ToString());
                this.mCursorFaces = this.CreateTheCursor(mCurrentSection, interpolPt);
            }
        }
        #endregion

        #region Override Methods
        public override Tool.Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            Tool.Result rslt = base.OnMouseMove(sender, e, viewMap);

            // Skips the pick and redraw when the tracked point has not changed since the last
            // move.
            if (currentPoint != lastCurrentPoint)
            {
                Point mousePt;
                // In a 2D view, the tracked world point (possibly snapped) is turned back into
                // device coordinates; other views use the raw mouse position.
                if (viewMap is ViewMap2D)
                    mousePt = (viewMap as ViewMap2D).WCtoDC(currentPoint);
                else
                    mousePt = new Point(e.X, e.Y);

                multipurposeMouseShenanigans(viewMap, mousePt);

                CursorDormer cdormer = cursor as CursorDormer;
                if (cdormer != null)
                {
                    // The background is redrawn before the cursor geometry is refreshed, and the
                    // cursor layer is drawn after it.
                    this.UpdateAllViews(ViewUpdateReason.Background);
                    cdormer.UpdateCursor();
                    this.UpdateAllViews(ViewUpdateReason.CursorObject);
                }
            }
            // Always reports Continue, whatever the base handler returned.
            return Result.Continue;
        }

        /// <summary>
        /// Picks the section under the click before base handling; TransferPoint reads
        /// mCurrentSection, and a null section makes it throw and return Result.Exception.
        /// </summary>
        public override Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            Point mousePt = new Point(e.X, e.Y);

            mCursorFaces      = null;
            mCurrentSection   = PickRoofSection(viewMap, mousePt, ref m_currentRaysInterpt);
            return base.OnMouseDown(sender, e, viewMap);
        }

        /// <summary>
        /// Places a dormer at point on mCurrentSection. It returns Success once a dormer is built,
        /// whether the dialog is accepted or canceled, Continue when NewDormer yields null, and
        /// Exception after a logged error.
        /// </summary>
        protected override Result TransferPoint(Vector3 point)
        {
            try
            {
                Line3 ctrLine = mCurrentSection.ReferenceEdge;
                Vector3 vDir       = ctrLine.p2 - ctrLine.p1;

                Matrix34 roofSectToWorld = Matrix34.Translation(-ctrLine.p1.x, -ctrLine.p1.y, -ctrLine.p1.z) *
                                        Matrix34.RotationZ(Util.Atan2(vDir.y, vDir.x));

                Vector2 localPos = roofSectToWorld.MultPointUV(point.x, point.y, 0);

                DormerProps.ParentSection = mCurrentSection;
                DormerProps.LocalPosition = localPos;

                var propsList = new BasePropertiesCollList();
                // The dormer gets a clone of the tool's properties, so later edits to the tool do
                // not change the inserted dormer.
                int indexDorm = propsList.Add(((DormerProps.Clone() as DormerBaseProperties)));

                propsList.AddRange(WallProps);
                propsList.AddRange(LayoutProps);

                BaseDormer dormer = NewDormer(localPos, mCurrentSection, propsList, false);

                if (dormer != null)
                {
                    // Show The Page Dialog
                    var win = (CurrentViewMap.View as Form);

                    // The user can adjust the new dormer's properties here; canceling disposes it
                    // without inserting.
                    var treeDialog = new CyTreeDialog(DialogCreateFlags.OkCancel | DialogCreateFlags.ShowFlyCat);
                    if (DialogResult.OK == treeDialog.ShowDialog(win, dormer))
                    {
                        // View managers and clipping are suspended during insertion; the flags
                        // record whether each was actually turned off, so only those are turned
                        // back on.
                        bool restoreViewMans = document.DisableAllViewMans(ViewManEnableToggleFlags.PlanOnly);
                        bool restoreClipping = AECManager.DisableClipping();
                        #region Insert the Dormer and Recreate Surfaces
                        try
                        {
                            #region Walk up to Insert the Dormer
                            AECElement roofSection = dormer.GetSectionElement(mCurrentSection);
                            if (roofSection != null)
                            {
                                AECElement dormerContainer = dormer.Parent as AECElement;
                                // The dormer is detached from any other parent first, so it ends
                                // up only under the roof section.
                                if (dormerContainer != null && roofSection != dormerContainer)
                                    dormerContainer.RemoveChildElement(dormer, false);

                                bool inserted = dormer.InsertIntoRoof(roofSection);
                                document.Insert(dormer, foil, undoText);

                                // The surface buffer is rebuilt so later picks include the roof as
                                // changed by the new dormer.
                                CreateSufaceBuffer();
                            }
                            #endregion
                        }
                        finally
                        {
                            // Runs even if insertion throws, so clipping and view managers are
                            // never left off.
                            if (restoreClipping)
                                AECManager.EnableClipping();
                            AECManager.UpdateClipping(document);
                            if (restoreViewMans)
                                document.EnableAllViewMans(true);
                        }
                        #endregion
                    }
                    else
                        dormer.Dispose();
                    return Result.Success;
                }
                return Result.Continue;
            }
            catch (Exception exc)
            {
                #region Log error info
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
                #endregion
                return Tool.Result.Exception;
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Exposes only the dormer properties, not the wall or layout entries.
        /// </summary>
        public override BasePropertiesCollList Properties
        {
            get
            {
                BasePropertiesCollList propList = new BasePropertiesCollList();
                int index = propList.Add(DormerProps);
                return propList;
            }
        }
        #endregion
    }
    #endregion
}
