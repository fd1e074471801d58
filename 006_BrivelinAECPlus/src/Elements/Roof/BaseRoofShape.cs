/*
 * Models a roof as a tree of elements: one BaseRoofSection per footprint edge, creases under each
 * section, and surfaces, dormers, windows and timber members below those, with a
 * RoofShapeProperties object holding the shared settings. Geometry flows from the sections into
 * the computed roof style through CopyValuesTo, is computed by RebuildSurfaces, and is turned into
 * surfaces, chimney holes, timber structure, plates and materials by ConstructSolidGeometryEx.
 * Dialog edits are made on a full clone kept in ShapeProps.TheRoofBuffer; RebuildTree and
 * ReplaceRoof later copy that clone's sections back into the live roof and rebuild it. Transform
 * operations move section reference edges and timber nodes, then rebuild the roof and put it back
 * into the document. Static helpers convert plain BaseRoof objects into this structure once a
 * document has loaded, and find or remove roof parts that no longer sit under a roof shape.
 */
#region --- Using ----

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;
 
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.CyNcStruct.Solids;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;

using Brivelin.PrilaZo;

using Brivelin.MeltaBex;

using Brivelin.AECPlus.BatiRoof;

using GarmeZo;
using Brivelin.AECPlus.Elements.Common;

using Brivelin.AECPlus.Elements.Beams;
#endregion

namespace Brivelin.AECPlus.Elements.Roof
{
	#region --- BaseRoofShape ------------------------------------------------------------------------------------------

    /// <summary>
    /// Roof whose shape is held entirely by its direct BaseRoofSection children, in order; many
    /// methods (CopySectionReferences, Resize, Mirror, ReplaceSectionGuids) pair sections, creases
    /// and dormers of two roofs by list index, so every copy must keep child order and child counts
    /// identical to its source. The properties object is found in objectProps by RoofProps and
    /// ShapeProps rather than stored in a field.
    /// </summary>
    [Serializable()]
    public class BaseRoofShape : BaseRoof, IAECTreeElement, IResizableObject
    {
        #region >>> Konstrukto/-ruction >>>
        /// <summary>
        /// Builds the roof from a footprint polygon: the polygon is closed, a repeated end point is
        /// dropped, it is flattened onto XY and turned counterclockwise, and then
        /// CreateShapeStructure makes one section per edge. The properties are cloned and added to
        /// objectProps first, because CreateShapeStructure reads them back through RoofProps;
        /// calling it earlier would find no RoofShapeProperties and fail inside its own try block.
        /// </summary>
        public    BaseRoofShape( Document doc, BStory story, Poly3 inputPolygon, RoofShapeProperties props): base ( doc, story, null as Poly3, null as RoofStyleProperties) 
        {
            // An empty polygon returns here, before the drawing priority, the properties and any
            // sections are set, so the object is left with no sections and no RoofShapeProperties
            // of its own.
            if ( inputPolygon.EdgeCount == 0)
                return;

            // Places the roof one drawing-priority step above walls, so the two element kinds keep
            // a fixed relative order when drawn.
            this.drawingPriority    = AECManager.wallDrawingPriority + 1;

            double zLevel    = story.CurrentFoil.WorkingPlane.PlanePoint.z;
            double zLevel2   = story.Foil.WorkingPlane.PlanePoint.z;

            // Marks the input as a closed ring, so the edge from the last point back to the first
            // counts as a footprint edge.
            inputPolygon.Closed     = true;

            // A footprint passed with its start point repeated at the end, for example five points
            // describing a square, is cut back to four points so no zero-length closing edge is
            // produced.
            if ( inputPolygon.Points[0].Equals( inputPolygon.Points[ inputPolygon.Points.Count - 1]))
                inputPolygon.Points.RemoveAt( inputPolygon.Points.Count - 1);

            double zHeight          = inputPolygon.Points[0].z;
            // Projects the footprint along Z into a 2D outline in the XY plane; the resulting
            // sections therefore lie at z = 0 relative to the roof's level.
            Poly2 p2                = inputPolygon.Flatten( Util.AxisType.Z);                                     // Create a Poly2-Polygon

            // Forces counterclockwise order; Mirror sets the same winding after reflecting, so
            // section order keeps one orientation throughout the roof's life.
            if ( p2.Winding == Util.WindingRule.ClockWise)
                p2.Points.Reverse();

            // The roof works on its own clone, so later edits to its properties do not reach the
            // caller's props instance.
            RoofShapeProperties propsClone  = props.Clone() as RoofShapeProperties;
            int lastPropIndex           = base.objectProps.Add( propsClone);

            // Material lists are set up before the structure is created, so sections and creases
            // built next already find the roof's materials.
            base.CloneAndUpdateVisuMaterials();
            base.InitMaterials();

            // A new Poly3 is built from the flattened, reoriented outline; the original
            // inputPolygon is not used for geometry beyond this point.
            this.CreateShapeStructure( new Poly3( p2));
        }


        /// <summary>
        /// Creates an empty roof with no sections; the caller adds sections afterwards, as
        /// ConvertIntoShapeStructure does. Unlike the polygon constructor, props is added without
        /// cloning, so the caller's instance becomes this roof's properties object.
        /// </summary>
        public    BaseRoofShape( Document doc, BStory story, RoofShapeProperties props): base ( doc, story, null as Poly3, null as RoofStyleProperties)
        {
            this.drawingPriority    = AECManager.wallDrawingPriority + 1;

            base.objectProps.Add( props);
            this.ParentStory        = story;

            base.CloneAndUpdateVisuMaterials();
        }


        /// <summary>
        /// Copy constructor used by Clone; everything is handled by the base copy, and Clone
        /// assigns a new GUID afterwards.
        /// </summary>
        public    BaseRoofShape( BaseRoofShape source): base ( source)              
        {
        }


        /// <summary>
        /// Passes the properties to the base constructor with true as the second argument, the same
        /// flag the createVisuMats constructor forwards.
        /// </summary>
        public    BaseRoofShape( RoofShapeProperties properties, BaseRoofShape source): base ( properties, true)
        {
        }


        /// <summary>
        /// Creates a roof around given properties; createVisuMats is forwarded to the base
        /// constructor, and NewRoof uses this overload for both of its branches.
        /// </summary>
        public    BaseRoofShape( RoofShapeProperties properties, bool createVisuMats): base ( properties, createVisuMats)
        {
        }


        /// <summary>
        /// Deserialization constructor; links between surface elements and computed crease surfaces
        /// are re-established later in OnDeserializationFinished.
        /// </summary>
        protected BaseRoofShape(SerializationInfo info, StreamingContext context) : base( info, context)
        {
        }
        #endregion

  
        /// <summary>
        /// Collects the RoofSurface polygons of all BaseRoofSurface descendants. The IncludeDormers
        /// flag selects which FindChildren call is made, and the Global flag decides whether the
        /// polygons are returned as stored or as translated copies. Any exception yields null
        /// rather than a partial list, so callers must check for null.
        /// </summary>
        public override Poly3List            GetSurfaces( RoofStyleBaseProperties.RoofSurfaceFlags surfaceFlags)
        {
            try
            {
                BaseObjectCollList        surfaceList;
                // With IncludeDormers set, typeof(BaseDormer) is passed as the third FindChildren
                // argument; without it the two-argument overload is used.
                if ( FlagSet.AnyFlagsSet( surfaceFlags, RoofStyleBaseProperties.RoofSurfaceFlags.IncludeDormers))
                    surfaceList         = this.FindChildren( typeof ( BaseRoofSurface), true, typeof( BaseDormer));
                else
                    surfaceList         = this.FindChildren( typeof ( BaseRoofSurface), true);

                Poly3List surfaces      = new Poly3List();
                Matrix34 transOffset    = null;

                // Global output lifts every surface by the level height; for a level at z = 3.0 a
                // surface point at z = 2.5 is returned at z = 5.5. Without the flag the
                // roof-relative polygons are returned.
                if ( FlagSet.AnyFlagsSet( surfaceFlags, RoofStyleBaseProperties.RoofSurfaceFlags.Global))
                    transOffset         = Matrix34.Translation( 0, 0, this.GetLevelZ());

                foreach ( BaseRoofSurface surface in surfaceList)
                {
                    // Surface elements with no computed polygon are skipped;
                    // AssignSurfacesFromCreases sets RoofSurface to null for verge creases, so
                    // those never appear in the result.
                    if ( surface.RoofSurface != null)
                    {
                        // Only the translated case goes through SurfacePolyCloneFrom; in the other
                        // branch the list holds the very polygon objects the surfaces own, so a
                        // caller that modifies them changes the roof's geometry.
                        if ( transOffset != null)
                            surfaces.Add( AECRoofSurface.SurfacePolyCloneFrom( surface.RoofSurface, transOffset) as Poly3);
                        else
                            surfaces.Add( surface.RoofSurface);
                    }
                }

                return surfaces;

            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// True once CreateDoubleRoofLayers has produced a layer; roofDoubleLayer is reset to null
        /// at the start of that method and stays null when no crease has WithDoubleRoof set.
        /// </summary>
        public bool isDoubleRoof(){
            return (null != roofDoubleLayer);
        }


        /// <summary>
        /// Returns the crease data of the first crease whose IsPosInside yields a surface, and
        /// writes the absolute height at the position into pos.z. Example: a surface plane z =
        /// 0.5·x hit at x = 2 gives 1.0, and with a level height of 3.0 pos.z becomes 4.0. Returns
        /// null when no crease contains the point or when anything throws.
        /// </summary>
        public override RoofCrease                  GetRoofCreaseAtPos( Vector3 pos)
        {
            try
            {
                BaseObjectCollList creases           = this.FindChildren( typeof ( BaseRoofCrease), true, typeof( BaseDormer));
                double zOffset                      = this.GetLevelZ();
                foreach ( BaseRoofCrease elem in creases)
                {
                    BaseRoofSurface surface   = elem.IsPosInside( pos);
                    if ( surface != null)
                    {
                        Plane plane         = ( surface.RoofSurface as Poly3).GetPolygonPlane();
                        // For a vertical plane the normal's z is near zero and GetZHeightAt would
                        // not be defined, so the incoming z is kept and only the level offset is
                        // added.
                        if ( !Util.NearZero( plane.Normal.z))
                            pos.z           = plane.GetZHeightAt( pos.x, pos.y);
                        pos.z              += zOffset;
                        return elem.CreaseProperties.Data;
                    }
                }
                return null;
            }
            catch( System.Exception e)
            {
	            Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }


        #region --- InitDelegates ...---

        /// <summary>
        /// Routes the tree delegates of theElement to the enclosing roof, so undo is recorded on
        /// the element itself while updates, rebuilds, update data and transform handling go to the
        /// roof. Returns false when no roof is found or when the reason is Changed, and the caller
        /// then falls back to the default delegates.
        /// </summary>
        public static bool InitDelegatesWithRoofAsRoot( bool maybeGroup, AECElement theElement, TreeMutationReason reason)              
        {
            AECElement elem                 = theElement.FindParent( typeof( BaseRoofShape)) as AECElement;
            if ( elem == null)
                return false;
            
            // Inside a merge group the rebuild delegate is the group instead of the roof, so a
            // rebuild covers all roofs merged together; the other delegates stay on the single
            // roof.
            if ( maybeGroup)
            {
                BaseRoofMergeGroup group    = elem.FindParent( typeof( BaseRoofMergeGroup)) as BaseRoofMergeGroup;
                if ( group != null)
                {
                    // Changed is left to the default handling in both the group and the plain
                    // case.
                    if ( reason == TreeMutationReason.Changed)
                        return false;

                    theElement.Tree.SetUndoEntryDelegate            = theElement;
                    theElement.Tree.SetUpdateDelegates              = elem;
                    theElement.Tree.SetRebuildDelegates             = group;

                    theElement.Tree.SetGetUpdateDataDelegate        = elem;
                    theElement.Tree.SetTransformedTreeDelegate      = elem;
                    return true;
                }
            }

            if ( reason == TreeMutationReason.Changed)
                return false;

            theElement.Tree.SetUndoEntryDelegate            = theElement;
            theElement.Tree.SetUpdateDelegates              = elem;
            theElement.Tree.SetRebuildDelegates             = elem;

            theElement.Tree.SetGetUpdateDataDelegate        = elem;
            theElement.Tree.SetTransformedTreeDelegate      = elem;     
            return true;
        }



        /// <summary>
        /// Uses the roof-rooted delegates when possible, with merge-group detection enabled; base
        /// handling applies only when InitDelegatesWithRoofAsRoot returns false.
        /// </summary>
        public override void InitDelegates( TreeMutationReason reason)              
        {
            if ( !InitDelegatesWithRoofAsRoot( true, this, reason))
                base.InitDelegates( reason);
        }


        /// <summary>
        /// Hands the roof itself to RebuildTree as its data argument; RebuildTree then looks at
        /// ShapeProps.TheRoofBuffer on that object to decide between replacing from the buffer and
        /// a plain recompute.
        /// </summary>
        public override object GetUpdateData( TreeMutationReason reason)
        {
            return this as object;
        }
        #endregion

        /// <summary>
        /// Returns false for roof windows, beam areas, angle valley beams and valley boards, and
        /// true for every other element, including a null sender. RebuildTree recomputes surfaces,
        /// and passes the flag to ReplaceRoof, only when this returns true.
        /// </summary>
        internal static bool    IsNotRoofDependendElement( AECElement element)     
        {
            if ( element is BaseRoofWindow)
                return false;
            else if ( element is BaseBeamArea)
                return false;
            else if ( element is BeamAngleValley)
                return false;
            else if ( element is BeamValleyBoard)
                return false;
            
            return true;
        }

        /// <summary>
        /// Rebuilds visualizationMaterials from the shape properties: the list is cleared first, so
        /// materials from an earlier call do not remain, then the property materials are cloned or
        /// instantiated and copied in.
        /// </summary>
        public void UpdateVisuMaterials()
        {
            visualizationMaterials.Clear();
            ( ShapeProps as AECProperties).Materials.CloneOrInstantiateVisuMaterials();
            ( ShapeProps as AECProperties).Materials.UpdateVisuMaterials( visualizationMaterials);
        }

        #region --- Update + Rebuild ---

    /// <summary>
    /// Central rebuild path for tree updates: optionally rebuilds a beam area passed as data, then
    /// either copies sections from a buffered dialog clone or recomputes surfaces, then builds
    /// solids and finally updates the walls under the roof. Clipping is switched off for the whole
    /// run and the dialog surface buffer is cleared before any geometry changes. Errors are logged
    /// and swallowed, so a failed step leaves the geometry partly updated.
    /// </summary>
    public virtual void RebuildTree( AECElement sender, object data)
    {
        BaseBeamArea beamArea       = data as BaseBeamArea;
        // A beam area passed as data is rebuilt on its own before the roof work starts; the roof
        // rebuild below still runs afterwards.
        if ( beamArea != null)      // Update of BeamArea 
        {
            beamArea.RebuildTree( null, null);
        }

        CyGUI.CyProgressDialog progressDialog  = null;

        // DisableClipping's result is kept so that the finally block re-enables clipping only when
        // this call was the one that turned it off.
        bool clippDisabled  = AECManager.DisableClipping();
        DormerToolBase.ClearRoofSurfaceBuffer(  );
        try
        {
            // Evaluated before anything else changes; a null sender counts as a roof-dependent
            // change and triggers a surface recompute.
            bool _dependendElement              = IsNotRoofDependendElement( sender);

            BaseObjectCollList creases          = this.FindChildren( typeof( BaseRoofCrease), true);

            progressDialog                      = new CyGUI.CyProgressDialog();
            progressDialog.Text                 = ResourceHelper.GetString( "IDS_Calculation");
            progressDialog.OverallText          = ResourceHelper.GetString( "IDS_CalculationRoof");
            progressDialog.ShowBothBars         = false;

            // The dialog is created in every case but only shown for larger jobs: more than ten
            // creases with a roof-dependent sender, or when the carpentry plugin test succeeds.
            // For example nine creases and no plugin keeps it hidden.
            if ( ( _dependendElement && creases.Count > 10) || RoofUtils.TestExistCarpentryPlugin( this))
            {
                progressDialog.Show( CyCore.Application.MDIWindow);
            }

            int overallMax                          = 8;

            progressDialog.OverallMaximum           = overallMax;

          
            BaseRoofShape buffRoof                  = null;
            // The data object need not be this roof; TheRoofBuffer is read from the ShapeProps of
            // whatever roof was passed, which holds the clone made in PreparePageDialog and edited
            // through the dialog.
            BaseRoofShape newRoofShape              = data as BaseRoofShape;
            if ( newRoofShape != null)
            {
                if ( newRoofShape.ShapeProps != null)
                    buffRoof                        = newRoofShape.ShapeProps.TheRoofBuffer;
            }

            if ( buffRoof != null)
            {
                progressDialog.OverallText          = ResourceHelper.GetString( "IDS_UpdateChangedData");
                progressDialog.OverallValue++;
                // Replaces this roof's sections with clones of the buffered roof's sections and
                // recomputes surfaces only when the sender is roof-dependent.
                bool allReplace                     = this.ReplaceRoof( buffRoof,  _dependendElement);
                // Dropping the buffer after use prevents a later rebuild from copying the same
                // dialog state in again.
                newRoofShape.ShapeProps.TheRoofBuffer         = null;

                progressDialog.OverallValue++;
            }
            else
            {
                progressDialog.OverallText          = ResourceHelper.GetString( "IDS_UpdateChangedData");
                progressDialog.OverallValue++;
                if ( _dependendElement)
                {
                    bool boo                        = this.RebuildSurfacesWithTiles();
                }
                progressDialog.OverallValue++;
            }

            // Decides whether the solid pass computes full timber details; when it returns false,
            // ConstructSolidGeometryEx restricts the generation-level list before building.
            bool askTimberDetails   = RoofUtils.AskTimberDetailsRestrict( this);

            progressDialog.OverallText              = ResourceHelper.GetString( "IDS_RoofGraphicRep");
            progressDialog.OverallValue++;
            this.ConstructSolidGeometryEx( true, askTimberDetails, false);
            progressDialog.OverallValue++;

            progressDialog.OverallText              = ResourceHelper.GetString( "IDS_Connection");
            progressDialog.OverallValue++;
            // Walls are updated last, after the roof solids exist, so they can be adapted to the
            // new roof geometry.
            this.UpdateWalls();
            progressDialog.OverallValue++;
        }
        catch( System.Exception e)
        {
            Logging.Log( this, e.StackTrace, LoggingType.Fatal);
        }
        finally
        {
            // The dialog is closed even when it was never shown, and even after an exception in
            // any of the steps above.
            if ( progressDialog != null)
            {
                progressDialog.Close();
                progressDialog  = null;
            }
            if ( clippDisabled)
                AECManager.EnableClipping();
        }
    }
    #endregion

        /// <summary>
        /// When the element that triggered a Transformed rebuild is found by FindParent from this
        /// roof and is not the roof itself, the whole roof tree is taken out of the document,
        /// rebuilt and put back. The foil is read before removal and passed to the insert, so the
        /// roof returns to the same foil.
        /// </summary>
        public override void TransformedTree()
        {
            base.TransformedTree();

            AECElement theSendingElement        = Tree.GetRebuildElement( TreeMutationReason.Transformed) as AECElement;
            if ( theSendingElement       != null)
            {
                theSendingElement               = this.FindParent( theSendingElement) as AECElement;
                if ( theSendingElement      != null && theSendingElement.Equals( this) == false)                
                {
                    BFoil foil                      = this.Foil;

                    base.Tree.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs);
                    base.Tree.RebuildTree( null);

                    base.Tree.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil);
                }
            }
        }


        /// <summary>
        /// Automatic section width means no crease outside dormer shapes carries a FixWidth above
        /// 0.0001. The getter returns true for a roof with no creases and false on any error; the
        /// setter either zeroes every FixWidth or freezes each crease at its current SectionWidth,
        /// so a crease with SectionWidth 0.8 gets FixWidth 0.8 and the getter then reports false.
        /// </summary>
        public  bool                                SectionWidthAutomatic 
        {
            get
            {
                try
                {
                    foreach ( BaseRoofCrease creaseElement in FindChildren( typeof( BaseRoofCrease), true, typeof( BaseDormerShape)))
                    {
                        if ( creaseElement.CreaseProperties.Data.FixWidth > 0.0001)
                        {
                            return false;
                        }
                    }
                    return true;
                }
                catch( System.Exception e)
                {
                    Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                    return false;
                }
            }
            set
            {
                try
                {
                    foreach ( BaseRoofCrease creaseElement in FindChildren( typeof( BaseRoofCrease), true, typeof( BaseDormerShape)))
                    {
                        if ( value)
                            creaseElement.CreaseProperties.Data.FixWidth                = 0.0;
                        else
                            creaseElement.CreaseProperties.Data.FixWidth                = creaseElement.CreaseProperties.Data.SectionWidth;
                    }
                }
                catch( System.Exception e)
                {
                    Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                }
            }
        }

        /// <summary>
        /// Recomputes surfaces, taking separate tile layers into account. Without drag elements or
        /// without separate tile elements a single full rebuild is enough; otherwise the roof is
        /// first computed without layers, each tile element's parent crease surfaces are
        /// regenerated and its layer distances taken from that crease's first surface, and only
        /// then is the full rebuild with layers run.
        /// </summary>
        private bool            RebuildSurfacesWithTiles()                          
        {
            try
            {
                bool boo                                = false;
                BaseObjectCollList dragList             = FindChildren( typeof( BaseRoofDragg), true);
                BaseObjectCollList tilesList            = FindChildren( typeof( BaseRoofTileSeperate), true);
                // Both lists must be non-empty for the two-pass path; a roof with tiles but no
                // drag elements takes the single-pass branch.
                if ( dragList.Count <= 0 || tilesList.Count <= 0)
                {
                    boo                                 = RebuildSurfaces( true);
                }
                else if ( this.RebuildSurfaces( false))
                {
                    foreach ( BaseRoofTileSeperate tiles in tilesList)
                    {
                        BaseRoofCrease crease               = tiles.FindParent( typeof( BaseRoofCrease)) as BaseRoofCrease;
                        if ( crease != null)
                        {
                            crease.CreateOrUpdateRoofSurfaces();
                            BaseObjectCollList songList     = crease.FindChildren( typeof( BaseRoofSurface), false);
                            // Layer distances are read from the first direct surface child only; a
                            // crease with no surface children leaves its tile properties as they
                            // were.
                            if ( songList.Count > 0)
                            {
                                bool boo1                   = tiles.TileProperties.InitLayerDistances( songList[0] as BaseRoofSurface);
                            }
                        }
                    }
                    boo                                     = RebuildSurfaces( true);
                }

                return boo;
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
        }




        /// <summary>
        /// Points every roof window among Openings at this roof and lets it react via
        /// OnParentChanged; ReplaceRoof calls this after a rebuild, so windows adapt to the
        /// replaced sections.
        /// </summary>
        private void ReparentRoofWindows( BaseRoofShape src)               
        {
            try
            {
                foreach ( BaseOpening childElement in this.Openings)
                {
                    BaseRoofWindow window   = childElement as BaseRoofWindow;
                    if ( window != null)
                    {
                        window.Parent       = this;
                        window.OnParentChanged();
                    }
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }


        /// <summary>
        /// Makes this roof's sections copies of src's sections: its own sections are removed, src's
        /// sections are cloned with all children and added, section and crease data are pointed
        /// back at this roof's own objects, and dormer wall references are copied. With compute
        /// set, surfaces are then recomputed and windows re-parented. A null src, or src equal to
        /// this, skips the copy and only recomputes when compute is set. Returns true when nothing
        /// was computed, and false on any exception.
        /// </summary>
        public bool                     ReplaceRoof( BaseRoofShape src, bool compute)           
        {
            try
            {
                if ( src != null && !this.Equals( src))
                {
                    #region --- Delete Sections of this roof object ---

                    // Only direct section children are removed, with undoRedo false; windows and
                    // other direct children that are not sections stay in place.
                    foreach ( BaseRoofSection section in FindChildren( typeof( BaseRoofSection), false))
                    {
                        this.RemoveChildElement( section, false);
                    }

                    #endregion

                    #region --- Clone Sections from src roof object to this ---

                    foreach ( BaseRoofSection section in src.FindChildren( typeof( BaseRoofSection), false))
                    {
                        // Clones keep src's order, which CopySectionReferences and
                        // CopyDormerDependencies rely on, since both pair objects of the two roofs
                        // by index.
                        BaseRoofSection clonedSection   = section.CloneWithChildren( null, true, null, true) as BaseRoofSection;
                        int            idex             = this.AddChildElement( clonedSection, false);
                    }

                    #endregion

                    #region --- Set pointers on roofstructure with cloned guids ---
                    
                        // Called with this as the first argument, so it is this roof's cloned
                        // section data whose BaseObjectReference, parents and opposite links are
                        // rewritten; src only supplies the opposite-section layout by index.
                        BaseRoofShape.CopySectionReferences( this, src);
                        src.CopyDormerDependencies( this);

                    #endregion

                    if ( compute)
                    {
                        bool boo                        = RebuildSurfacesWithTiles();
                        ReparentRoofWindows( src);
                        return boo;
                    }
                }

                if ( compute)
                {
                    return RebuildSurfacesWithTiles();
                }

                return true;
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
        }



        /// <summary>
        /// Copies newRoof's sections into this roof, recomputes surfaces and rebuilds solids with
        /// timber details and without a progress dialog. A null argument throws inside the try
        /// block, so it is logged and the method returns false. The result of ReplaceRoof is not
        /// passed on: true is returned whenever no exception occurs.
        /// </summary>
        public bool                     Replace( BaseRoofShape newRoof)           
        {
            try
            {
                if ( newRoof == null)
                    throw new BaseArgumentNullException();

                bool boo                          = ReplaceRoof( newRoof, true);
                this.ConstructSolidGeometryEx( true, false);

                return true;
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
        }


        /// <summary>
        /// Updates each BaseWall found anywhere below the roof, with clipping disabled for the
        /// duration. Each wall is handled in its own try block, so one failing wall is logged and
        /// the rest are still updated. Returns whether any wall was found, not whether the updates
        /// succeeded.
        /// </summary>
        private bool                                UpdateWalls()          
        {
            bool cooling    = AECManager.DisableClipping();
            try
            {
                BaseObjectCollList walls    = FindChildren( typeof( BaseWall), true);
                if ( walls.Count > 0)
                {
                    foreach ( BaseWall wall in walls)
                    {
                        try
                        {
							AECManager.UpdateOneWall( wall, false);
                        }
						catch( System.Exception e)
						{
            	            Logging.Log( this, e.StackTrace, LoggingType.Fatal);
						}
                    }
                }

                return ( walls.Count > 0);
            }
            catch( System.Exception e)
            {
	            Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
			finally
			{
				if ( cooling)
					AECManager.EnableClipping();
			}
        }

        /// <summary>
        /// Full refresh of the roof in the document: the tree is removed, surfaces are optionally
        /// recomputed, solids are built, the tree is reinserted and the walls are updated. Removal
        /// comes first and insertion after the solid pass, so views receive the finished geometry.
        /// Roofs inside a merge group hand the whole job to the group instead.
        /// </summary>
        public    bool                              ReplaceRoofInDocument( bool computeRoofsurfaces = true, BFoil foil = null)                  
        {
            DormerToolBase.ClearRoofSurfaceBuffer(  );

            CyGUI.CyProgressDialog progressDialog  = null;
            
            bool clippOn                            = AECManager.DisableClipping();
            bool cooling                            = false;
            try
            {
                BaseRoofMergeGroup roofMergeGroup   = this.Parent as BaseRoofMergeGroup;
                // For a merged roof the group carries out the replacement; the finally block still
                // runs, and with no dialog or view managers touched it only restores clipping.
                if ( roofMergeGroup != null)
                {
                    BaseRoofMergeGroup.DocumentReplaceParameter replaceParam    = new BaseRoofMergeGroup.DocumentReplaceParameter();
                    replaceParam.oldRoof            = null;
                    replaceParam.computeSurfaces    = computeRoofsurfaces;

                    return roofMergeGroup.ReplaceRoofInDocument( replaceParam);
                }

                // Without an explicit foil the roof's own foil is looked up by its FoilGuid; the
                // lookup result is what the roof is reinserted into.
                if ( foil == null)
                    foil                            = this.Document.FindBaseObjectByGuid( this.FoilGuid) as BFoil;


                progressDialog                      = new CyGUI.CyProgressDialog();
                progressDialog.Text                 = ResourceHelper.GetString( "IDS_Calculation");
                progressDialog.OverallText          = ResourceHelper.GetString( "IDS_CalculationRoof");
                progressDialog.ShowBothBars         = false;
                progressDialog.Show( CyCore.Application.MDIWindow);

        		// The maximum equals the number of increments below: nine steps, plus two for the
        		// surface recompute, so 11 when computeRoofsurfaces is true.
        		int overallMax                      = 9;
                if ( computeRoofsurfaces)
                    overallMax                      += 2;

                progressDialog.OverallMaximum       = overallMax;

                // View managers are disabled while the roof is swapped; the result decides whether
                // the finally block turns them back on.
                cooling                            = BatiUtils.GetDisableAllViewMans( this.Document);

                progressDialog.OverallValue++;
                this.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs);

                progressDialog.OverallValue++;
                if ( computeRoofsurfaces)
                {                    
                    progressDialog.OverallText      = ResourceHelper.GetString( "IDS_UpdateChangedData");
                    progressDialog.OverallValue++;
                    bool boo                        = this.RebuildSurfacesWithTiles();
                    progressDialog.OverallValue++;
                }

                progressDialog.OverallText      = ResourceHelper.GetString( "IDS_SolidCreat");
                progressDialog.OverallValue++;
                this.ConstructSolidGeometryEx( true, false);
                progressDialog.OverallValue++;

                progressDialog.OverallText      = ResourceHelper.GetString( "IDS_RoofGraphicRep");
                progressDialog.OverallValue++;
        		this.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true);
                progressDialog.OverallValue++;

                progressDialog.OverallText      = ResourceHelper.GetString( "IDS_Connection");
                progressDialog.OverallValue++;
                bool overallBool                = this.UpdateWalls();
                progressDialog.OverallValue++;
            
                progressDialog.OverallValue++;


                return true;
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
            finally
            {
                // Each restore depends on a flag recorded when the matching state was changed, so
                // only states this call altered are restored, even after an exception.
                if ( cooling)
                    this.Document.EnableAllViewMans( true);
                if ( progressDialog != null)
                {
                    progressDialog.Close();
                    progressDialog  = null;
                }
                if ( clippOn)
                    AECManager.EnableClipping();
            }
        }



        /// <summary>
        /// Finds a section by GUID; the flag is passed as FindChildren's second argument, so true
        /// searches all descendants, including sections nested below dormers, while false checks
        /// direct children only. Returns null when nothing matches.
        /// </summary>
        public BaseRoofSection FindRoofSection( Guid sectionReference, bool searchInExtensionsTo)
        {
            foreach ( BaseRoofSection section in FindChildren( typeof( BaseRoofSection), searchInExtensionsTo))
            {
                if ( section.ObjectGuid == sectionReference)
                    return section;
            }
    
            return null;
        }
        
        /// <summary>
        /// Same search limited to direct section children; a Guid.Empty argument matches only a
        /// section whose ObjectGuid is itself empty.
        /// </summary>
        public BaseRoofSection FindRoofSection( Guid sectionReference)
        {
            foreach ( BaseRoofSection section in FindChildren( typeof( BaseRoofSection), false))
            {
                if ( section.ObjectGuid == sectionReference)
                {
                    return section;
                }
            }
    
            return null;
        }


        /// <summary>
        /// Looks up a crease among all descendants by GUID key; the result is null if no element
        /// has that key or if the element found is not a crease.
        /// </summary>
        public BaseRoofCrease           FindRoofCrease( Guid creaseReference)
        {
            return ( FindChildren( typeof( BaseRoofCrease), true).GetByKey( creaseReference)) as BaseRoofCrease;
        }

        
        /// <summary>
        /// Position of a section among the direct section children, the same order that
        /// CopySectionReferences, Resize and Mirror use for index pairing; -1 when it is not a
        /// direct child.
        /// </summary>
        public int                      FindRoofSectionIndex( BaseRoofSection sec)
        {
            return ( FindChildren( typeof( BaseRoofSection), false).IndexOf( ( IBaseObject) sec));
        }
        

        /// <summary>
        /// Applies new section data to the section whose GUID matches section.BaseObjectReference.
        /// A section that is not a BatiRoof.Section, or a GUID with no matching section, throws
        /// inside the try block and gives false.
        /// </summary>
        public override bool                        ChangeRoofSection( RoofSection section, RoofSection newData)                                                
        {
            try
            {
                BatiRoof.Section   sec          = section as BatiRoof.Section;

                return this.FindRoofSection( sec.BaseObjectReference).ChangeSectionShapeStructure( newData as BatiRoof.Section);
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

        /// <summary>
        /// A roof inside a merge group lets the group build the layer first, so the layer reflects
        /// the merged roofs; the base layer is used when there is no group or the group returns
        /// null.
        /// </summary>
        public override GarmeZo.GarmeZoStyle CreateLayer( RoofSolidHelpElement helpEle)
        {
            BaseRoofMergeGroup group = Parent as BaseRoofMergeGroup;
            if ( group != null)
            {
                GarmeZo.GarmeZoStyle layer = group.CreateLayer( this, helpEle);
                if ( layer != null)
                    return layer;
            }

            return base.CreateLayer( helpEle);
        }

        /// <summary>
        /// Applies section data to the section referenced by secData.BaseObjectReference; a missing
        /// section throws inside the try block and returns false.
        /// </summary>
        internal bool            ChangeRoofSectionStructure( BatiRoof.Section secData)                         
        {
            try
            {
                return this.FindRoofSection( secData.BaseObjectReference).ChangeSectionShapeStructure( secData);
            }
            catch( System.Exception e)
            {
	            Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }

        }




        /// <summary>
        /// Updates up to two sections in one call. Either argument may be null; its GUID then stays
        /// Guid.Empty and normally finds no section. Returns true when at least one section
        /// reported a change, so true, false gives true and false, false gives false.
        /// </summary>
        public bool ChangeRoofShapeStructure( BatiRoof.Section sectionData1, BatiRoof.Section sectionData2)
        {
            try
            {
                Guid                guid1       = Guid.Empty;
                Guid                guid2       = Guid.Empty;

                if ( sectionData1 != null)
                    guid1                   = sectionData1.BaseObjectReference;
                
                if ( sectionData2 != null)
                    guid2                   = sectionData2.BaseObjectReference;

                BaseRoofSection section1    = this.FindRoofSection( guid1);
                bool boo1                   = false;
                if ( section1 != null)
                    boo1                    = section1.ChangeSectionShapeStructure( sectionData1);

                BaseRoofSection section2    = this.FindRoofSection( guid2);
                bool boo2                   = false;
                if ( section2 != null)
                    boo2                    = section2.ChangeSectionShapeStructure( sectionData2);

                if ( !boo1 && !boo2)
                    return false;

                return true;
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

        /// <summary>
        /// Builds one BaseRoofSection per footprint edge, each carrying one crease whose values are
        /// copied from the default crease. Edges of 0.0001 or shorter are skipped, so duplicated
        /// points add no sections; a 10 × 6 rectangle gives four sections with one crease each.
        /// Edge data for the roof and its claddings is computed once all sections exist.
        /// </summary>
        protected void CreateShapeStructure(Poly3 polygon)
        {
            try
            {
                RoofShapeProperties properties  = this.RoofProps as RoofShapeProperties;
                BatiRoof.Section    roofSec     = properties.DefaultSection;
                BatiRoof.Crease     creaseSec   = properties.DefaultCrease as BatiRoof.Crease;

                // The default section's creases are computed once, before any edge uses it as a
                // template.
                roofSec.CalcCreases();

                for ( int i = 0; i < polygon.EdgeCount; i++)
                {
                    Line3 line          = polygon.GetEdge( i);

                    if ( line.Length > 0.0001)
                    {
                        RoofSectionProperties sectionProps  = new RoofSectionProperties( typeof( BaseRoofSection), line, 0, roofSec);
                        BaseRoofSection newRoofSection      = new BaseRoofSection( this.Document, sectionProps);
        
        
                        // The section is added before its crease is attached; AddChildElement
                        // calls SetSectionParent, which links the section data to this roof and
                        // its own GUID.
                        int index                           = this.AddChildElement( newRoofSection, false);
        
                        // Each crease is created from the new section's own data, so it belongs to
                        // that section, and only its values are copied from the default crease.
                        BatiRoof.Crease newCreaseSec        = new BatiRoof.Crease( sectionProps.Data);
                        newCreaseSec.CopyValuesFrom( creaseSec);

                        newCreaseSec.OnReconstructReferences();
                        newRoofSection.AddCreaseElement( newCreaseSec);
                    }
                }
                this.CalcRoofEdgeInfos();
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }


        /// <summary>
        /// Picks the roof surface under a view ray. For each surface the ray is intersected with
        /// the plane through its first point; a distance below 1e+100 counts as a hit, and the hit
        /// point must then lie inside the surface outline projected onto XY. Of all hits the one
        /// with the smallest distance wins: with hits at 12.0 and 7.5 the second surface is
        /// returned and outInterPt is origin + direction × 7.5. Without hits outInterPt is left
        /// unchanged and null is returned.
        /// </summary>
        public static AECRoofSurface PickRoofSurface( List<AECRoofSurface> surfaceList, Ray viewRay, ref Vector3 outInterPt)
        {      
            //collect surfaces on which the ray hits
            try
            {
                RayXYZ pickRay                  = new RayXYZ( false, viewRay.origin, viewRay.direction);

                DoubleCollection distances      = new DoubleCollection();
                List<AECRoofSurface> hitSurfaces    = new List<AECRoofSurface>();

                foreach ( AECRoofSurface surface in surfaceList)
                {
                    GarmeZoSurface c1Surface     = surface.RoofSurface;

                    PlanePN plane               = new PlanePN( ( c1Surface as Poly3).Points[0], ( c1Surface as Poly3).GetPolygonPlane().Normal);
                    double interSectionDistance = pickRay.GetLambdaInterSection( plane);
                    if ( interSectionDistance < 1e+100)
                    {
                        Vector3 interPt         = pickRay.Org + pickRay.Dir * interSectionDistance;

                        Poly2 poly2             = new Poly2();
                        foreach( Vector3 pt in ( c1Surface as Poly3).Points)
                            poly2.Points.Add( new Vector2( pt.x, pt.y));

                        // The inside test uses only the outer outline in XY, so a hit inside a
                        // hole of the surface still counts as a hit on that surface.
                        if ( poly2.IsPointInside( new Vector2( interPt.x, interPt.y), true, false) && c1Surface != null)
                        {
	                        Poly3List holes = c1Surface.Holes;

                            distances.Add( interSectionDistance);
                            hitSurfaces.Add( surface);
                        }
                    }
                }
                // With a single hit its point is computed directly; the loop below handles several
                // hits and keeps updating outInterPt each time a nearer one is found.
                if ( hitSurfaces.Count == 1)
                {
                    outInterPt              = pickRay.Org + pickRay.Dir * distances[0].Value;
                    return hitSurfaces[0];
                }
                else if ( hitSurfaces.Count > 1)
                {
                    AECRoofSurface picked            = null;
                    double lowestIS         = 1e+100;
                    for ( int i = 0; i < hitSurfaces.Count; ++i)
                    {
                        if ( distances[i].Value < lowestIS)
                        {
                            lowestIS        = distances[i].Value;
                            outInterPt      = pickRay.Org + pickRay.Dir * lowestIS;
                            picked          = hitSurfaces[i];
                        }
                    }
                    return picked;
                }
                return null;
            }
            catch ( Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Same picking as PickRoofSurface, but over raw surface polygons; the result is mapped
        /// back to its roof surface through the Tag of C1Poly3W, so a polygon whose Tag is not an
        /// AECRoofSurface yields null even when it is the nearest hit.
        /// </summary>
        public static AECRoofSurface PickRoofSurfaceGlobal( List<GarmeZoSurface> surfaceList, Ray viewRay, ref Vector3 outInterPt)
        {      
            #region ===== PickRoofSurface( viewMan, hit) =====
            //collect surfaces on which the ray hits
            try
            {
                RayXYZ pickRay                  = new RayXYZ( false, viewRay.origin, viewRay.direction);

                DoubleCollection distances      = new DoubleCollection();
                List<GarmeZoSurface> hitSurfaces    = new List<GarmeZoSurface>();

                foreach ( GarmeZoSurface c1Surface in surfaceList)
                {
                    PlanePN plane               = new PlanePN( ( c1Surface as Poly3).Points[0], ( c1Surface as Poly3).GetPolygonPlane().Normal);
                    double interSectionDistance = pickRay.GetLambdaInterSection( plane);
                    if ( interSectionDistance < 1e+100)
                    {
                        Vector3 interPt         = pickRay.Org + pickRay.Dir * interSectionDistance;

                        Poly2 poly2             = new Poly2();
                        foreach( Vector3 pt in ( c1Surface as Poly3).Points)
                        {
                            poly2.Points.Add( new Vector2( pt.x, pt.y));
                        }

                        if ( poly2.IsPointInside( new Vector2( interPt.x, interPt.y), true, false) && c1Surface != null)
                        {
	                        Poly3List holes     = c1Surface.Holes;

                            distances.Add( interSectionDistance);
                            hitSurfaces.Add( c1Surface);
                        }
                    }
  
                }
                if ( hitSurfaces.Count == 1)
                {
                    outInterPt              = pickRay.Org + pickRay.Dir * distances[0].Value;
                    return ( hitSurfaces[0] as C1Poly3W).Tag as AECRoofSurface;
                }
                else if ( hitSurfaces.Count > 1)
                {
                    AECRoofSurface picked            = null;
                    double lowestIS         = 1e+100;
                    for ( int i = 0; i < hitSurfaces.Count; ++i)
                    {
                        if ( distances[i].Value < lowestIS)
                        {
                            lowestIS        = distances[i].Value;
                            outInterPt      = pickRay.Org + pickRay.Dir * lowestIS;
                            picked          = ( hitSurfaces[i] as C1Poly3W).Tag as AECRoofSurface;
                        }
                    }
                    return picked;
                }
                return null;
            }
            catch ( Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
            #endregion
        }
            

        /// <summary>
        /// Replaces roofOld's content with roofNew through the regular update cycle: roofNew is
        /// placed in roofOld's buffer between InitializeUpdate and FinalizeUpdate, which is how
        /// RebuildTree later finds it through GetUpdateData. Exceptions are not caught here, but
        /// the finally block clears the buffer in all cases, so it never outlives the call.
        /// </summary>
        public  static  bool                        UpdateRoof( BaseRoofShape roofOld, BaseRoofShape roofNew)              
        {
            try
            {
                DormerToolBase.ClearRoofSurfaceBuffer();

                roofOld.InitializeUpdate();
                roofOld.ShapeProps.TheRoofBuffer        = roofNew;
                roofOld.FinalizeUpdate( true);
                return true;
            }
            finally
            {
                if ( roofOld != null)
                {
                    if ( roofOld.ShapeProps != null)
                        roofOld.ShapeProps.TheRoofBuffer       = null;
                }
            }
        }


        #region ===== ICloneable Members =====
        /// <summary>
        /// Copies the roof and gives the copy a fresh GUID, so the copy and the original are never
        /// found under the same key.
        /// </summary>
        public override object Clone()
        {
            return new BaseRoofShape( this) {    objectGuid = Guid.NewGuid()}; 
        }

        /// <summary>
        /// Lets callers restore a specific GUID, for example to make a clone take the identity of
        /// the object it replaces.
        /// </summary>
        public void SetObjectGuid(Guid g)
        {
            this.objectGuid = g;
        }

        /// <summary>
        /// Sets the BaseObjectReference of each crease in the cloned section data to the GUID of
        /// the crease child at the same index. This assumes the data and the element list have the
        /// same order; with fewer crease children than crease data the index access throws and the
        /// error is logged.
        /// </summary>
        static private void SetCreaseReferences( BaseRoofSection section, BatiRoof.Section clonedSecData)                
        {
            try
            {
                BaseObjectCollList refChildList     = section.FindChildren( typeof( BaseRoofCrease), false);

                for ( int i = 0; i < clonedSecData.RoofCreases.Count; i++)
                {
                    BatiRoof.Crease clonedCrease    = clonedSecData.RoofCreases[i] as BatiRoof.Crease;
                    BaseRoofCrease refChild         = refChildList[i] as BaseRoofCrease;

                    clonedCrease.BaseObjectReference        = refChild.ObjectGuid;
                }
            }
            catch( System.Exception e)
            {
	            Logging.Log( null, e.StackTrace, LoggingType.Fatal);
            }
        }
                            
        /// <summary>
        /// Walks an element and its clone in parallel, matching direct sections by index. When
        /// secData or oppoSec refers to an original section, it is pointed at the cloned section's
        /// GUID and its crease references are updated. The walk recurses into dormer shapes in the
        /// same paired way, so sections inside dormers are found too. Example: secData referring to
        /// the second original section ends up referring to the clone's second section.
        /// </summary>
        static private void ReplaceSectionGuids( AECElement elem, BatiRoof.Section secData, BatiRoof.Section oppoSec, AECElement clonedElem)
        {
            BaseObjectCollList childFound           = elem.FindChildren( typeof( BaseRoofSection), false);
            BaseObjectCollList cloneChildFound      = clonedElem.FindChildren( typeof( BaseRoofSection), false);
            
            for ( int i = 0; i < childFound.Count; ++i)
            {
                BaseRoofSection sec                     = childFound[i] as BaseRoofSection;
                BaseRoofSection cloneSec                = cloneChildFound[i] as BaseRoofSection;

                if ( secData != null && secData.BaseObjectReference == sec.ObjectGuid)
                {
                    secData.BaseObjectReference     = cloneSec.ObjectGuid;

                    SetCreaseReferences( cloneSec, secData);
                }
                if ( oppoSec != null && oppoSec.BaseObjectReference == sec.ObjectGuid)
                {
                    oppoSec.BaseObjectReference     = cloneSec.ObjectGuid;

                    SetCreaseReferences( cloneSec, oppoSec);
                }

                BaseObjectCollList childDormerFound         = sec.FindChildren( typeof( BaseDormerShape), false);
                BaseObjectCollList childDormerCloneFound    = cloneSec.FindChildren( typeof( BaseDormerShape), false);

                for ( int t = 0; t < childDormerFound.Count; ++t)
                {
                    AECElement childDormer          = childDormerFound[t] as AECElement;
                    AECElement cloneChildDormer     = childDormerCloneFound[t] as AECElement;

                    ReplaceSectionGuids( childDormer, secData, oppoSec, cloneChildDormer);
                }
            }
        }


        /// <summary>
        /// Entry point for ReplaceSectionGuids; after the call, both section data objects refer to
        /// sections of clonedRoof wherever they referred to sections of roof.
        /// </summary>
        public static void GetSectionGuidsFromClonedRoof( BaseRoofShape roof, BatiRoof.Section secData1, BatiRoof.Section secData2, BaseRoofShape clonedRoof)
        {
            ReplaceSectionGuids( roof, secData1, secData2, clonedRoof);
        }

        /// <summary>
        /// Resolves a section GUID for either a roof shape or a dormer shape; other roof elements
        /// give null.
        /// </summary>
        static private BaseRoofSection FindRoofSectionOf( AECRoofElement roof, Guid guid)
        {
            if ( roof is BaseRoofShape)
                return ( roof as BaseRoofShape).FindRoofSection( guid);
            else if ( roof is BaseDormerShape)
                return ( roof as BaseDormerShape).FindRoofSection( guid);

            return null;
        }

        /// <summary>
        /// Repairs the section data of oldRoof after cloning: every section's data is pointed at
        /// its own element, GUID and roof, opposite links are rebuilt by index from newRoof's
        /// layout, crease data receive heights, GUIDs and parent sections, and dormer shapes are
        /// handled recursively. Despite the parameter names, it is oldRoof whose data is rewritten;
        /// newRoof only supplies the reference layout. Each section has its own try block, so one
        /// mismatch is logged without stopping the rest.
        /// </summary>
        internal static void    CopySectionReferences( AECRoofElement oldRoof, AECRoofElement newRoof)        
        {
            try
            {

                BaseObjectCollList oldRoofSections  = oldRoof.FindChildren( typeof( BaseRoofSection), false);
                BaseObjectCollList newRoofSections  = newRoof.FindChildren( typeof( BaseRoofSection), false);

                // The loop runs over newRoof's section count; if oldRoof has fewer sections, the
                // missing index throws and is caught for that section only.
                for ( int i = 0; i < newRoofSections.Count; ++i)
                {
                    try
                    {
                        BaseRoofSection oldSection                          = oldRoofSections[i] as BaseRoofSection;
                        BaseRoofSection newSection                          = newRoofSections[i] as BaseRoofSection;

                        oldSection.Parent                               = oldRoof;

                        BatiRoof.Section oldSectionProps                    = oldSection.SectionProperties.Data;
                        oldSectionProps.BaseObjectReference                 = oldSection.ObjectGuid;
                        // Both opposite links are cleared first, so a link still pointing into the
                        // source roof cannot remain when no opposite is found below.
                        oldSectionProps.OppositeSection                     = null;
                        oldSectionProps.OppoSection                         = null;
                        oldSectionProps.ParentObject                        = oldRoof;
                        oldSectionProps.SetParents();

                        RoofSectionProperties newSectionProps           = newSection.SectionProperties;
                        if ( newSectionProps.Data.OppositeSection != null)
                        {
                            BatiRoof.Section newOppSectionProps         = newSectionProps.Data.OppositeSection as BatiRoof.Section;
                            if ( newOppSectionProps != null)
                            {
                                // The opposite is located in newRoof by GUID and its index is
                                // reused in oldRoof; for example, when section 0 of newRoof is
                                // opposite section 2, section 0 of oldRoof gets section 2's data
                                // as its opposite.
                                BaseRoofSection newOppSection               = FindRoofSectionOf( newRoof, newOppSectionProps.BaseObjectReference);

                                int oppSectionIndex                         = newRoofSections.IndexOf( newOppSection);
                                if ( oppSectionIndex >= 0)
                                {
                                    BaseRoofSection oldOppSection               = oldRoofSections[ oppSectionIndex] as BaseRoofSection;
                                    oldSectionProps.OppositeSection             = oldOppSection.SectionProperties.Data;
                                }                                
                            }
                        }

                        BaseObjectCollList oldCreases                   = oldSection.FindChildren( typeof( BaseRoofCrease), false);

                        foreach ( BaseRoofCrease oldCrease in oldCreases)
                        {
                            try
                            {
                                BatiRoof.Crease oldCreaseProps          = oldCrease.CreaseProperties.Data;
                                // Each crease's stored height is replaced by the value of
                                // GetCutPointHeight before its references are reset.
                                oldCreaseProps.Height                   = oldCreaseProps.GetCutPointHeight;
                                oldCreaseProps.BaseObjectReference      = oldCrease.ObjectGuid;
                                oldCreaseProps.ParentSection            = oldSectionProps;
                            }
                            catch ( System.Exception ex)
                            {
                                Logging.Log( newRoof, ex.StackTrace, LoggingType.Fatal);
                            }
                        }

                        // Dormer recursion happens only at roof level; when this method runs on a
                        // dormer pair, newRoof is a dormer shape and nested dormers are not
                        // visited.
                        if ( newRoof is BaseRoofShape)
                        {
                            BaseObjectCollList oldDormerList            = oldSection.FindChildren( typeof( BaseDormerShape), false);
                            BaseObjectCollList newDormerList            = newSection.FindChildren( typeof( BaseDormerShape), false);

                            for ( int j = 0; j < oldDormerList.Count; ++j)
                            {
                                BaseDormerShape oldDormer                   = oldDormerList[j] as BaseDormerShape;
                                BaseDormerShape newDormer                   = newDormerList[j] as BaseDormerShape;

                                oldDormer.ParentSection                     = oldSection.SectionProperties.Data;
                                BaseRoofShape.CopySectionReferences( oldDormer, newDormer);

                                DormerShapeProperties dormerShapeProps      = oldDormer.DormerProperties as DormerShapeProperties;
                                // The dormer's buffered data is cleared because its parent section
                                // object has just changed.
                                if ( dormerShapeProps != null)
                                    dormerShapeProps.ClearBuffer();
                            }
                        }
                    }
                    catch ( System.Exception e)
                    {
                        Logging.Log( newRoof, e.StackTrace, LoggingType.Fatal);
                    }
                }
            }
            catch ( System.Exception e)
            {
                Logging.Log( newRoof, e.StackTrace, LoggingType.Fatal);
            }
        }
        #endregion



        #region --- SectionProperties ---
        /// <summary>
        /// Deep-clones the roof and makes the clone usable on its own: document, story and
        /// materials are set, any dialog buffer is dropped, section parents and the computed roof
        /// style are rebuilt, and section and dormer references are pointed at the clone's own
        /// objects. The types and recursive arguments are not forwarded; the base clone is always
        /// called with null and true.
        /// </summary>
        public override    AECElement   CloneWithChildren( TypeList types, bool recursive, Type recursiveStop, bool guidsBeOver)
        {
            BaseRoofShape roofClone     = base.CloneWithChildren( null, true, recursiveStop, guidsBeOver) as BaseRoofShape;

            roofClone.Document      = this.Document;
            roofClone.ParentStory   = this.ParentStory;

            roofClone.CloneAndUpdateVisuMaterials();

            // Without this the clone would carry the dialog clone of the original, and a later
            // rebuild could copy that buffer's sections into it.
            if ( roofClone.ShapeProps != null)
                roofClone.ShapeProps.TheRoofBuffer      = null;

            roofClone.RoofsectionsSetParent();
            
            roofClone.CopyValuesTo( roofClone.Roof);
            roofClone.Roof.Clear();       // Need to compute the roof structure

            // The clone comes first in the call, so its section data receive the clone's GUIDs and
            // parents, with the original supplying the opposite-section layout by index.
            BaseRoofShape.CopySectionReferences( roofClone, this);
            this.CopyDormerDependencies( roofClone);

            return roofClone;    
        }


        /// <summary>
        /// Copies wall references from each dormer shape of this roof to the dormer at the same
        /// index in newRoof; both roofs must list their dormers in the same order. Each pair has
        /// its own try block, so a count mismatch only logs the missing pairs.
        /// </summary>
        private void            CopyDormerDependencies( BaseRoofShape newRoof)
        {
            #region --- Clone dependance of dormer Objects ---

            BaseObjectCollList newDormerList    = newRoof.FindChildren( typeof( BaseDormerShape), true);
            BaseObjectCollList oldDormerList    = this.FindChildren( typeof( BaseDormerShape), true);

            for ( int i = 0; i < oldDormerList.Count; i++)
            {
                try
                {
                    BaseDormerShape oldDormer   = oldDormerList[i] as BaseDormerShape;
                    BaseDormerShape newDormer   = newDormerList[i] as BaseDormerShape;

                    newDormer.CopyWallReferencesFrom( oldDormer);
                }
                catch ( System.Exception e)
                {
                    Logging.Log( null, e.StackTrace, LoggingType.Fatal);
                }
            }
            #endregion
        }
        #endregion

        /// <summary>
        /// Resize tools may not mirror the roof horizontally or vertically; every other
        /// modification is allowed.
        /// </summary>
        public bool CanDoModification( ResizeModifications modification)
        {
            if ( FlagSet.AnyFlagsSet( modification,
                                      ResizeModifications.CanMirrorHorizontal | ResizeModifications.CanMirrorVertical)
                )
                return false;
            

            return true;
        }


        /// <summary>
        /// Exposes both endpoints of every section's reference edge for resize handles, in section
        /// order; four sections give eight points. Resize accepts this pair layout as well as one
        /// point per section.
        /// </summary>
        public IGeo3D ResizeData
        {
            get
            {
                Poly3 polygon       = new Poly3();
                foreach ( BaseObject baseObject in FindChildren( typeof( BaseRoofSection), false))
                {
                    BaseRoofSection roofSec     = baseObject as BaseRoofSection;
                    if ( roofSec != null)
                    {
                        int a   = polygon.Points.Add( roofSec.SectionProperties.Data.ReferenceEdge.p1);
                        int b   = polygon.Points.Add( roofSec.SectionProperties.Data.ReferenceEdge.p2);
                    }
                }
                return polygon;
            }
        }    


        /// <summary>
        /// Resizing works in the horizontal plane through the origin, matching the XY footprint of
        /// the sections.
        /// </summary>
        public Plane ResizePlane 
        { 
            get 
            {
                return new Plane( Vector3.unitZ, Vector3.zeroVector);
            }

        }



        #region --- IDialog ---
        /// <summary>
        /// Prepares the property dialog on a full clone: the clone is stored in TheRoofBuffer and
        /// DialogActive is set, so dialog changes go to the clone and RebuildSurfaces() does not
        /// recompute the live roof in the meantime. When AskForChangeExistPosNumbers returns false,
        /// null is returned and no dialog pages are prepared.
        /// </summary>
        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            if ( BatiUtils.AskForChangeExistPosNumbers( this.Document))
            {
                ShapeProps.TheRoofBuffer            = this.CloneWithChildren( null, true, null, true) as BaseRoofShape;
                ShapeProps.DialogActive             = true;

                return base.PreparePageDialog( args);
            }

            return null;
        }
    
        
        /// <summary>
        /// Prepares each section data object in p (crease setup, parents, crease computation,
        /// crease references) and then applies it to the section its BaseObjectReference names. A
        /// section data object with no matching section is logged inside ChangeRoofSectionStructure
        /// and skipped.
        /// </summary>
        public void CopySectionPropertiesToTheRoofShapeStructure( RoofShapeProperties p)
        {
            foreach ( BatiRoof.Section sectionProps in p.RoofSections)
            {
                sectionProps.InitCreasesOfSection();
                sectionProps.SetParents();
                sectionProps.CalcCreases();
                sectionProps.UpdateCreaseReferences();

                bool boo    = this.ChangeRoofSectionStructure( sectionProps);               
            }
        }

   
        /// <summary>
        /// Section structures are applied before RoofProps.CopyValuesFrom, so the sections are
        /// updated from p's section data and the roof's own properties follow afterwards. A null p
        /// does nothing.
        /// </summary>
        public void ApplyDataToRoofShape(RoofShapeProperties p)
        {
            try
            {
                if ( p == null)
                    return;

                CopySectionPropertiesToTheRoofShapeStructure( p);

                RoofProps.CopyValuesFrom( p);
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }


        /// <summary>
        /// Sends dialog data to the buffered clone, not to this roof; the live roof receives the
        /// changes only when RebuildTree or ReplaceRoof copies the clone's sections in.
        /// </summary>
        internal void ApplyBufferedData(RoofShapeProperties p)
        {
            if ( p == null || p.TheRoofBuffer == null)
                return;

            p.TheRoofBuffer.ApplyDataToRoofShape( p);
        }


		/// <summary>
		/// The buffered clone is updated before the base applies the same data to this object.
		/// </summary>
		public override bool ApplyDataToObject( CyDialogData data, CyDialogChangeEventArgs eventArgs)
		{
            ApplyBufferedData( data as RoofShapeProperties);
			return base.ApplyDataToObject( data, eventArgs);
		}

		
		/// <summary>
		/// Only the first RoofShapeProperties in the list is applied to the buffer; with none
		/// present ApplyBufferedData receives null and does nothing.
		/// </summary>
		public override bool ApplyDataToObject( System.Collections.IList dataObjects, CyDialogChangeEventArgs eventArgs)
		{
            RoofShapeProperties shapeProperties     = null;
 			foreach ( object dataObject in dataObjects)
			{
				shapeProperties                     = dataObject as RoofShapeProperties;
				if ( shapeProperties != null)
					break;
			}
            ApplyBufferedData( shapeProperties);
            return base.ApplyDataToObject( dataObjects, eventArgs);
		}



        /// <summary>
        /// Ends the dialog state on the roof's properties and on every RoofShapeProperties in the
        /// applied data, so RebuildSurfaces() is allowed to recompute again.
        /// </summary>
        protected override void OnAppliedData( AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData( eventArgs);

            ShapeProps.DialogActive = false;
            if ( eventArgs.DataObjects != null)
            {
                foreach ( object iter in eventArgs.DataObjects)
                {
                    RoofShapeProperties shapeProp   = iter as RoofShapeProperties;
                    if ( shapeProp != null)
                        shapeProp.DialogActive      = false;
                }
            }
        }
        #endregion

    
        /// <summary>
        /// Undo snapshots are full recursive clones, so restoring one brings back sections,
        /// creases, dormers and windows together.
        /// </summary>
        public override object CloneUndo()
        {
            return CloneWithChildren( null, true, null, true) as BaseRoofShape;
        }


        #region Konstrukto/-ruction
        public override void    GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData( info, context);
        }
        #endregion

        #region --- BeamArea ---

        /// <summary>
        /// Keeps only collars with both ends inside the footprint formed by the first point of each
        /// section's reference edge. A footprint with fewer than three points leaves the array
        /// unchanged. The flags p1In and p2In are true when an end lies outside, so a collar with
        /// its origin inside and its end outside is dropped.
        /// </summary>
        public override void            ClearOutsideCollars(ref RayXYZArray collars)                             
        {
            BaseObjectCollList roofSectionList                  = FindChildren( typeof( BaseRoofSection), false);

            Poly3 polygon                                       = new Poly3();
            foreach ( BaseRoofSection roofSec in roofSectionList)                
            {
                int lit     = polygon.Points.Add( roofSec.SectionProperties.Data.ReferenceEdge.p1);
            }

            if ( polygon.Points.Count < 3)
                return;

            RayXYZArray inside  = new RayXYZArray();
            foreach ( RayXYZ collar in collars.Rays)
            {
                bool p1In       = !polygon.IsPointInside( collar.Org);
                bool p2In       = !polygon.IsPointInside( collar.End);

                if ( p1In || p2In)
                    continue;

                inside.Add( collar);
            }

            collars             = inside;
        }



        /// <summary>
        /// Clips purlins against the footprint: each section's reference edge becomes a 2D sill
        /// line, in section order, and the clipping itself is done by the base implementation.
        /// </summary>
        public override void            ClippPurlins                ( RayXYZArray purlins)                           
        {
            try
            {
                Line2List sillPlines                            = new Line2List();
                foreach ( BaseRoofSection section in this.FindChildren( typeof( BaseRoofSection), false))
                {
                    Line2 p2                                    = new Line2( section.SectionProperties.Data.ReferenceEdge);
                    int    id1                                  = sillPlines.Add( p2);
                }
                

                base.ClippPurlins( sillPlines, purlins);
            }
            catch ( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }

        #endregion

        /// <summary>
        /// Builds the roof's inverse solid with the parent clipped at dormers, then processes each
        /// dormer shape anywhere below the roof. With base polygons a dormer's inverse solid is
        /// subtracted for top solids and united otherwise; without them the layer's z range is
        /// widened by one unit on each side while the dormer's own inverse roof solid is built and
        /// united, then narrowed again. Example: Min.z 2.0 and Max.z 8.0 become 1.0 and 9.0 during
        /// that call.
        /// </summary>
        public override Solid CreateInverseRoofSolid( bool withDormers, bool toTop, GarmeZoStyle roofLayer, int matID)
        {
            try
            {
                Solid toClipp               = base.CreateInverseRoofSolid( toTop, roofLayer, eRoofSolidDormerType.ClippedParent, matID, matID);
                foreach ( BaseDormerShape dormer in this.FindChildren( typeof( BaseDormerShape), true))
                {
                    // Base polygons are taken one unit below the layer's lowest point, so they
                    // start underneath the layer.
                    Poly3List polygons      = dormer.GetBasePolygon( roofLayer, roofLayer.Min.z - 1);

                    if ( withDormers)
                    {
                        if ( polygons != null)
                        {
                            Solid dormerSolid   = dormer.CreateInverseDormerSolid( polygons, roofLayer, matID);
                            if ( dormerSolid == null)
                                continue;

                            if ( toTop)
                                toClipp.Difference( dormerSolid);
                            else
                                toClipp.Union( dormerSolid);
                        }
                    }

                    if ( withDormers && polygons == null)
                    {
                        roofLayer.Min.z--;
                        roofLayer.Max.z++;

                        Solid localSolid    = dormer.CreateInverseRoofSolid( toTop, roofLayer, eRoofSolidDormerType.Void, matID, matID);
                        roofLayer.Min.z++;
                        roofLayer.Max.z--;

                        if ( localSolid != null)
                        {
                            toClipp.Union( localSolid);
                        }
                    }
                }

                return toClipp;
            }
            catch ( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Roof windows are checked before being added: a window whose crease belongs to another
        /// roof, or one whose origin lies within 0.005 of an existing window in XY, is refused with
        /// -1. For example, windows at (2.000, 3.000) and (2.003, 3.002) are about 0.0036 apart and
        /// count as duplicates. Any exception in this check is swallowed and the window is added
        /// anyway.
        /// </summary>
        public override int AddChildElement( IAECElement childElement, bool undoRedo)         
        {
            #region --- Test for copy windows in the same crease ---
            if ( childElement is BaseRoofWindow)
            {
                BaseRoofWindow newRoofWindow    = childElement as BaseRoofWindow;
                if ( newRoofWindow != null)
                {
                    try
                    {
                        if ( !newRoofWindow.ParentRoofCrease.ParentRoof.Equals( this))
                        {
                            Trace.WriteLine( ResourceHelper.GetString( "IDS_ParentDifferent"));
                            return -1;
                        }

                        BaseObjectCollList roofWindows      = FindChildren( typeof( Brivelin.CyAEC.Elements.BaseRoofWindow), false);
                        if ( roofWindows.Count > 0)
                        {
                            Vector2 orgNew      = new Vector2( newRoofWindow.Transformation.Matrix.Origin);

                            foreach ( BaseRoofWindow childWindow in roofWindows)
                            {
                                Vector2 orgExist  = new Vector2( childWindow.Transformation.Matrix.Origin);
                                double distance     = orgExist.GetDistanceTo( orgNew);
                                if ( distance < 0.005)
                                {
                                    return -1;                                    
                                }
                            }
                        }
                    }
                    catch
                    {}
                }
            }
            #endregion

            // Every added child passes through SetSectionParent, so a newly added section always
            // has its data linked to this roof and to its own GUID.
            int id      = base.AddChildElement( childElement, undoRedo);

            SetSectionParent( childElement, this);

            return id;
        }

        /// <summary>
        /// Links a section's data to the given parent and to the section's own GUID, propagates
        /// parents inside the data, and points each direct dormer shape at that section data.
        /// Children that are not sections are ignored.
        /// </summary>
        internal static void SetSectionParent( IAECElement childElement, AECElement parent)
        {
            try
            {
                BaseRoofSection section         = childElement as BaseRoofSection;
                if ( section != null)
                {
                    BatiRoof.Section sectionProps   = section.SectionProperties.Data;
                    sectionProps.ParentObject       = parent;
                    sectionProps.BaseObjectReference    = section.ObjectGuid;
                    sectionProps.SetParents();

                    foreach ( BaseDormerShape dormer in section.FindChildren( typeof( BaseDormerShape), false))
                        dormer.ParentSection        = section.SectionProperties.Data;
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
            }
        }
        
        /// <summary>
        /// Draws the roof in 2D views. A top view with view-specific AEC properties draws the full
        /// roof and timber parts through RoofReplacementDraw; without those properties each surface
        /// polygon is drawn, plus any dormer hole polygons with at least three points. A section
        /// view draws the roof's solid cut. Any other view type draws nothing.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                if ( viewMan != null)
                {
                    if ( viewMan is ViewManTopView)
                    {
                        ViewMap2D viewMap2D     = null;
                        // The properties come from the first non-null view map of the top view;
                        // only when there is none is the application's active view map used.
                        foreach ( ViewMap2D viewMap2D2 in ( viewMan as ViewManTopView))
                        {
                            if ( viewMap2D2 != null)
                            {
                                viewMap2D       = viewMap2D2;
                                break;
                            }
                        }
                        ViewAECProperties viewAECProperties     = null;
                        if ( viewMap2D != null)
                        {
                            viewAECProperties	= viewMap2D.ViewFoil.Properties.GetTypedObject( typeof( ViewAECProperties)) as ViewAECProperties;
                        }
                        else
                        {
                            viewAECProperties	= CyCore.Application.ActiveViewMap.ViewFoil.Properties.GetTypedObject( typeof( ViewAECProperties)) as ViewAECProperties;
                        }

                        if ( viewAECProperties != null)
                        {
                            RoofReplacementDraw roofReplacementDraw     = new RoofReplacementDraw( this);

                            roofReplacementDraw.InsertFullRoof2D( viewMan, viewAECProperties);
                            roofReplacementDraw.InsertTimberParts2D( viewMan, viewAECProperties);
                        }
                        else
                        {
                                                                     
                            foreach ( BaseRoofSurface roofSurface in FindChildren( typeof( BaseRoofSurface), true, typeof( BaseDormer)))
                            {
                                GarmeZoSurface garmeZoSurface     = roofSurface.RoofSurface;

                                if ( garmeZoSurface != null)
                                {
                                    viewMan.InsertPoly3Ex( this, new Poly3Ex( garmeZoSurface), new LineProperties(), new FillProperties(), V2DObjectBehaviorFlags.All);
                                    if ( garmeZoSurface.Holes != null)
                                    {
	                                    foreach ( Poly3 polygon in garmeZoSurface.Holes)
	                                    {
	                                       if ( polygon.Points.Count < 3)
					                        continue;
	            	                        GarmeZoSurface sss = polygon as GarmeZoSurface;
	                                        if ( sss != null)
	                                        {
	                                            if ( sss.IsFromDormer)
	                                                viewMan.InsertPoly3Ex( this, new Poly3Ex( polygon), new LineProperties(), new FillProperties(), V2DObjectBehaviorFlags.All);
	                                        }
	                                    }
                                    }
                                }
                            }
                        }
                    }
                    
                    if ( viewMan is ViewManSection)
                    {
                        this.InsertSolid2DRep( viewMan, new LineProperties(), new FillProperties());
                    }
                }
            }
            catch ( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }


        public override void Insert3DRep( ViewMan3D viewMan)
        {
            base.Insert3DRep( viewMan);
        }


		/// <summary>
		/// Rotation, mirroring in X or Y and mutator removal are allowed; every other modification
		/// is refused.
		/// </summary>
		public override bool IsMutableBy( Modifications modification)
		{
			if ( FlagSet.AnyFlagsSet(  modification,
									    Modifications.Rotate
									  )
			   )
				return true;
			if ( FlagSet.AnyFlagsSet(  modification,
									    Modifications.MirrowX
									  | Modifications.MirrowY
									)
			   )
				return true;
			if ( FlagSet.AnyFlagsSet(  modification,
									    Modifications.RemoveMutator
									)
			   )
				return true;

			return false;
		}


        #region Resize, Rotate, Move, Mirror, Transform

        /// <summary>
        /// Moves the roof's geometry without rebuilding it: the property buffer is cleared,
        /// chimneys are collected again, every section's reference edge is transformed and its
        /// dormers repositioned from it, and every timber node anywhere below the roof is
        /// transformed too. Callers rebuild afterwards through RebuildTree.
        /// </summary>
        private void            TransformRoof( Matrix4 trans)                        
        {
            try
            {
                this.ShapeProps.ClearBuffer();

                this.UpdateChimneyList();

                foreach ( BaseRoofSection section in this.FindChildren( typeof( BaseRoofSection), false))
                {
                    section.SectionProperties.Data.ReferenceEdge.Transform( trans);

                    foreach ( BaseDormerShape dormer in section.FindChildren( typeof( BaseDormerShape), false))
                        dormer.SetSectionCoordinates( section);
                }
                foreach ( BaseObject baseObject in this.FindChildren( null, true))
                {
                    if ( baseObject is AECNcNodeElement)
                        ( baseObject as AECNcNodeElement).TransformCoordinates( trans);
                }
            }
            catch( System.Exception e)
            {
	            Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }


		/// <summary>
		/// Applies a resize polygon to the sections. One point per section is read as a closed
		/// ring, with section i running from point i to point i + 1 and the last section closing
		/// back to point 0; two points per section are read as independent pairs. Any other point
		/// count changes nothing, though a requested undo entry has already been added by then.
		/// After a change the roof is rebuilt and the tree updated with Transformed data.
		/// </summary>
		public override void Resize( BaseObjectEventDataResized resizeData, bool createUndoEntry)
		{
    		if ( createUndoEntry)
            {
		        bool boo                = this.Document.DocUndoManager.AddElement( this);
            }

            Poly3 ggg         = resizeData.newGeo as Poly3;
            if ( ggg == null)
                return;

            bool sucess                 = false;
            int counter                 = 0;

            BaseObjectCollList xullis   = this.FindChildren( typeof( BaseRoofSection), false);

            // Ring layout example with four sections: points P0 to P3 give the edges P0→P1, P1→P2,
            // P2→P3 and P3→P0.
            if ( ggg.PointCount == xullis.Count)
            {
                sucess                  = true;

                foreach ( BaseObject iter in xullis)
                {
                    if ( counter >= ggg.PointCount)
                        break;

                    BaseRoofSection roofSelem    = iter as BaseRoofSection;
                    if ( roofSelem != null)
                    {
                        int counter2        = counter + 1;
                        if ( counter2 >= ggg.PointCount)
                            counter2        = 0;

                         roofSelem.SectionProperties.Data.ReferenceEdge.p1.CopyValuesFrom( ggg.Points[counter]);
                         roofSelem.SectionProperties.Data.ReferenceEdge.p2.CopyValuesFrom( ggg.Points[counter2]);
                        counter++;
                    }
                }
            }

            // Pair layout, matching ResizeData: section k takes points 2k and 2k + 1, so with four
            // sections the third section gets P4→P5.
            if ( ggg.PointCount == ( xullis.Count * 2))
            {
                sucess                  = true;

                foreach ( BaseObject iter in xullis)
                {
                    if ( counter + 1 >= ggg.PointCount)
                        break;

                    BaseRoofSection roofSelem    = iter as BaseRoofSection;
                    if ( roofSelem != null)
                    {
                         roofSelem.SectionProperties.Data.ReferenceEdge.p1.CopyValuesFrom( ggg.Points[counter]);
                         roofSelem.SectionProperties.Data.ReferenceEdge.p2.CopyValuesFrom( ggg.Points[counter + 1]);
                        counter += 2;
                    }
                }
            }

            if ( !sucess)
                return;
                
            // Delegates are set for a Transformed change before rebuilding, so UpdateTree routes
            // the update through the roof.
            this.InitDelegates( TreeMutationReason.Transformed);
            bool overallBool                = this.RebuildSurfaces( true);
            this.ConstructSolidGeometryEx( true, false);

            object updateData               = this.GetUpdateData( TreeMutationReason.Transformed);
            this.UpdateTree( Document.UndoMode.CreateItem, updateData, false, true, false);
            
        }

        /// <summary>
        /// Rotation goes through the full remove, transform, rebuild and reinsert cycle.
        /// RebuildTree gets the roof as sender and null data, so surfaces are recomputed from the
        /// moved edges and no buffered dialog clone is applied.
        /// </summary>
        public override void Rotate( Vector3 center, Vector3 axis, Double angle, bool createUndoEntry)
        {
            Matrix4 m3              = Matrix4.Rotation( center, axis, angle);

            BFoil foil              = this.Foil;

            base.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs);
            this.TransformRoof( m3);

            this.RebuildTree( this, null);
            this.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true);
        }


        /// <summary>
        /// The base move runs first; the roof's own geometry is then moved only in X and Y, so a
        /// translation of (1, 2, 0.5) shifts sections and timber by (1, 2, 0).
        /// </summary>
        public override void Move                   ( Vector3 translation, bool createUndoEntry)
		{
            base.Move( translation, createUndoEntry);
			
            BFoil foil              = this.Foil;

            base.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs);
            this.TransformRoof( Matrix4.Translation( translation.x, translation.y, 0));

            this.RebuildTree( this, null);
            this.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true);
            
		}

        /// <summary>
        /// Mirrors the footprint built from the first point of each section, forces
        /// counterclockwise winding, the orientation the constructor also gives, and reassigns the
        /// edges starting from the last point. With four points P0 to P3, sections 0 to 3 become
        /// P3→P0, P0→P1, P1→P2 and P2→P3. Dormers, timber nodes and the rebuild are then handled as
        /// in Resize.
        /// </summary>
        public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
        {
            if ( createUndoEntry)
            {
        	    bool boo        = this.Document.DocUndoManager.AddElement( this);
            }

            Matrix4 mat         = new Matrix4();
            mat.InitMirrored( center, axis);

            Poly3 polygon       = new Poly3();

            BaseObjectCollList wallist        = this.FindChildren( typeof( BaseRoofSection), false);                    
            foreach ( BaseRoofSection roofbase in wallist)                
            {
                 int lit     = polygon.Points.Add( new Vector3( roofbase.SectionProperties.Data.ReferenceEdge.p1));
            }


            polygon.Closed      = true;
            polygon.Transform( mat);
            // Set after the mirror transform, which reverses the ring's orientation.
            polygon.Winding     = Util.WindingRule.CountClockWise;

            int sdecVal         = polygon.PointCount - 1;
            int counter         = 0;

            foreach ( BaseRoofSection roofbase in wallist)                
            {
                if ( counter >= polygon.PointCount)
                    break;

                int secVal      = sdecVal + 1;
                if ( secVal >= polygon.PointCount)
                    secVal      = 0;

                roofbase.SectionProperties.Data.ReferenceEdge.p1.CopyValuesFrom( polygon.Points[sdecVal]);
                roofbase.SectionProperties.Data.ReferenceEdge.p2.CopyValuesFrom( polygon.Points[secVal]);

                sdecVal++;
                if ( sdecVal >= polygon.PointCount)
                    sdecVal     = 0;
                 counter++;

                 BaseObjectCollList childList   = roofbase.FindChildren( typeof( BaseDormerShape), false);
                 foreach ( BaseDormerShape dormer in childList)
                    dormer.SetSectionCoordinates( roofbase);
            }


            foreach ( BaseObject baseObject in this.FindChildren( null, true))
            {
                if ( baseObject is AECNcNodeElement)
                    ( baseObject as AECNcNodeElement).TransformCoordinates( mat);
            }
            


            
            this.InitDelegates( TreeMutationReason.Transformed);
            bool overallBool                = this.RebuildSurfaces( true);
            this.ConstructSolidGeometryEx( true, false);

            object updateData               = this.GetUpdateData( TreeMutationReason.Transformed);

            this.UpdateTree( Document.UndoMode.CreateItem, updateData, false, true, false);            
    
        }
    
        /// <summary>
        /// Applies an arbitrary matrix the same way Rotate does: the tree is removed, transformed,
        /// rebuilt and reinserted on the same foil.
        /// </summary>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            BFoil foil                      = this.Foil;

            base.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs);
            this.TransformRoof( matrix);

            this.RebuildTree( this, null);
            this.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true);
        }

        #endregion Resize, Rotate, Move, Mirror, Transform

        /// <summary>
        /// Raises a BaseObjectChanged modification event for this roof, with no data attached.
        /// </summary>
        public  void                    FireBaseObjectModifiedEventObjectChanged()                  
        {
            FireBaseObjectModifiedEvent( BaseObjectEventDescription.BaseObjectChanged, null, true);
        }
  
        /// <summary>
        /// Feeds a changed-event into UpdateModified with the given roof as data; there a
        /// BaseRoofShape in the data makes Replace copy its sections into this roof.
        /// </summary>
        public  void                    CallUpdateModifiedObjectChanged( BaseRoofShape roofBuffer)                  
        {
            UpdateModified( new BaseObjectEventArgs( this, BaseObjectEventDescription.BaseObjectChanged, roofBuffer));
        }

        #region   --- Replace/Insert/Remove Window ---

        /// <summary>
        /// Adds a window as a single undoable replace: the roof leaves the document, the window is
        /// added, surfaces and solids (with progress) are rebuilt, and the roof is reinserted on
        /// the given foil. AddChildElement may refuse a duplicate window, and the roof is rebuilt
        /// all the same. View managers are re-enabled only if GetDisableAllViewMans reported that
        /// it disabled them.
        /// </summary>
        public void InsertRoofWindow( Document doc, BFoil foil, BaseRoofWindow window, String undoText)
        {
            bool wasCooling         = BatiUtils.GetDisableAllViewMans( doc);
            try
            {
                            bool undoBool                = base.Document.DocUndoManager.AddOneEntry( UndoManager.UndoType.Replace, this, undoText);

                this.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs);
                int windowIndex                 = this.AddChildElement( window as IAECElement, false);
                bool computBool                 = RebuildSurfaces( true);
                ConstructSolidGeometryEx( true, true);
                this.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true);
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
            finally
            {
                if ( wasCooling)
                    doc.EnableAllViewMans( true);
            }
        }
    	
    	#endregion

   
        /// <summary>
        /// Sets the references of angle and valley members through a fresh RoofStaticalStructure
        /// for this roof.
        /// </summary>
        public void SetAngelAndValleyReferences()                       
        {
            RoofStaticalStructure stat  = new RoofStaticalStructure( this);
            stat.AngelAndValleySetReferences();
        }

        /// <summary>
        /// Every case, including Plural, resolves to the same "IDS_TypeName_Roof" resource string.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch ( nameCase)
            {
                case TypeNameCase.Plural:
                    break;
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString("IDS_TypeName_Roof");
                case TypeNameCase.Description:
                    return ResourceHelper.GetString("IDS_TypeName_Roof");
            }
            return ResourceHelper.GetString("IDS_TypeName_Roof");
        }


        /// <summary>
        /// Computes edge information for the main roof style and for each cladding style that
        /// exists; any failure is silently ignored.
        /// </summary>
        internal void CalcRoofEdgeInfos()
        {
            try
            {
                if ( this.Roof != null)
                {
                  CalcRoofEdgeInfo  rc     = new CalcRoofEdgeInfo( this.Roof);
                  rc.Calc();
                }
                if ( this.RoofCladdingBottom != null)
                {
                  CalcRoofEdgeInfo       rcl     = new CalcRoofEdgeInfo( this.RoofCladdingBottom);
                  bool boool       = rcl.Calc();
                }
                if ( this.RoofCladdingTop != null)
                {
                  CalcRoofEdgeInfo       rcl     = new CalcRoofEdgeInfo( this.RoofCladdingTop);
                  rcl.Calc();
                }
            }
            catch{}
        }

        #region --- UpdateModified ---
        /// <summary>
        /// Adds roof-specific handling on top of the base: if the base throws, nothing more is
        /// done. Only events whose sender is a roof shape are handled. A change event carrying a
        /// roof as data replaces this roof's sections and solids from it; a reactive rebuild event
        /// recomputes surfaces, angle and valley references and solids without statical structure
        /// or timber details.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                base.UpdateModified( eventArgs);
            }

            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return;
            }

            try
            {
                if ( eventArgs.Sender is BaseRoofShape)
                {
                    DormerToolBase.ClearRoofSurfaceBuffer( );

                    switch ( eventArgs.Description)
                    {
                        case BaseObjectEventDescription.BaseObjectChanged:
                        {
                            bool disableBool            = this.Document.DisableAllViewMans( ViewManEnableToggleFlags.None | ViewManEnableToggleFlags.None);

                            if ( eventArgs.Data is BaseRoofShape)
                            {
                                bool boo        = Replace( eventArgs.Data as BaseRoofShape);
                                // Clipping is enabled here unconditionally, whatever its state was
                                // before.
                                AECManager.EnableClipping();
                                AECManager.ChangeElement( this, false);
                            }

                            if ( disableBool)
                                this.Document.EnableAllViewMans( true);

                            break;
                        }
                        case BaseObjectEventDescription.RebuildTree:
                        {
                            if ( eventArgs.Reactive)
                            {
                                bool boo2                        = this.RebuildSurfacesWithTiles();

                                SetAngelAndValleyReferences();
                                ConstructSolidGeometryEx( false, false, false);
                            }
                            break;
                        }
                    }
                }
            }
            catch ( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }
        #endregion
        #region --- OnReconstructReferences
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
        }

        public override void OnReconstructDormerReferences()
        {
            Trace.WriteLine(ResourceHelper.GetString("IDS_WallBuilding_CalcFailed"));
        }
        #endregion


        #region --- OnReconstructSolidGeometry
        /// <summary>
        /// A roof with fewer than three sections cannot enclose an area; it subscribes
        /// RoofShapeRecreate, which removes the roof from the document once loading ends. Roofs
        /// inside a merge group stop after the pre-construction event. Otherwise chimneys, surfaces
        /// and solids (without statical structure) are rebuilt, and angle and valley references are
        /// set only when the surface rebuild succeeds.
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
            if ( this.FindChildren( typeof( BaseRoofSection), false).Count < 3)
            {
                CyCore.Application.DocManager.DocumentLoaded       += new DocumentEventHandler( RoofShapeRecreate);
                return;
            }

            FireBeforeConstructGeometrie();

            if ( this.FindParent( typeof( BaseRoofMergeGroup)) != null)
                return;
            
            UpdateChimneyList();

            if ( !this.RebuildSurfaces( true))
                return;

            this.ConstructSolidGeometryEx( false, false);

            SetAngelAndValleyReferences();
        }
        #endregion

        /// <summary>
        /// Re-links surface elements to the surfaces computed in their crease data, stopping at
        /// nested roof elements. A surface under a verge crease gets no polygon; otherwise the
        /// surface at the same index among the crease's direct surface children is taken from
        /// GetSurfaces, and an index beyond that list leaves the surface unchanged. Each surface
        /// then rebuilds its solid, with its own error handling.
        /// </summary>
        internal    static  void                    AssignSurfacesFromCreases   ( AECRoofElement roofElem)        
        {
            foreach ( BaseRoofSurface baseRoofSurface in roofElem.FindChildren( typeof( BaseRoofSurface), true, typeof( AECRoofElement)))
            {
                try
                {
                    
                    BaseRoofCrease parentCrease         = baseRoofSurface.FindParent( typeof( BaseRoofCrease)) as BaseRoofCrease;
                    BatiRoof.Crease parentCreaseProps   = parentCrease.CreaseProperties.Data;

                    if ( parentCreaseProps.IsVerge)
                    {
                        baseRoofSurface.RoofSurface         = null;
                    }
                    else
                    {
                        BaseObjectCollList surfaceCollList  = parentCrease.FindChildren( typeof( BaseRoofSurface), false);
                        Poly3List surfaceList               = parentCreaseProps.GetSurfaces();

                        int index                           = surfaceCollList.IndexOf( baseRoofSurface);
                        if ( index >= 0)
                        {
                            if ( index < surfaceList.Count)
                                baseRoofSurface.RoofSurface     = surfaceList[ index] as GarmeZoSurface;
                        }
                    }

                    baseRoofSurface.ConstructSolidGeometry();
                }
                catch ( System.Exception e)
                {
                    Logging.Log( roofElem, e.StackTrace, LoggingType.Fatal);
                }
            }     
        }

        /// <summary>
        /// After loading, surface elements are pointed at the polygons in their crease data again
        /// and their solids rebuilt.
        /// </summary>
        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();

            BaseRoofShape.AssignSurfacesFromCreases( this);
        }
               

        #region Startup Method

        /// <summary>
        /// Creates the timber tree. Without free timber work the roof style is refreshed from the
        /// sections and the base builds the tree; with it, every timber node anywhere below the
        /// roof contributes its bough directly under a new root. Returns null on failure.
        /// </summary>
        public override NcTree CreateRoofStructureTree()
        {
            try
            {
                if ( !ShapeProps.IsFreeTimberWork)
                {
                    RoofsectionsSetParent();
                    CopyValuesTo( this.Roof);
                    return base.CreateTree();
                }

                NcTree tree                 = new NcTree();
                foreach ( BaseObject baseObject in this.FindChildren( ( Type) null, true, ( Type) null))
                {
                    AECNcNodeElement ncNode     = baseObject as AECNcNodeElement;
                    if ( ncNode != null)
                    {
                        NcNode node             = tree.Root.InsertBough( ncNode.Bough);
                    }
                }
                return tree;
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Shows the parts list form modally only when both the tree and its solids could be
        /// created.
        /// </summary>
        public override void ShowTimberPartsList()
        {
            try
            {
                NcTree tree             = this.CreateRoofStructureTree();
                if ( tree != null)
                {
                    SolidObjCollection solid    = tree.CreateSolids( null);
                    if ( solid != null)
                    {
                        FormTimberPartsListExample form = new FormTimberPartsListExample( tree);

                        DialogResult result             = form.ShowDialog();
                    }
                }            
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }
        #endregion


        #region   --- ConstructSolidGeometry ---

        /// <summary>
        /// Writes the roof structure into a style: the destination is cleared and refilled with one
        /// section per direct section child, built from its reference edge and values, plus that
        /// section's dormers. replaceID counts from 1 across the whole roof, so dormers in two
        /// sections get 1, 2 and then 3.
        /// </summary>
        public override void        CopyValuesTo( GarmeZoStyle destination)
        {
    
            destination.Clear();			
            destination.BaseObjectReference		= this;
            
            int replaceID                           = 1;

            foreach ( BaseRoofSection roofSectionElement in this.FindChildren( typeof( BaseRoofSection), false))
            {
                GarmeZoSection section       = new GarmeZoSection( roofSectionElement.SectionProperties.Data.ReferenceEdge);
                roofSectionElement.CopyValuesTo( section);
                destination.AddSection( section);

                BaseObjectCollList children = roofSectionElement.FindChildren( typeof( BaseDormerShape), false);
                if ( children.Count > 0)
                {
                    foreach ( BaseDormerShape child in children)
                        child.CopyValuesToGarmeZo( section, destination, replaceID++);
                }
            }
        }

        /// <summary>
        /// Recomputes surfaces only while the computed roof style holds no sections and no dialog
        /// is active; in every case the result is true.
        /// </summary>
        public override bool RebuildSurfaces()
        {
            if ( this.Roof.Sections.Count < 1)
            {
                if ( !ShapeProps.DialogActive)
                {
                    bool boo = this.RebuildSurfaces( true);
                }
            }

            return true;
        }


        /// <summary>
        /// Also drops the internal cladding, which is not created again anywhere in this class.
        /// </summary>
        protected  override void InitRoofLayers()
        {
            base.InitRoofLayers();
            roofInternalCladding        = null;
        }

        /// <summary>
        /// Builds the double-roof layers. The top layer is offset below each crease with
        /// WithDoubleRoof by the sum of its double-roof distance and height, so distance 0.05 and
        /// height 0.03 give -0.08. Crease data and double-roof crease elements are then linked to
        /// the layer's creases. A bottom layer with zero projection is built for double-roof and
        /// verge creases. Returns whether the top layer exists; without creases or without
        /// double-roof creases both layers stay null.
        /// </summary>
        private bool CreateDoubleRoofLayers()
        {
            roofDoubleLayer             = null;
            roofDoubleLayerBottom       = null;

            BaseObjectCollList creaseList   = this.FindChildren( typeof ( BaseRoofCrease), true);
            if ( creaseList.Count < 1)
                return false;

            List<GarmeZoLayerDistance> layerDistances    = new List<GarmeZoLayerDistance>();
            foreach ( BaseRoofCrease creaseElement in creaseList)
            {
                // Every crease's link is cleared first, so creases that no longer have a double
                // roof lose a link from an earlier build.
                creaseElement.CreaseProperties.Data.DoubleRoofCreaseReference      = null;
                if ( creaseElement.CreaseProperties.Data.WithDoubleRoof)
                {
                    GarmeZoLayerDistance layerDist       = new GarmeZoLayerDistance();
                    layerDist.distance                  = -creaseElement.CreaseProperties.Data.DoubleRoofDistance - creaseElement.CreaseProperties.Data.DoubleRoofHeight;
                    layerDist.creaseReference           = creaseElement.CreaseProperties.Data.CreaseReference;

                    layerDistances.Add( layerDist);
                }
            }
            
            if ( layerDistances.Count < 1)
                return false;

            GarmeZoLayerProperties c1LayerProp   = new GarmeZoLayerProperties();
            roofDoubleLayer                     = GarmeZoStyle.CreateLayer( this.Roof, layerDistances, c1LayerProp);    

            // Layer creases are matched back to crease data through CreaseDataReference; entries
            // that are not crease data are skipped.
            for ( int i = 0; roofDoubleLayer != null && i < roofDoubleLayer.GetSectionCount(); i++)
            {
                GarmeZoSection section   = roofDoubleLayer.GetSection( i);

                for ( int n = 0; n < section.GetCreaseCount(); n++)
                {
                    GarmeZoCreaseBase c1_RoofCrease  = section.GetCrease( n);
                    BatiRoof.Crease creaseProps     = c1_RoofCrease.CreaseDataReference as BatiRoof.Crease;
                    if ( creaseProps != null)
                    {
                        creaseProps.DoubleRoofCreaseReference       = c1_RoofCrease;
                    }
                }
            }

            // Each double-roof crease element takes its reference from its parent crease, which
            // was just set from the new layer.
            foreach ( BaseDoubleRoofCrease baseDoubleCrease in FindChildren( typeof ( BaseDoubleRoofCrease), true))
            {
                BaseRoofCrease parentRoofCrease     = baseDoubleCrease.Parent as BaseRoofCrease;
                if ( parentRoofCrease != null)
                    baseDoubleCrease.CreaseProperties.Data.CreaseReference       = parentRoofCrease.CreaseProperties.Data.DoubleRoofCreaseReference;
            }


            List<GarmeZoLayerDistance> layerDistancesB   = new List<GarmeZoLayerDistance>();
            foreach ( BaseRoofCrease creaseElement in creaseList)
            {
                if ( creaseElement.CreaseProperties.Data.WithDoubleRoof || creaseElement.CreaseProperties.Data.IsVerge)
                {
                    GarmeZoLayerDistance layerDist       = new GarmeZoLayerDistance();
                    layerDist.projectionZero            = true;
                    layerDist.creaseReference           = creaseElement.CreaseProperties.Data.CreaseReference;

                    layerDistancesB.Add( layerDist);
                }
            }
            roofDoubleLayerBottom            = GarmeZoStyle.CreateLayer( this.Roof, layerDistancesB, c1LayerProp);
            
            if ( roofDoubleLayerBottom != null)
            {
                for ( int i = 0; i < roofDoubleLayerBottom.GetSectionCount(); i++)
                {
                    GarmeZoSection section   = roofDoubleLayerBottom.GetSection( i);

                    for ( int n = 0; n < section.GetCreaseCount(); n++)
                    {
                        GarmeZoCreaseBase c1_RoofCrease  = section.GetCrease( n);
                        BatiRoof.Crease creaseProps     = c1_RoofCrease.CreaseDataReference as BatiRoof.Crease;
                        if ( creaseProps != null)
                        {
                            creaseProps.DoubleRoofCreaseReferenceBottom = c1_RoofCrease;
                        }
                    }
                }
            }

            return roofDoubleLayer != null;
        }



        /// <summary>
        /// Recomputes the roof from its sections. Materials, layers and solids are reset, section
        /// parents are set, and the sections are copied into the roof style, in that order, before
        /// ComputeRoof runs. On success the property buffer is cleared and the double-roof layers
        /// are built; the other layers follow only when allLayers is set. Returns false when
        /// ComputeRoof fails or anything throws.
        /// </summary>
        public override bool RebuildSurfaces( bool allLayers)
        {
            try
            {
                base.InitMaterials();

            	this.InitRoofLayers();

                base.InitRoofSolids();

                this.RoofsectionsSetParent();
                CopyValuesTo( this.Roof);

                if ( base.ComputeRoof())
                {
                    ShapeProps.ClearBuffer();
                    CreateDoubleRoofLayers();

                    if ( allLayers)
                        return base.ComputeLayers();
                    else
                        return true;

                }
                else
                    return false;
                
            }

            catch ( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

        public override void RemoveChildElement(IAECElement childElement, bool undoRedo)
        {
            base.RemoveChildElement( childElement, undoRedo);
        }


        /// <summary>
        /// Recomputes opposite sections from the computed surfaces. Every link is cleared first;
        /// then, for each crease surface, the edge returned by FindEdge(2) is checked for a
        /// neighbouring surface, and that neighbour's crease's parent section becomes the opposite.
        /// If several surfaces of a section find neighbours, the last one wins.
        /// </summary>
        protected override void SetOppositeSections()
        {        
            BaseObjectCollList sections = this.FindChildren( typeof( BaseRoofSection), false);

            foreach ( BaseRoofSection section in sections)
                section.SectionProperties.Data.OppositeSection  = null;

            foreach ( BaseRoofSection section in sections)
            {
                BatiRoof.Section props      = section.SectionProperties.Data;
                foreach ( BaseRoofCrease creaseElement in section.FindChildren( typeof( BaseRoofCrease), false))
                {
                    foreach ( Poly3 surfacePolygon in creaseElement.CreaseProperties.Data.GetSurfaces())
                    {
                        GarmeZoSurface c1Surface     = surfacePolygon as GarmeZoSurface;
                        if ( c1Surface == null)
                            continue;

                        GarmeZoEdge oppoEdge     = c1Surface.FindEdge( 2);
                        if ( oppoEdge != null && oppoEdge.Info.NeighbourSurface != null)
                        {
                            GarmeZoCreaseBase crease1    = oppoEdge.Info.NeighbourSurface.Crease;
                            if ( crease1 != null)
                            {
                                RoofCrease roofCrease1  = crease1.CreaseDataReference as RoofCrease;
                                if ( roofCrease1 != null)
                                {
                                    props.OppositeSection   = roofCrease1.ParentSection;
                                }
                            }
                        }
                    }
                }
            }
        }



        /// <summary>
        /// Does nothing here; ConstructSolidGeometryEx calls base.CreateSolids directly, and only
        /// when both claddings exist.
        /// </summary>
        protected override bool CreateSolids()
        {
            return true;
        }



        /// <summary>
        /// Places each direct window child on its crease, but only if that crease is still part of
        /// this roof by GUID; windows whose crease is gone are left unplaced. OnParentChanged runs
        /// first for each window, and nothing happens when the roof has no windows.
        /// </summary>
        private void                    PlaceRoofWindows()
        {
            try
            {
                BaseObjectCollList windows              = base.FindChildren( typeof( Brivelin.CyAEC.Elements.BaseRoofWindow), false);
                if ( windows.Count < 1)
                    return;

                BaseObjectCollList creases              = this.FindChildren( typeof( BaseRoofCrease), true);

                ShapeProps.ClearBuffer();

                foreach ( BaseRoofWindow windowElement in windows)
                {
                    windowElement.OnParentChanged();

                    BatiRoof.Crease parentCrease        = windowElement.ParentRoofCrease as BatiRoof.Crease;
                    if ( parentCrease != null)
                    {
						if ( creases.GetByKey( parentCrease.BaseObjectReference) is BaseRoofCrease)
                            parentCrease.PlaceWindow( windowElement);
                    }
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }
 
   
        /// <summary>
        /// Cuts a hole for the chimney into every non-verge surface whose XY projection overlaps
        /// the chimney's top outline according to IsAnyPointInside. Each hole is also recorded in
        /// the section's tempChimneyList, which ConstructSolidGeometryEx clears before each run.
        /// </summary>
        private void            CutChimneyHoles( BaseObjectCollList surfaces, BaseChimney chim)           
        {
            try
            {
                Poly2 c_Outline                         = BaseRoofSurface.GetPolyTopProjektion( chim);
                foreach ( BaseRoofSurface roofSurface in surfaces)
                {
                    if ( roofSurface.ParentCreaseElement.CreaseProperties.Data.IsVerge)
                        continue;

                    if ( new Poly2( roofSurface.RoofSurface as Poly3).IsAnyPointInside( c_Outline))
                    {
                        GarmeZoSurface c1Surface     = roofSurface.createChimneyHole( c_Outline, chim);
                        if ( c1Surface != null)
                        {
                            roofSurface.RoofSurface.AddHole( c1Surface);

                            roofSurface.ParentSectionElement.tempChimneyList.Add( c1Surface as Poly3);
                        }
                    }
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }
    
    
        /// <summary>
        /// Cuts holes for every collected chimney; a null or empty chimney list leaves the surfaces
        /// untouched.
        /// </summary>
        private void            CutChimneyHoles( BaseObjectCollList surfaces)             
        {
            try
            {
                if ( chimneyList == null)
                    return;
                else if ( chimneyList.Count < 1)
                    return;

                foreach ( BaseChimney chim in chimneyList)
                {
                    this.CutChimneyHoles( surfaces, chim);
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Treats chimneys whose origins lie within 0.1 of each other in XY as the same one, since
        /// the squared distance is compared with 0.01. Origins (5, 5) and (5.05, 5.05) give 0.005,
        /// so the second chimney is not added.
        /// </summary>
        static private void AddChimneyIfNew( BaseChimney newChim, BaseObjectCollList chimList)      
        {
            Vector3 newOrg      = newChim.Transformation.Matrix.Origin;
            Vector2 org         = new Vector2( newOrg.x, newOrg.y);

            foreach ( BaseChimney out1 in chimList)
            {
                Vector3 exOrg         = out1.Transformation.Matrix.Origin;

                double xxx              = ( org.x - exOrg.x);
                double yyy              = ( org.y - exOrg.y);

                if ( Util.Abs( ( xxx * xxx) + ( yyy * yyy)) < 0.01)
                {
                    return;
                }
            }

            int ureew       = chimList.Add( newChim);
        }

        /// <summary>
        /// Gathers chimneys from every foil of every story in the current building, not only this
        /// roof's story, replacing the caller's list with a new one. On an exception the list keeps
        /// whatever was collected up to that point.
        /// </summary>
        internal    void            CollectChimneys( ref BaseObjectCollList outlines)        
        {
            try
            {
                outlines                            = new BaseObjectCollList();

                foreach ( BStory baseStory in AECManager.GetEnvironment( this.Document).CurrentBuilding.Stories)
                {
                    foreach ( BFoil baseFoil in baseStory.Foils.BaseObjectList)
                    {
                        foreach ( BaseObject baseObject in baseFoil.BaseObjectList)
                        {
                            if ( baseObject is BaseChimney)
                            {
                                AddChimneyIfNew( baseObject as BaseChimney, outlines);
                            }
                        }
                    }
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Refreshes chimneyList; TransformRoof, ConstructSolidGeometryEx and
        /// OnReconstructSolidGeometry call this, so holes follow the chimneys' current positions.
        /// </summary>
        private void            UpdateChimneyList()          
        {
            CollectChimneys( ref chimneyList);
        }


        /// <summary>
        /// Inserts tie pieces and trimmer joists only when GetAECBeamTiePieceCollByConditon finds
        /// tie-piece elements for this roof and TiePiecesCreateAxisArray succeeds.
        /// </summary>
        private void     InsertTiePieces( RoofStaticalStructure stat)                
        {
            BaseObjectCollList attacheList     = RoofStaticalStructure.GetAECBeamTiePieceCollByConditon( this, null);

            if ( attacheList.Count > 0)
            {
                RayXYZArray axisList;
                RayXYZArray trimmerList;
                if ( stat.TiePiecesCreateAxisArray( out axisList, out trimmerList))           
                {
                    BaseObjectCollList tiePieceList    = stat.TiePiecesInsertIntoRoof( axisList, attacheList, false);
                    stat.TiePiecesInsertTrimmerJoists( trimmerList);
                }
            }
        }

        /// <summary>
        /// Builds solids for every section and its direct dormers, then, when a statical structure
        /// is given, calculates every crease and each crease's double-roof crease.
        /// </summary>
        private void     ConstructSectionSolids( BaseObjectCollList sections, RoofStaticalStructure stat)
        {
            foreach ( BaseRoofSection section in sections)
            {
                section.ConstructSolidGeometry();

                foreach ( BaseDormerShape dormer in section.FindChildren( typeof( BaseDormerShape), false))
                    dormer.ConstructSolidGeometry();
            }

            if ( stat != null)
            {
                foreach ( BaseRoofCrease crease in this.FindChildren( typeof( BaseRoofCrease), true))
                {
                    stat.CalculateCrease( crease);

                    BaseDoubleRoofCrease doubleCrease   = crease.DoubleRoofCrease;
                    if ( doubleCrease != null)
                        stat.CalculateCrease( doubleCrease);
                }
            }
        }

        /// <summary>
        /// Removes holes from all surfaces, so holes from an earlier pass do not pile up before
        /// windows and chimneys cut them again.
        /// </summary>
        private void     ResetSurfaces( BaseObjectCollList surfaces)
        {
            foreach ( BaseRoofSurface surface in surfaces)
                surface.removeHoles();
        }

        /// <summary>
        /// Gives automatically managed timber members the roof material that matches their type:
        /// angle valley, rafter, tie piece, trimmer and valley board get material 7, purlins get 0,
        /// 4 or 8 depending on one attribute value, and other types are left alone. Members flagged
        /// as manual for material are skipped, and the material is copied only when its name
        /// differs from the current one.
        /// </summary>
        private void     UpdateBeamMaterial( AECNcNodeElement ncNode)
        {
            try
            {
                if ( ncNode == null)
                    return;

                if ( ncNode.IsManuel( ComponentManuelFlags.material))
                    return;

                int materialIndex           = -1;
                switch ( ncNode.BeamDrawingType)
                {
                    case eBeamDrawingType.eBeamAngleValley:
                    case eBeamDrawingType.eBeamRafter:
                    case eBeamDrawingType.eBeamTiePiece:
                    case eBeamDrawingType.eBeamTrimmerJoint:
                    case eBeamDrawingType.eBeamValleyBoard:
                        materialIndex       = 7;
                        break;
                    case eBeamDrawingType.eBeamPurlin:
                    {
                        NcAttribute attribute   = ncNode.Bough.Attributes.Find( A.SL.L( 210118));
                        // A purlin without the attribute, or with a value matching none of the
                        // three compared strings, uses material 0.
                        if ( attribute == null)
                        {
                            materialIndex   = 0;
                        }
                        else
                        {
                            string purlinType   = attribute.mVal;
                            if ( purlinType == A.SL.L( 210175))
                                materialIndex   = 0;
                            else if ( purlinType == A.SL.L( 210150))
                                materialIndex   = 4;
                            else if ( purlinType == A.SL.L( 210194))
                                materialIndex   = 8;
                            else
                                materialIndex   = 0;
                        }
                        break;
                    }
                }

                if ( materialIndex < 0)
                    return;

                AECMaterial material        = ( RoofProps as AECProperties).Materials[ materialIndex] as AECMaterial;
                if ( material != null)
                {
                    if ( material.Name != ncNode.Material.Name)
                        ncNode.CopyMaterialFrom( material);
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Uses the plate's MatrialID directly as the index into the roof's materials.
        /// </summary>
        private void     UpdateSurfacePlateMaterial( BaseRoofSurfacePlate plate)
        {
            try
            {
                if ( plate == null)
                    return;

                int materialIndex           = ( int) plate.MatrialID;
                AECMaterial material        = ( RoofProps as AECProperties).Materials[ materialIndex] as AECMaterial;
                if ( material != null)
                    plate.CopyMaterialFrom( material);
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Runs both material updates on every descendant; each helper returns at once for objects
        /// of the wrong type, since the as casts give null.
        /// </summary>
        private void     UpdateMaterials()
        {
            foreach ( BaseObject baseObject in this.FindChildren( ( Type) null, true))
            {
                this.UpdateBeamMaterial( baseObject as AECNcNodeElement);
                this.UpdateSurfacePlateMaterial( baseObject as BaseRoofSurfacePlate);
            }
        }

        /// <summary>
        /// Shortcut that always computes timber details.
        /// </summary>
        public void ConstructSolidGeometryEx( bool calcStaticalStructure, bool showProgress)
        {
            ConstructSolidGeometryEx( calcStaticalStructure, true, showProgress);
        }

        /// <summary>
        /// Replaces the global generation-level list with entries 200, 210 and 400, all using the
        /// same None-type element. ConstructSolidGeometryEx clears the list in its finally block,
        /// so the restriction lasts for one solid pass.
        /// </summary>
        public void SetRestrictGenLevelList()
        {
            NcGenLevelElement genLevel      = new NcGenLevelElement( eNcGenLevelType.None);
            NcTree.GenLevelListClear();
            NcTree.GenLevelListAdd( 200, genLevel);
            NcTree.GenLevelListAdd( 210, genLevel);
            NcTree.GenLevelListAdd( 400, genLevel);
        }

        /// <summary>
        /// Builds all solid geometry: every crease's surfaces are regenerated, holes reset, windows
        /// placed and chimney holes cut, then section, dormer and timber solids follow according to
        /// calcStaticalStructure and free timber work. After that come cladding solids, completion
        /// of the statical calculation, surface plates and materials. The generation-level list is
        /// always cleared and the progress dialog closed at the end, even after an error.
        /// </summary>
        public void ConstructSolidGeometryEx( bool calcStaticalStructure, bool calcTimberDetails, bool showProgress)
        {
            try
            {
                if ( !calcTimberDetails)
                    SetRestrictGenLevelList();

                // Story outline contours are captured for this run and exposed through
                // TempOutLineConturs; without a parent story the value stays null.
                tempOutLineConturs                  = null;
                if ( this.ParentStory != null)
                    tempOutLineConturs              = this.ParentStory.GetOutlineContours();

                // The field, not a local, is used here, so other code can reach the running dialog
                // through ProgressDialog; the dialog counts one step per crease.
                progressDialog                      = null;
                int creaseCount                     = 0;
                if ( showProgress)
                {
                    progressDialog                  = new CyGUI.CyProgressDialog();
                    progressDialog.Text             = ResourceHelper.GetString( "IDS_Calculation");
                    progressDialog.OverallText      = ResourceHelper.GetString( "IDS_CalculationRoof");
                    progressDialog.ShowBothBars     = false;
                    progressDialog.Show( CyCore.Application.MDIWindow);
                    creaseCount                     = this.FindChildren( typeof( BaseRoofCrease), true).Count;
                    progressDialog.OverallMaximum   = creaseCount;
                }

                base.ClearSolidGeometry();

                BaseObjectCollList sections         = this.FindChildren( typeof( BaseRoofSection), false);
                foreach ( BaseRoofSection section in sections)
                {
                    foreach ( BaseRoofCrease crease in section.FindChildren( typeof( BaseRoofCrease), true))
                    {
                        // Each crease loses its purlin axes, child surfaces and its section's
                        // chimney holes before its surfaces are regenerated, so nothing from the
                        // previous pass remains.
                        crease.tempPurlinAxisList   = null;
                        crease.ClearChildSurfaces();
                        crease.ParentSectionElement.tempChimneyList.Clear();
                        crease.CreateOrUpdateRoofSurfaces();

                        BaseObjectCollList doubleCreases    = crease.FindChildren( typeof( BaseDoubleRoofCrease), false);
                        // Only the first double-roof crease child of a crease is regenerated.
                        if ( doubleCreases.Count > 0)
                            ( doubleCreases[0] as BaseDoubleRoofCrease).CreateOrUpdateRoofSurfaces();

                        crease.UpdateSurfaceChildren();

                        if ( progressDialog != null)
                            progressDialog.OverallValue++;
                    }
                }

                BaseObjectCollList surfaces         = this.FindChildren( typeof( BaseRoofSurface), true);
                this.ResetSurfaces( surfaces);
                PlaceRoofWindows();
                UpdateChimneyList();
                this.CutChimneyHoles( surfaces);

                base.WithRoofStructure              = false;
                RoofStaticalStructure stat          = new RoofStaticalStructure( this);

                // With free timber work the full calculation runs first, then section solids and
                // tie pieces; otherwise only section solids are built and the roof is marked as
                // having its roof structure. Without the statical pass only dormer solids are
                // rebuilt.
                if ( calcStaticalStructure)
                {
                    if ( ShapeProps.IsFreeTimberWork)
                    {
                        stat.CalculateAll( progressDialog);
                        if ( progressDialog != null)
                        {
                            progressDialog.OverallMaximum   = creaseCount;
                            progressDialog.OverallText      = ResourceHelper.GetString( A.SL.L( 196953));
                        }
                        this.ConstructSectionSolids( sections, stat);
                        this.InsertTiePieces( stat);
                    }
                    else
                    {
                        if ( progressDialog != null)
                        {
                            progressDialog.OverallMaximum   = creaseCount;
                            progressDialog.OverallText      = ResourceHelper.GetString( A.SL.L( 196953));
                        }
                        this.ConstructSectionSolids( sections, stat);
                        base.WithRoofStructure      = true;
                    }
                }
                else
                {
                    if ( !ShapeProps.IsFreeTimberWork)
                        base.WithRoofStructure      = true;

                    foreach ( BaseDormerShape dormer in this.FindChildren( typeof( BaseDormerShape), true))
                        dormer.ConstructSolidGeometry();
                }

                if ( this.RoofCladdingTop != null && this.RoofCladdingBottom != null)
                {
                    bool created                    = base.CreateSolids();
                }

                if ( calcStaticalStructure && ShapeProps.IsFreeTimberWork)
                {
                    stat.FinishCalculation();
                    if ( calcTimberDetails)
                        AECEvents.FireOnInsertBaseObject( this, new AECEventArgs( stat, eAECEventArgsDescription.eRoofStyleCncJointsAutomatic));
                }

                BaseObjectCollList roofSurfaces     = this.FindChildren( typeof( BaseRoofSurface), true);
                BaseObjectCollList livingSurfaces   = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel( this, typeof( BaseRoofLivingSurface), true);
                BaseObjectCollList outerSurfaces    = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel( this, typeof( BaseRoofOuterSurface), true);
                BaseObjectCollList oldPlates        = new BaseObjectCollList( livingSurfaces);
                oldPlates.AddRange( outerSurfaces);

                // UpdateSurfacePlates receives the list of existing non-manual plates; whatever
                // plates are still in that list afterwards are removed below. When the surface
                // option is None, no plates are updated, so every such plate is removed.
                if ( ( ShapeProps as RoofStyleBaseProperties).SurfacesOptions != eVisibleSurfaceOptions.None)
                {
                    foreach ( BaseRoofSurface roofSurface in roofSurfaces)
                        BaseRoofSurfacePlate.UpdateSurfacePlates( roofSurface, oldPlates);
                }

                foreach ( AECElement plate in oldPlates)
                {
                    AECElement parent               = plate.Parent as AECElement;
                    if ( parent != null)
                        parent.RemoveChildElement( plate, false);
                }

                // Materials are assigned last, after plates and timber members have been created
                // or changed in this pass.
                UpdateMaterials();
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
            finally
            {
                NcTree.GenLevelListClear();
                if ( progressDialog != null)
                {
                    progressDialog.Close();
                    progressDialog  = null;
                }
            }
        }

        /// <summary>
        /// Default solid rebuild: statical structure and timber details are computed, and no
        /// progress dialog is shown.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            ConstructSolidGeometryEx( true, false);
        }

        /// <summary>
        /// Computes tie-piece axes for one section through a fresh statical structure; the trimmer
        /// list and the success flag are not returned.
        /// </summary>
        public RayXYZArray TiePiecesCreateAxisArray( BaseRoofSection roofSection)
        {
            RoofStaticalStructure stat      = new RoofStaticalStructure( this);
            RayXYZArray axisList;
            RayXYZArray trimmerList;
            bool created                    = stat.TiePiecesCreateAxisArray( roofSection, out axisList, out trimmerList);
            return axisList;
        }

        public BaseObjectCollList TiePiecesInsertIntoRoof( RayXYZArray axisList)
        {
            return TiePiecesInsertIntoRoof( ( BaseRoofSection) null, axisList);
        }

        /// <summary>
        /// Inserts tie pieces along the given axes; a null section is forwarded as such to the
        /// statical structure, as the single-argument overload does.
        /// </summary>
        public BaseObjectCollList TiePiecesInsertIntoRoof( BaseRoofSection rSection, RayXYZArray axisList)
        {
            RoofStaticalStructure stat      = new RoofStaticalStructure( this);
            return stat.TiePiecesInsertIntoRoof( rSection, axisList);
        }

        /// <summary>
        /// Always reports false; the real rebuilding goes through RebuildSurfaces and
        /// ConstructSolidGeometryEx.
        /// </summary>
        public override bool Rebuild()
        {
            return false;
        }

        /// <summary>
        /// Rebuilds each section's RoofCreases list from its crease children, in child order, and
        /// points each crease at its section data. A section without crease children receives one
        /// new default crease data object, so no section ends up with an empty list. Dormer shapes
        /// under each section set their own parents recursively.
        /// </summary>
        internal static void SetSectionParents( AECRoofElement roofElem)
        {
            foreach ( BaseRoofSection section in roofElem.FindChildren( typeof( BaseRoofSection), false))
            {
                BatiRoof.Section sectionProps   = section.SectionProperties.Data;
                sectionProps.RoofCreases.Clear();

                foreach ( BaseRoofCrease crease in section.FindChildren( typeof( BaseRoofCrease), false))
                {
                    crease.CreaseProperties.Data.ParentSection  = sectionProps;
                    sectionProps.RoofCreases.Add( crease.CreaseProperties.Data);
                }

                if ( sectionProps.RoofCreases.Count < 1)
                {
                    int index                   = sectionProps.RoofCreases.Add( new BatiRoof.Crease( sectionProps));
                }

                sectionProps.ParentObject       = roofElem;
                sectionProps.SetParents();

                foreach ( BaseDormerShape dormer in section.FindChildren( typeof( BaseDormerShape), false))
                    dormer.RoofsectionsSetParent();
            }
        }
        
        /// <summary>
        /// The property buffer is cleared before parents are reset, so no buffered data built on
        /// the old links remains.
        /// </summary>
        public override void RoofsectionsSetParent()
        {
            try
            {
                RoofShapeProperties props       = base.RoofProps as RoofShapeProperties;
                if ( props != null)
                {
                    props.ClearBuffer();
                }
                BaseRoofShape.SetSectionParents( this);
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
            }
        }
    
    
        /// <summary>
        /// Creates a new roof from properties. When the properties belong to a roof with a document
        /// and no visualization materials are requested, the new roof copies that roof's sections
        /// without computing them, applies the properties' section data to them by index, and then
        /// clears its own RoofSections list. If that parent roof is missing, null is returned. In
        /// all other cases a plain roof is built around the properties.
        /// </summary>
        public override AECRoofElement NewRoof( RoofStyleBaseProperties props, bool createVisuMats)
        {
            BaseRoofShape newRoof       = null;

            if ( props != null && !createVisuMats)
            {
                BaseRoofShape parentRoof    = props.Parent as BaseRoofShape;

                if ( parentRoof != null && parentRoof.Document != null)
                {
                    newRoof                     = new BaseRoofShape( props.Clone() as RoofShapeProperties, createVisuMats);
                    newRoof.Document            = parentRoof.Document;

                    bool boo4                   = newRoof.ReplaceRoof( parentRoof, false);

                    // Update the RoofSections
                    BaseObjectCollList children     = newRoof.FindChildren( typeof ( BaseRoofSection), false);
                    for ( int i = 0; i < children.Count; i++)
                    {
                        // The i-th section takes the i-th section data, so props.RoofSections must
                        // hold at least as many entries as the copied roof has sections.
                        bool boo5      = ( children[i] as BaseRoofSection).ChangeSectionShapeStructure( props.RoofSections[i] as BatiRoof.Section);
                    }

                    newRoof.RoofProps.RoofSections.Clear();
                }
            }
            else
            {
                newRoof      = new BaseRoofShape( props as RoofShapeProperties, createVisuMats);
            }

            return newRoof;
        }


        /// <summary>
        /// Reports whether any collected chimney overlaps a non-verge surface of this roof. Both
        /// out lists are always created; chimList receives every collected chimney, not only
        /// overlapping ones, and solidsToClipp is replaced by the base's temporary clip solids on
        /// the first overlap when that list exists. Chimneys are collected again when none were
        /// collected yet or when newAssign is set.
        /// </summary>
        public override bool GetAssignedChimneys( bool newAssign, out System.Collections.Generic.List< BaseChimney> chimList, out SolidCollList solidsToClipp)
        {      
            chimList                            = new System.Collections.Generic.List< BaseChimney>();
            solidsToClipp                       = new SolidCollList();

            try
            {
                if ( chimneyList == null || newAssign)
                    CollectChimneys( ref chimneyList);

                if ( chimneyList == null)
                    return false;
                else if ( chimneyList.Count < 1)
                    return false;
                foreach ( BaseChimney baseChimney in chimneyList)
                    chimList.Add( baseChimney);

                BaseObjectCollList surfaces         = FindChildren( typeof( BaseRoofSurface), true);

                foreach ( BaseChimney chim in chimneyList)
                {
                    Poly2 c_Outline                     = BaseRoofSurface.GetPolyTopProjektion( chim);
                    foreach ( BaseRoofSurface roofSurface in surfaces)
                    {
                        if ( roofSurface.ParentCreaseElement.CreaseProperties.Data.IsVerge)
                            continue;

                        if ( new Poly2( roofSurface.RoofSurface as Poly3).IsAnyPointInside( c_Outline))
                        {
                            if ( base.TempChimneyClippSolidList != null)
                                solidsToClipp                = base.TempChimneyClippSolidList;
                            return true;
                        }
                    }
                }
                return false;
            }
            catch( System.Exception e)
            {
                Logging.Log( this, e.StackTrace, LoggingType.Fatal);
                return false;
            }
        }

 
        protected  override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)                 
        {
    		base.OnBaseObjectNotification( eventArgs);
        }

        /// <summary>
        /// Collects the direct dormer children of the roof whose parent section equals the given
        /// section.
        /// </summary>
        private BaseObjectCollList FindAssignedDormers( BaseRoof roof, RoofSection sec)                            
        {
            BaseObjectCollList   assignedDormerList      = new BaseObjectCollList();        // All assigned Dormer BaseRoofSections

            foreach ( BaseDormer dormer in roof.FindChildren( typeof( BaseDormer), false))
            {
                if ( dormer.ParentSection.Equals( sec))               
                {
                    int   degfdgt                    = assignedDormerList.Add( dormer);
                }
            }
            return assignedDormerList;
        }     

        /// <summary>
        /// Converts an old dormer into a dormer shape under the given section. The new shape's
        /// properties list starts with new shape properties built from the dormer's, followed by
        /// the dormer's other properties; its sections come from the shape property templates.
        /// Clones of the dormer's direct walls are added and wall layouts assigned to those clones.
        /// Returns null on failure.
        /// </summary>
        private BaseDormerShape CreateDormerShape( BaseDormer dormer, BatiRoof.Section parentSection)             
        {
            try
            {
                DormerBaseProperties    dormerProps          = dormer.DormerProperties;
                DormerShapeProperties    shapProps          = new DormerShapeProperties( dormerProps, false);

                BasePropertiesCollList addedProps       = new BasePropertiesCollList();
                addedProps.Add( shapProps as BaseProperties);

                foreach ( AECProperties aecProp in dormer.Properties)               
                {
                    if ( !dormer.DormerProperties.Equals( aecProp))
                    {
                        int ID            = addedProps.Add( aecProp);
                    }
                }
                BaseDormerShape dormerTemp      = new BaseDormerShape( dormer.Document, dormerProps.Typ, parentSection, dormerProps.LocalPosition, false, addedProps);
                dormerTemp.CreateSectionsFromTemplate( shapProps.RoofSections);
                dormerTemp.Document             = dormer.Document;

                BaseObjectCollList dormerChildren   = dormer.FindChildren( typeof ( BaseWall), false);
                
                foreach ( BaseWall aecWall in dormerChildren)               
                {
                    aecWall.Document        = dormer.Document;
                    int iddee               = dormerTemp.AddChildElement( aecWall.Clone() as BaseWall, false);
                }

                dormerChildren              = dormerTemp.FindChildren( typeof ( BaseWall), false);
                dormerTemp.AssignWallLayouts( dormerChildren);

                return dormerTemp;
            }
            catch( Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Signals that geometry construction is about to begin; the event carries no data.
        /// </summary>
        public void FireBeforeConstructGeometrie()
        {
            try
            {
                AECEvents.FireOnInsertBaseObject( this, new AECEventArgs( null, eAECEventArgsDescription.eBeforeConstructGeometrie));
            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Converts a roof into the section-based structure. A plain roof gets new properties from
        /// the registered defaults, or fresh ones with default materials, copies its rafter sizes,
        /// crease, materials and texture transforms, and has sections, dormer shapes and windows
        /// rebuilt from it. An existing shape roof with free timber work gives null; otherwise it
        /// is only rebuilt. The original solids are gathered first so that free timber work can
        /// align the new timber with existing member positions. Returns null if the surfaces cannot
        /// be computed or on any error.
        /// </summary>
        public static BaseRoofShape ConvertIntoShapeStructure( BaseRoof srcRoof, bool convertRafters)
        {
            try
            {
                SolidCollList       solids          = new SolidCollList();

                BaseRoofShape   roofShape       = srcRoof as BaseRoofShape;
                if ( roofShape == null)
                {
                    #region --- Create RoofShapeStructure with BaseRoofSections ---

                    RoofShapeProperties shapProps   = ( RoofShapeProperties) CyCore.Application.BaseProps.FindBaseProperties( typeof( BaseRoofShape), 0);
                    if ( shapProps == null)
                    {
                        shapProps   = new RoofShapeProperties();
                        shapProps.CreateDefaultMaterials();
                    }
                    RoofShapeProperties newProps    = shapProps.Clone() as RoofShapeProperties;

                    newProps.SizeHipValleyRafter.CopyValuesFrom( srcRoof.RoofProps.SizeHipValleyRafter);
                    newProps.SizeValleyBoard.CopyValuesFrom( srcRoof.RoofProps.SizeValleyBoard);
                    newProps.DefaultCrease.CopyValuesFrom( srcRoof.RoofProps.DefaultCrease);
                    newProps.Materials.CopyValuesFrom( ( srcRoof.RoofProps as AECProperties).Materials);
                    newProps.TextureTransformList.CopyValuesFrom( ( srcRoof.RoofProps as AECProperties).TextureTransformList);


                    roofShape       = new BaseRoofShape( srcRoof.Document, srcRoof.ParentStory, newProps);
                    roofShape.Document  = srcRoof.Document;

                    solids.AddRange( ( srcRoof as BConstructionalElement).Solids);

                    foreach ( RoofSection sec in srcRoof.RoofProps.RoofSections)
                    {
                        BaseRoofSection roofSection     = new BaseRoofSection( srcRoof.Document, sec, newProps);
                        int fdhfdfh     = roofShape.AddChildElement( roofSection, false);
                        // The section's own data is applied back to it, bringing its shape
                        // structure in line with the converted section data.
                        bool boo1       = roofSection.ChangeSectionShapeStructure( roofSection.SectionProperties.Data);

                        foreach ( BaseDormer dormerElement in roofShape.FindAssignedDormers( srcRoof, sec))
                        {
                            BaseDormerShape dormerShape     = roofShape.CreateDormerShape( dormerElement, roofSection.SectionProperties.Data);
                            if ( dormerShape != null)
                            {
                                solids.AddRange( ( dormerElement as BConstructionalElement).Solids);
                                int fghfghg     = roofSection.AddChildElement( dormerShape, false);
                            }
                        }
                    }
    
                    if ( !roofShape.RebuildSurfaces( true))
                        return null;

                    BaseObjectCollList windows      = srcRoof.FindChildren( typeof ( Brivelin.CyAEC.Elements.BaseRoofWindow), false);
                    if ( windows.Count > 0)
                    {
                        foreach ( BaseRoofWindow child in windows)
                        {
                            // Windows move over through AddChildElement, so its crease and
                            // duplicate checks apply and refused windows are not converted.
                            int id      = roofShape.AddChildElement( child, false);
                        }
                    }
                    #endregion
                }
                else
                {
                    if ( roofShape.ShapeProps.IsFreeTimberWork)
                        return null;

                    solids.AddRange( ( srcRoof as BConstructionalElement).Solids);
                    
                }

                    roofShape.FireBeforeConstructGeometrie();

                    
                    if ( roofShape.ShapeProps.IsFreeTimberWork)
                    {
                        roofShape.ConstructSolidGeometryEx( true, true);
                        RoofStaticalStructure    roofStat    = new RoofStaticalStructure( roofShape);

                        Vector3 dir = new Vector3( 1, 0, 0);
                        RayXYZArray   xx = new RayXYZArray();
                        // Rays are built from solids whose mNcRef.Typ equals 10006, starting at
                        // the solid's origin and pointing along its local X direction;
                        // FixToExistJoints uses them to align the new creases.
                        foreach ( Solid iiter in solids)
                        {
                            SolidObj localSolid     = iiter.Tag as SolidObj;
                            if ( localSolid != null)
                            {
                                if ( localSolid.mNcRef != null && localSolid.mMatrix != null)
                                {
                                    if ( localSolid.mNcRef.Typ == 10006)
                                        xx.Add( new RayXYZ( false, localSolid.mMatrix.Origin, localSolid.mMatrix.MultNormalNotNormalize( dir)));
                                }
                            }
                        }

                        if ( convertRafters)
                        {
                            roofStat.GenerateAngleAndValley();
                            roofStat.CalculateAll( null);
                            foreach ( BaseRoofCrease baseCrease in roofShape.FindChildren( typeof ( BaseRoofCrease), true))
                            {
                                bool boo  = roofStat.FixToExistJoints( baseCrease, xx);
                            }
                            
                            RayXYZArray      axisList;
                            RayXYZArray      trimmerList;
                            if ( roofStat.TiePiecesCreateAxisArray( out axisList, out trimmerList))           
                            {
                                BaseObjectCollList tiePieceList    = roofStat.TiePiecesInsertIntoRoof( axisList);
                                roofStat.TiePiecesInsertTrimmerJoists( trimmerList);
                            }
                        }
                    }
                    else
                    {
                        roofShape.ConstructSolidGeometryEx( true, true);
                    }

                return roofShape;
            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Lists objects on the foil that have no roof shape above them: every roof partial
        /// element, plus objects whose exact type is one of the listed timber and dormer types.
        /// Exact type comparison means subclasses of those types are not matched, and timber nodes
        /// flagged as copied are kept off the list. Returns an empty list on error.
        /// </summary>
        public static BaseObjectCollList FindParentlessElements( BFoil foil)
        {
            try
            {
                Type[] innerType                = { typeof( BeamAngleValley), typeof( BeamPurlin), typeof( BeamRafter), typeof( BeamDoubleRafter),
                                                    typeof( BeamValleyBoard), typeof( BeamTrimmerJoint), typeof( BeamTiePiece),
                                                    typeof( BaseDormerShape)};

                BaseObjectCollList objectList   = new BaseObjectCollList();
                foreach ( BaseObject iter in foil.BaseObjectList)
                {
                    if ( iter is AECRoofPartialElement)
                    {
                        if ( ( iter as AECRoofPartialElement).FindParent( typeof( BaseRoofShape)) == null)
                        {
                            objectList.Add( iter);
                        }
                    }

                    foreach ( Type type in innerType)
                    {
                        if ( iter.GetType() == type)
                        {
                            AECElement elem      = iter as AECElement;
                            if ( elem != null)
                            {
                                if ( elem.FindParent( typeof( BaseRoofShape)) == null)
                                {
                                    AECNcNodeElement ncNode      = elem as AECNcNodeElement;
                                    if ( ncNode != null)
                                    {
                                        if ( ncNode.IsManuel( ComponentManuelFlags.copied))
                                            continue;
                                    }

                                    int rudfd        = objectList.Add( iter);
                                }
                            }
                        }
                    }
                }
                
                return objectList;
            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
                return new BaseObjectCollList();
            }
        }

        /// <summary>
        /// Removes all such orphaned elements after one information message, with view managers
        /// disabled during the removal. Each removal has its own try block, so a failing element is
        /// logged and the others are still removed.
        /// </summary>
        public static void RemoveParentlessElementsFromFoil( Document doc, BFoil foil)                      
        {
            try
            {
                BaseObjectCollList elements     = BaseRoofShape.FindParentlessElements( foil);
                if ( elements.Count > 0)
                {
                    MessageBox.Show( ResourceHelper.GetString( "IDS_ConvertInStatus_Info"), null, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                    bool disableBool            = doc.DisableAllViewMans( ViewManEnableToggleFlags.None);

                    foreach ( BaseObject baseObject in elements)
                    {
                        try
                        {
                            AECElement elem     = baseObject as AECElement;
                            if ( elem != null)
                                elem.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs);
                        }
                        catch( System.Exception e2)
                        {
                            Logging.Log( null, e2.StackTrace, LoggingType.Debug);
                        }
                    }

                    if ( disableBool)
                        doc.EnableAllViewMans( true);
                }

            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
            }
        }

        /// <summary>
        /// Plain roofs waiting to be converted when the current document finishes loading; null
        /// whenever no conversion handler is subscribed.
        /// </summary>
        private static List<BaseRoof> roofsToConvert;

        /// <summary>
        /// Queues a roof for conversion, but only when its exact type is BaseRoof, so derived
        /// types, including BaseRoofShape, are ignored. The first queued roof creates the list and
        /// subscribes ConvertRoofs, so the handler is attached once per batch.
        /// </summary>
        public static void Add_DocumentLoaded_ToConvert( object sender)
        {
            try
            {
                if ( sender.GetType() ==  typeof ( BaseRoof))
                {
                    if ( roofsToConvert == null)
                    {
                        roofsToConvert       = new List<BaseRoof>();
                        CyCore.Application.DocManager.DocumentLoaded              += new DocumentEventHandler( ConvertRoofs);
                    }
                    roofsToConvert.Add( sender as BaseRoof);
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
            }
        }



        /// <summary>
        /// Converts each queued roof and swaps it in the document on the roof's own foil; a roof
        /// whose conversion returns null stays as it is. The queue is then dropped and the handler
        /// detached; removing a new delegate for the same static method detaches the earlier one,
        /// so the next queued roof starts a fresh batch.
        /// </summary>
        private static void ConvertRoofs( DocumentEventArgs eventArgs)
        {
            bool cooling        = false;
            try
            {
                cooling         = eventArgs.Document.DisableAllViewMans( ViewManEnableToggleFlags.None);

                if ( BaseRoofShape.roofsToConvert != null)
                {
                    foreach ( BaseRoof roof in BaseRoofShape.roofsToConvert)
                    {
                        BaseRoofShape newRoof   = BaseRoofShape.ConvertIntoShapeStructure( roof, true);
                        if ( newRoof != null)
                        {
                            BFoil foil              = roof.Foil;
                            newRoof.Document.Remove( roof);
                            newRoof.Document.Insert( newRoof, foil);
                        }
                    }
                    BaseRoofShape.roofsToConvert     = null;
                    CyCore.Application.DocManager.DocumentLoaded              -= new DocumentEventHandler( ConvertRoofs);
                }
            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
            }
            finally
            {
                if ( cooling)
                    eventArgs.Document.EnableAllViewMans( true);
            }
        }

        /// <summary>
        /// Removes this roof from the just-loaded document; OnReconstructSolidGeometry subscribes
        /// it for roofs with fewer than three sections. The handler detaches itself in finally, so
        /// it runs at most once even if removal fails.
        /// </summary>
        private void RoofShapeRecreate( DocumentEventArgs eventArgs)
        {
            bool cooling        = false;
            try
            {
                cooling         = eventArgs.Document.DisableAllViewMans( ViewManEnableToggleFlags.None);

                eventArgs.Document.Remove( this);
            }
            catch( System.Exception e)
            {
                Logging.Log( null, e.StackTrace, LoggingType.Fatal);
            }
            finally
            {
                CyCore.Application.DocManager.DocumentLoaded               -= new DocumentEventHandler( RoofShapeRecreate);
                if ( cooling)
                {
                    eventArgs.Document.EnableAllViewMans( true);
                }
            }
        }
        #endregion
        
        /// <summary>
        /// The dialog of a running ConstructSolidGeometryEx, or null otherwise; RebuildTree and
        /// ReplaceRoofInDocument use local variables of the same name, which do not touch this
        /// field.
        /// </summary>
        internal CyGUI.CyProgressDialog ProgressDialog
        {
            get
            {
                return progressDialog;
            }
        }
        
        /// <summary>
        /// First RoofStyleBaseProperties in objectProps, or null when there is none; the roof keeps
        /// no separate field for it.
        /// </summary>
        public override RoofStyleBaseProperties RoofProps
        {               
            get
            {
                foreach ( BaseProperties property in base.objectProps)
                {
                    if ( property is RoofStyleBaseProperties)
                    {
                        return property as RoofStyleBaseProperties;
                    }
                }
                return null;
            }
        }

#region --- Properties ---
        /// <summary>
        /// Null when the first roof-style properties object is not a RoofShapeProperties, so
        /// callers that use it without checking throw in that case.
        /// </summary>
        public RoofShapeProperties ShapeProps
        {
            get
            {
                return this.RoofProps as RoofShapeProperties;
            }
        }
#endregion

        #region   --- overrides ---

        private Brivelin.CyGUI.CyProgressDialog progressDialog;

        #endregion

        /// <summary>
        /// Outline contours captured at the start of the last solid pass; they are not reset when
        /// the pass ends.
        /// </summary>
        internal Poly2List                          TempOutLineConturs
        {
            get
            {
                return this.tempOutLineConturs;
            }
        }
        
        private Poly2List                           tempOutLineConturs;

        /// <summary>
        /// Chimneys from the whole building as of the last CollectChimneys call; null before the
        /// first collection.
        /// </summary>
        internal Brivelin.CyCore.Collections.BaseObjectCollList chimneyList;
        internal GarmeZoStyle                        roofInternalCladding;


        /// <summary>
        /// Bottom double-roof layer built by CreateDoubleRoofLayers; it stays null when no crease
        /// has a double roof.
        /// </summary>
        protected GarmeZoStyle                       roofDoubleLayerBottom;
        public GarmeZoStyle                          RoofDoubleLayerBottom
        {
            get
            {
                return roofDoubleLayerBottom;
            }
        }
    }
	#endregion

}
