/*
 * Places a series of beams over a roof surface through a multi-click sequence counted by
 * clickStep. TransferPoint advances the steps in order: set the reference plane, snap a reference
 * edge, take the start P1, take the end P2 and, when needed, take a side pick P3. Between clicks,
 * ModifyCursorOnReplace previews by calling PlaceRunningBeams. That method maps the points into a
 * frame whose x axis runs along the edge, fills the divider in mClonedDivideProps and rebuilds
 * AxisList, mLocalMat and mGarmeZoSurfaceList. InsertBeams reads that shared state, shows a
 * BaseBeamArea dialog and inserts the result, and ResetTool then clears the state for the next
 * placement.
 */
using System;
using System.Windows;
using System.Windows.Forms;

using Brivelin.CyCore;
using Application = Brivelin.CyCore.Application;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.AECPlus.Tools;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.BatiRoof;

using Brivelin.PrilaZo;
using A;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    public class ToolDivideBase : ToolBeamBase
    {
        #region variables
        #region protected
        /// <summary>
        /// Receives only the fix start/end flags, beam height and beam width accepted in the
        /// BaseBeamArea dialog.
        /// </summary>
        protected BeamDivideProperties mRegisteredDivideProps;
        /// <summary>
        /// Its Divider is the working divider: PlaceRunningBeams writes positions into it and
        /// InsertBeams writes roof dimensions and the first material into it.
        /// </summary>
        protected BeamDivideProperties mClonedDivideProps;
        /// <summary>
        /// Rebuilt by every PlaceRunningBeams call that gets past the transforms and set to null by
        /// ResetTool; in step 4 a non-empty list lets the tool finish without a side pick.
        /// </summary>
        protected Poly3List mGarmeZoSurfaceList;
        /// <summary>
        /// Surfaces are gathered only when this and mAecParent are both non-null; InsertBeams reads
        /// its Tag as the BaseRoofSurface that receives the beam area.
        /// </summary>
        protected GarmeZo.GarmeZoSurface mTheRoofSurface;
        /// <summary>
        /// Edge-aligned frame from the last PlaceRunningBeams; combined with referencePlaneMatrix
        /// in InsertBeams and reused by ShowCursorInAllViews.
        /// </summary>
        protected Matrix34 mLocalMat;
        #endregion
        #endregion variables

        #region constructor
        public ToolDivideBase( Document doc, BFoil foil, string undoText, Cursor cursor,
            ExclusiveMode exclusiveMode
            )
            : base( doc, foil, undoText, cursor, exclusiveMode )
        {
        }
        #endregion constructor

        #region methods
        #region protected
        /// <summary>
        /// Returns the tool to its pre-click state; because Referenceplane becomes null, the next
        /// TransferPoint starts again with plane setup.
        /// </summary>
        protected void ResetTool()
        {
            MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
            this.AxisList.Clear();
            clickStep = 0;
            Referenceplane = null;
            mGarmeZoSurfaceList = null;
            mAecParent = null;
            mTheRoofSurface = null;
        }
        #endregion //protected

        #region public
        /// <summary>
        /// Recomputes the axes from the given divider with the frame and surfaces left by the last
        /// PlaceRunningBeams before the base draws them, so it needs that call to have run first.
        /// </summary>
        public void ShowCursorInAllViews( ParamFieldDivider divider )
        {
            this.AxisList.Clear();
            AxisList = divider.GetBeamAxisList( mLocalMat, this.mGarmeZoSurfaceList );
            
            base.ShowCursorInAllViews();
        }

        public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            return base.OnKeyDown(sender, e, viewMap);
        }

        /// <summary>
        /// Chooses the prompt from clickStep 0 to 4; at step 5 or any other value, the text set by
        /// the base stays.
        /// </summary>
        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            if (clickStep == 0)
                Application.StatusbarText = ResourceHelper.GetString( SL.L( 1201 )/*水平梁割付 開始位置クリック*/ );
            else if (clickStep == 1)
                Application.StatusbarText = ResourceHelper.GetString( SL.L( 192273 )/*屋根面クリック*/ );
            else if (clickStep == 2)
                Application.StatusbarText = ResourceHelper.GetString( SL.L( 191935 )/*割付面辺クリック I start*/ );
            else if (clickStep == 3)
                Application.StatusbarText = ResourceHelper.GetString( SL.L( 191970 )/*割付面終了辺クリック I end*/ );
            else if (clickStep == 4)
                Application.StatusbarText = ResourceHelper.GetString( SL.L( 192005 )/*水平梁割付 終了位置クリック*/ );
        }

        /// <summary>
        /// Live preview for the current step; without a snapped reference edge there is nothing to
        /// preview.
        /// </summary>
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            
            // Calculation of target plane
            if ( refEdge == null ) return;
            switch ( clickStep )
            {
                // In steps 1 and 2 only the plumb direction and plumb points follow the cursor.
                case 1:
                    SetPlumbDirection();
                    bool succ = SetPlumbPoints();
                    break;
                case 2:
                    SetPlumbDirection();
                    bool iputsucc = SetPlumbPoints();
                    break;
                // In step 3 the cursor target acts as the end point and no side pick is given, so
                // the side comes from the sign of the end point's y.
                case 3:
                    PlaceRunningBeams( P1, targetPoint, null );
                    break;
                // In step 4 the cursor target acts as the side pick between the fixed P1 and P2.
                case 4:
                    bool succp = PlaceRunningBeams( P1, P2, targetPoint );
                    break;
            }
        }

        /// <summary>
        /// Also stores the axis length; the two-point frame is post-multiplied by the reference
        /// plane matrix when one exists, so axes in plane coordinates map back to the model.
        /// </summary>
        public override Matrix34 GetBeamMatrix(Line3 axis)
        {
            axisLenght = axis.Length;
            if ( this.referencePlane == null )
                return Matrix34.FromTwoPoints(axis.p1, axis.p2);
            else
                return Matrix34.FromTwoPoints(axis.p1, axis.p2)*this.referencePlaneMatrix;
        }

        /// <summary>
        /// 最初の点から垂線を設定し、垂線をＺ軸に回転させた位置を始点とした座標系を作る
        /// </summary>
        protected override bool SetReferencePlane(Vector3 point)
        {
            return base.SetReferencePlane(point);
        }

        /// <summary>
        /// Maps the edge and points first into reference-plane coordinates and then into an edge
        /// frame where the edge runs along x. The x values of p1 and p2 become the divider's start
        /// and end, and a y value gives the side and width. Returns false when p3 lies on the edge
        /// line or an exception occurs.
        /// </summary>
        protected bool PlaceRunningBeams( Vector3 p1, Vector3 p2, Vector3 p3 )
        {
            try
            {
                Line3 l = new Line3(
                    this.ReferenceplaneMatrixInvers.MultPoint( refEdge.p1 ),
                    this.ReferenceplaneMatrixInvers.MultPoint( refEdge.p2 )
                    );

                // matrix maps the edge frame back to plane coordinates; invers takes plane
                // coordinates into it.
                Matrix34 matrix = Matrix34.FromTwoPoints( l.p1, l.p2 );
                Matrix34 invers = Matrix34.FromTwoPointsInvers( l.p1, l.p2 );

                Vector3 sp = this.ReferenceplaneMatrixInvers.MultPoint( p1 );
                Vector3 ep = this.ReferenceplaneMatrixInvers.MultPoint( p2 );

                sp = invers.MultPoint( sp );
                ep = invers.MultPoint( ep );

                ParamFieldDivider divider = mClonedDivideProps.Divider;

                // The count is cleared so GetBeamAxisList recomputes it for the new range.
                divider.mCntBeams = 0;
                
                // Default side distance stored in mAreaLen when no side pick exists; for example
                // ep.y = -0.5 makes it -3.0.
                double planeDirection = 3.0;

                if(p3 != null)
                {
                    Vector3 pickdst = this.ReferenceplaneMatrixInvers.MultPoint( p3 );
                    pickdst = invers.MultPoint( pickdst );

                    // A side pick within 0.001 of the edge line cannot choose a side, so the
                    // placement is rejected.
                    if (Util.Abs(pickdst.y) > 0.001)
                    {
                        // For example pickdst.y = -2.0: refEdge itself is reversed, so later
                        // previews also use the reversed edge, and every point is mapped again
                        // into the new frame before the side is read.
                        if (pickdst.y < -1.0E-05)
                        {
                            this.refEdge = new Line3(this.refEdge.p2.Clone() as Vector3, this.refEdge.p1.Clone() as Vector3);
                            l = new Line3(this.ReferenceplaneMatrixInvers.MultPoint( refEdge.p1 ), this.ReferenceplaneMatrixInvers.MultPoint(this.refEdge.p2));
                            matrix = Matrix34.FromTwoPoints(l.p1, l.p2);
                            invers = Matrix34.FromTwoPointsInvers(l.p1, l.p2);
                            sp = this.ReferenceplaneMatrixInvers.MultPoint(p1);
                            ep = this.ReferenceplaneMatrixInvers.MultPoint(p2);
                            pickdst = this.ReferenceplaneMatrixInvers.MultPoint(p3);
                            sp = invers.MultPoint(sp);
                            ep = invers.MultPoint(ep);
                            pickdst = invers.MultPoint(pickdst);
                        }
                        // For example, a pick 0.5 units to the positive side gives mAreaLen 0.5.
                        planeDirection = pickdst.y;
                    }
                    else
                        return false;
                }
                else
                {
                    if (ep.y < -0.001)
                        planeDirection *= -1;
                }

                // edge start end to beam end start, if edge direction mistake
                if ( sp.x < ep.x )
                {
                    // Keeps mStartPos at or below mEndPos; for example sp.x = 1 and ep.x = 4 give
                    // start 1 and end 4.
                    divider.mStartPos = sp.x;
                    divider.mEndPos = ep.x;
                }
                else
                {
                    // For example sp.x = 4 and ep.x = 1 still give start 1 and end 4.
                    divider.mStartPos = ep.x;
                    divider.mEndPos = sp.x;
                }

                // Saved for InsertBeams and ShowCursorInAllViews.
                mLocalMat = matrix;
                divider.mAreaLen = planeDirection;
                this.AxisList.Clear();
                mGarmeZoSurfaceList = new Poly3List();
                BaseRoofCrease bCrease = null;
                // Surfaces come from every child of the parent crease that has the same runtime
                // type as mAecParent, each expressed in the edge frame.
                if ( mAecParent != null && mTheRoofSurface != null )
                {
                    // parent element and roof surface exist
                    bCrease = mAecParent.FindParent( typeof( BaseRoofCrease ) ) as BaseRoofCrease;
                    if ( bCrease != null )
                    {
                        Type findType = mAecParent.GetType();
                        // Composes the two inverse transforms applied to the points above, so
                        // surfaces land in the same frame as sp and ep.
                        Matrix34 tar = this.ReferenceplaneMatrixInvers * invers;
                        BaseObjectCollList clist = bCrease.FindChildren( findType, false );
                        if ( clist != null )
                        {
                            foreach ( BaseRoofSurface bsurf in clist )
                            {
                                GarmeZo.GarmeZoSurface theSurface = bsurf.GetRoofSurface( tar );
                                if ( theSurface != null )
                                    mGarmeZoSurfaceList.Add( theSurface );
                            }
                        }
                    }
                    // When no crease was found, this result is replaced below by a call without
                    // surfaces.
                    AxisList = divider.GetBeamAxisList( matrix, mGarmeZoSurfaceList );
                }
                if ( bCrease == null )
                    AxisList = divider.GetBeamAxisList( matrix, null );
                return true;
            }
            catch (Exception e)
            {
                // Only the stack trace is logged; the false result makes TransferPoint skip
                // InsertBeams.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Returns true only after the crease path has run. A cancelled dialog, the plain insertion
        /// path and an exception all return false, and the view managers are always re-enabled in
        /// the finally block.
        /// </summary>
        protected bool InsertBeams()
        {
            bool viewman = false;
            try
            {
                // The flag records whether disabling happened, so the finally block re-enables
                // only in that case.
                viewman = Document.DisableAllViewMans( ViewManEnableToggleFlags.None );

                // Same order as GetBeamMatrix: edge frame first, then the reference plane.
                Matrix34 mat = mLocalMat * referencePlaneMatrix;

                // Beam size and material are taken from the roof only when the parent is a roof
                // surface under a crease whose roof is a BaseRoofShape.
                BaseRoofSurface roofSurface = mAecParent as BaseRoofSurface;
                if ( roofSurface != null )
                {
                    BaseRoofCrease crease = roofSurface.FindParent( typeof( BaseRoofCrease ) ) as BaseRoofCrease;
                    if ( crease != null )
                    {
                        RoofCreaseProperties prop = crease.BaseProps as RoofCreaseProperties;
                        BaseRoofShape shape = prop.Data.ParentRoof as BaseRoofShape;
                        if ( shape != null )
                        {
                            // Double-roof surfaces use the crease's double-roof height and width;
                            // other surfaces use the rafter section. Left and right widths are set
                            // equal to the width.
                            if ( mAecParent is BaseRoofDoubleSurface )
                            {
                                mClonedDivideProps.Divider.mBeamHeight = prop.Data.DoubleRoofHeight;
                                mClonedDivideProps.Divider.mBeamWidth = prop.Data.DoubleRoofWidth;
                                mClonedDivideProps.Divider.mBeamWidthLeft = prop.Data.DoubleRoofWidth;
                                mClonedDivideProps.Divider.mBeamWidthRight = prop.Data.DoubleRoofWidth;
                            }
                            else
                            {
                                mClonedDivideProps.Divider.mBeamHeight = prop.Data.Rafter.Height;
                                mClonedDivideProps.Divider.mBeamWidth = prop.Data.Rafter.Width;
                                mClonedDivideProps.Divider.mBeamWidthLeft = prop.Data.Rafter.Width;
                                mClonedDivideProps.Divider.mBeamWidthRight = prop.Data.Rafter.Width;
                            }
                            // overwrite first index materials
                            AECMaterial mat0 = null;
                            // The first material entry is overwritten from entry 7 of the roof
                            // shape's materials, or a copy is added when the list is empty; the
                            // visual index is reset in both cases.
                            if ( mClonedDivideProps.Materials.Count > 0 )
                            {
                                mat0 = mClonedDivideProps.Materials[0] as AECMaterial;
                                // 木仕様については根太と同じにする
                                mat0.CopyValuesFrom( ( AECMaterial )shape.RoofProps.Materials[7] );

                                mat0.ResetVisuMaterialIndex();
                            }
                            else
                            {
                                mat0 = new AECMaterial( ( AECMaterial )shape.RoofProps.Materials[7] );
                                mat0.ResetVisuMaterialIndex();
                                int numAECMaterials = mClonedDivideProps.Materials.Add( mat0 ); 
                            }
                        }
                    }
                }

                // The dialog edits a clone, so cancelling leaves mClonedDivideProps as prepared
                // above; only four divider values are copied back on OK.
                BaseBeamArea baseBeamarea = new BaseBeamArea( Document, mClonedDivideProps.Clone() as BeamDivideProperties, mat );
                
                // Gives the dialog a reference back to this tool.
                baseBeamarea.multiTool3D = this;
                
                if ( baseBeamarea.ShowDialog() == DialogResult.OK )
                {
                    mRegisteredDivideProps.Divider.mFixStart = baseBeamarea.DivideProperties.Divider.mFixStart;
                    mRegisteredDivideProps.Divider.mFixEnd = baseBeamarea.DivideProperties.Divider.mFixEnd;
                    mRegisteredDivideProps.Divider.mBeamHeight = baseBeamarea.DivideProperties.Divider.mBeamHeight;
                    mRegisteredDivideProps.Divider.mBeamWidth = baseBeamarea.DivideProperties.Divider.mBeamWidth;

                    BaseRoofCrease bCrease = null;
                    AECElement areaParent = null;
                    // The new area's parent comes from the picked roof surface's Tag, not from
                    // mAecParent.
                    if ( mTheRoofSurface != null )
                    {
                        areaParent = mTheRoofSurface.Tag as BaseRoofSurface;
                    }
                    if ( areaParent != null )
                    {
                        bCrease = areaParent.FindParent( typeof( BaseRoofCrease ) ) as BaseRoofCrease;
                      
                    }

                    // do not use enhance Carpentry Function
                    if ( bCrease == null )
                    {
                        // Plain path: attach to the surface if there is one, build geometry,
                        // attach each beam (marking node elements as manually editable), record
                        // one insert undo entry and insert the area tree.
                        if ( areaParent != null )
                            areaParent.AddChildElement( baseBeamarea, false );

                        baseBeamarea.ConstructSolidGeometry();
                        foreach ( AECElement ae in baseBeamarea.GetBeams() )
                        {
                            AECNcNodeElement notC = ae as AECNcNodeElement;
                            if ( notC != null )
                                notC.IsManualPossible = true;

                            baseBeamarea.AddChildElement( ae, false );
                        }
                        baseBeamarea.AddUndoEntry( Document.UndoMode.CreateItem, UndoManager.UndoType.Inserted );
                        baseBeamarea.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true );
                    }
                    // Use Enhance Carpentry Function
                    else
                    {
                        // Crease path: the undo entry captures the whole roof shape when the
                        // carpentry plugin exists and otherwise the crease, and it is closed
                        // before anything changes.
                        BaseRoofShape sShape = bCrease.FindParent( typeof( BaseRoofShape ) ) as BaseRoofShape;
                        bool existCarpPlugin = RoofUtils.TestExistCarpentryPlugin(sShape);
                        TreeUndoEntry treeUndoEntry = new TreeUndoEntry( document, UndoManager.UndoType.Replace, undoText );
                        if ( existCarpPlugin )
                            treeUndoEntry.AddUndoElement( sShape );
                        else
                            treeUndoEntry.AddUndoElement( bCrease );
                        treeUndoEntry.CloseEntry();

                        // areaParent is non-null here because bCrease was found from it.
                        areaParent.AddChildElement( baseBeamarea, false );

                        baseBeamarea.ConstructSolidGeometry();
                        AECElementList aecBeamList = baseBeamarea.GetBeams();

                        // The captured tree is taken out of the document before rafters and joints
                        // are added, then rebuilt and reinserted below.
                        if ( !existCarpPlugin )
                            bCrease.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs );
                        else
                            sShape.RemoveTreeFromDocument( TreeArgs.defaultTreeArgs );

                        // initialize old beam
                        BaseObjectCollList clist = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel( bCrease, typeof( BeamRafter ), true );
                        // Compares the crease's existing rafters with the new area beams. The
                        // returned rays carry RafterPlacement tags, and the intersections written
                        // to rayIntersectArray carry TrimmerPlacement tags.
                        RoofStaticalStructure staticalStructure = new RoofStaticalStructure( ( bCrease.FindParent( typeof( BaseRoofShape ) ) as CyAEC.Elements.Roof.AECRoofElement ) );
                        BaseObjectCollList acList = new BaseObjectCollList();
                        foreach ( BaseObject baseObject in aecBeamList )
                        {
                            acList.Add( baseObject );
                        }
                        RayXYZArray rayIntersectArray = new RayXYZArray();
                        var rayResult = staticalStructure.CollectUnmatchedRafters( bCrease, clist, acList, rayIntersectArray );
                        // Each returned ray produces a rafter built by the crease from the
                        // placement's rafter properties and node, attached to the new area.
                        foreach ( RayXYZ ray in rayResult.Rays )
                        {
                            RafterPlacement rafterTag = ray.Tag as RafterPlacement;
                            BaseNcBeamProperties xlProps = new BaseNcBeamProperties( rafterTag.Rafter.BeamProperties, rafterTag.Node );
                            BeamRafter beamrafter = bCrease.CreateRafter( document, xlProps );
                            beamrafter.Document = Document;
                            beamrafter.ConstructSolidGeometry();
                            baseBeamarea.AddChildElement( beamrafter, false );
                        }

                        // Each intersection produces a trimmer joint with default properties for
                        // its element and location, also attached to the new area.
                        if ( rayIntersectArray.Count > 0 )
                        {
                            foreach ( RayXYZ ray in rayIntersectArray.Rays )
                            {
                                TrimmerPlacement jointTag = ray.Tag as TrimmerPlacement;
                                BaseNcBeamProperties xlProps = new BaseNcBeamProperties( BeamTrimmerJoint.GetDefaultProperties( jointTag.Element, jointTag.Location ), jointTag.Node );
                                BeamTrimmerJoint bjoint = new BeamTrimmerJoint( document, xlProps );
                                bjoint.Document = Document;
                                bjoint.ConstructSolidGeometry();
                                baseBeamarea.AddChildElement( bjoint, false );
                            }
                        }

                        // Rebuilds and reinserts the same tree that was removed above.
                        if ( !existCarpPlugin )
                        {
                            bCrease.ConstructSolidGeometry();
                            bCrease.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true );
                        }
                        else
                        {
                            // The roof shape is rebuilt with the timber-details flag returned by
                            // RoofUtils.
                            bool AskTimberDetailsRestrict = RoofUtils.AskTimberDetailsRestrict( sShape );
                            sShape.ConstructSolidGeometryEx( true, AskTimberDetailsRestrict, true );

                            sShape.InsertTreeToDocument( TreeArgs.defaultTreeArgs, foil, true );
                        }
                        return true;
                    }
                }
                return false;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return false;
            }
            finally
            {
                if ( viewman )
                    Document.EnableAllViewMans( true );
            }
        }
        
        #region public
        /// <summary>
        /// Each click first increments clickStep. For example, the first click takes it from 0 to
        /// 1; with no plane it is forced to 1, the plane is set and GetPlaneNextStep may adjust it,
        /// and the increment then gives 2 (if unchanged). The edge check therefore runs on that
        /// same click. An exception ends the tool with Done.
        /// </summary>
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            try
            {
                clickStep++;
                Tool.Result retVal = base.TransferPoint( point );

                if ( Referenceplane == null )
                {
                    // Plane setup always restarts counting from 1, whatever the increment gave.
                    clickStep = 1;

                    SetReferencePlane( point );
                    Poly.Points.Clear();
                    MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
                    MultiCursor3D.cursorFlags = CursorMulti3DFlags.edgeUnderCursor;
                    GetPlaneNextStep( ref clickStep );
                    clickStep++;
                }

                if (clickStep == 2)
                {
                    // Without a snapped edge the step falls back to 1, so the next click retries
                    // the edge at step 2.
                    Line3 theEdge = GetSnapEdge();
                    if (theEdge != null)
                    {
                        refEdge = theEdge.Clone() as Line3;
                        SetPlumbDirection();

                        MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
                        MultiCursor3D.cursorFlags = CursorMulti3DFlags.crosswire | CursorMulti3DFlags.edgeAndPlumbEdge;
                    }
                    else
                    {
                        clickStep = 1;
                    }
                }
                else if (clickStep == 3)
                {
                    // The start comes from the snapped targetPoint, not the raw clicked point.
                    P1 = new Vector3(targetPoint);

                    MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
                    MultiCursor3D.cursorFlags = CursorMulti3DFlags.beam | CursorMulti3DFlags.crosswire | CursorMulti3DFlags.beamWireframe;
                }
                else if (clickStep == 4)
                {
                    P2 = new Vector3(targetPoint);

                    MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
                    MultiCursor3D.cursorFlags = CursorMulti3DFlags.beam | CursorMulti3DFlags.crosswire | CursorMulti3DFlags.beamWireframe;
                    
                    // With roof surfaces available, the side comes from the end point, so the
                    // placement finishes here and ResetTool runs even if placement fails. Without
                    // surfaces, a fifth click is needed.
                    if (mGarmeZoSurfaceList != null)
                    {
                        if (mGarmeZoSurfaceList.Count > 0)
                        {
                            // 最後に結果を出力する
                            if (PlaceRunningBeams(P1, P2, null))
                                InsertBeams();

                            ResetTool();
                        }
                    }
                }
                else if (clickStep == 5)
                {
                    // The third point chooses the side and width; ResetTool runs whether or not
                    // insertion succeeds.
                    P3 = new Vector3(targetPoint);

                    if (PlaceRunningBeams(P1, P2, P3))
                    {
                        bool result = InsertBeams();
                    }
                    ResetTool();
                }
                return Tool.Result.GoOn;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return Tool.Result.Done;
            }
        }
        #endregion

        /// <summary>
        /// The element the tool places into, read by PlaceRunningBeams for sibling surfaces and by
        /// InsertBeams for roof dimensions.
        /// </summary>
        public AECElement AecParent
        {
            get { return mAecParent; }
            set { mAecParent = value; }
        }
        #endregion //public
        #endregion //methods
    }
}
