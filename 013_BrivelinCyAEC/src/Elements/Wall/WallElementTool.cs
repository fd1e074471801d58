using System;
using System.IO;
using System.Windows.Forms;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Windows.Forms;

using Brivelin.CyGUI.Base;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;

using Brivelin.CyAEC.Elements;

using Brivelin.MeltaBex.Public;
using AECRes = A.PP.P;

namespace Brivelin.CyAEC.Elements.Wall {
  /// <summary>
  /// Base class for wall element tools
  /// </summary>
  public abstract class WallElementTool : ToolNPoints {

    /// <summary>
    /// Reference to the toolConstraint
    /// </summary>
    protected WallElementToolConstraint toolConstraint;
    /// <summary>
    /// The object to snap to a wall
    /// </summary>
    protected CyCore.BConstructionalElement cursoringObject;

    /// <summary>
    /// An enum to access the reference side on a wall
    /// </summary>
    public enum WallReferenceSide {
      /// <summary> Reference on the axis </summary>
      Axis = 0,
      /// <summary> Reference on the inner side </summary>
      Inside,
      /// <summary> Reference on the outer side </summary>
      Outside
    }

    /// <summary>
    /// The wall side to use as a snap point reference
    /// </summary>
    protected WallReferenceSide wallRefSide;

    /// <summary>
    /// Cursor object. Arrow.
    /// </summary>
    protected ISceneNode arrowObject;
    /// <summary>
    /// Arrow edges
    /// </summary>
    protected Poly3ExList arrowEdges;

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="doc">Reference to parent document</param>
    /// <param name="foil">Reference to AutoDraw</param>
    /// <param name="undoText">The text to display in the Undo/Redo menu commands</param>
    /// <param name="cursor">Cursor of the tool</param>
    /// <param name="exclusiveMode">If the tool should be handled exclusively by the Document</param>
    public WallElementTool(Document doc, BFoil foil, string undoText, CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode, int numberOfPoints)
      : base(doc, foil, undoText, cursor, exclusiveMode, numberOfPoints) {
      // Element placement follows walls, so points are not pinned to the working plane.
      this.restrictToWorkingPlane = false;
      this.wallRefSide = WallReferenceSide.Axis;
      this.toolConstraint = new WallElementToolConstraint(this);
      // The constraint raises these events as the cursor enters or leaves a wall; the handlers
      // below rebuild the cursoring opening.
      this.toolConstraint.EnteringWall += new WallElementToolConstraint.EnteringWallHandler(OnEnteringWall);
      this.toolConstraint.LeavingWall += new WallElementToolConstraint.LeavingWallHandler(OnLeavingWall);
      // Pushing the constraint makes it apply to every point the tool takes.
      this.ToolConstraintStack.Push(this.toolConstraint);
      this.cursoringObject = null;
      // Loading may fail; then arrowObject and arrowEdges stay null and callers must allow for
      // that.
      InitArrowCursorObject();
    }

    /// <summary>
    /// Get the thing driving the cursor;
    /// </summary>
    public BConstructionalElement CursoringObject {
      get { return this.cursoringObject; }
    }

    /// <summary>
    /// Gets the wall while inserting
    /// </summary>
    public BaseWall InsertionWall {
      get {
        if (this.toolConstraint == null) {
          return null;
        }
        return this.toolConstraint.InsertionWall;
      }
    }

    /// <summary>
    /// Returns whether the actual position of the cursor is within a wall
    /// </summary>
    public bool ValidPosition {
      get {
        if (this.toolConstraint == null) {
          return false;
        }
        return this.toolConstraint.ValidPosition;
      }
    }

    /// <summary>
    /// Implements Properties interface
    /// </summary>
    public override BasePropertiesCollList Properties {
      get {
        if (this.cursoringObject != null) {
          return this.cursoringObject.Properties;
        } else {
          return null;
        }                    
      }
    }

    /// <summary>
    /// Updates cursor
    /// </summary>
    /// <param name="viewMap"></param>
    public override void ModifyCursorOnReplace(IViewMapGeo viewMap) {
      base.ModifyCursorOnReplace(viewMap);
      if (viewMap != this.currentViewMap) return;
      UpdateCursor();
    }

    /// <summary>
    /// Passes the point on to the base tool.
    /// </summary>
    /// <param name="point">The 3d world position</param>
    /// <returns>Result of the interaction with the tool</returns>
    protected override Tool.Result TransferPoint(Vector3 point) {
      return base.TransferPoint(point);
    }

    /// <summary>
    /// Converts toggle offset
    /// </summary>
    /// <returns>Vector3</returns>
    public override Vector3 ToggleOffset {
      get {
        Vector3 result = new Vector3(base.ToggleOffset);
        // Throws if no cursoring object is set, for example after OnDeactivate disposed it.
        this.cursoringObject.TransformToggleOffset(result);
        return result;
      }
    }

    /// <summary>
    /// Enables/disables visualization of insertion wall
    /// </summary>
    public override void OnDeactivate() {
      base.OnDeactivate();
      // Restores normal drawing of the wall that was shown transparent during insertion.
      if (this.toolConstraint.InsertionWall != null) this.toolConstraint.InsertionWall.TransparentVisualization = false;
      if (this.cursoringObject != null) {
        // The cursoring object belongs to the tool and is disposed here, so it must not be used
        // after deactivation.
        this.cursoringObject.Dispose();
        this.cursoringObject = null;
      }
    }

    /// <summary>
    /// If user wants to apply properties eg
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    public override void Menu_PropertiesClick(object sender, DialogEventArgs e) {
      base.Menu_PropertiesClick(sender, e);

      if (e.DialogResult == DialogResult.OK) {
        // Dialog values are written to the cursor object before the 3D cursor and toggle offsets
        // are rebuilt from it.
        bool ok = this.cursoringObject.ApplyDataToObject(Properties, null);
        UpdateCursor3D();
        UpdateToggleOffsets();
      }
    }

    /// <summary>
    /// Give back the level in which the element should be inserted
    /// </summary>
    /// <returns></returns>
    public virtual double GetInsertionLevel() {
      if (this.toolConstraint.InsertionWall != null) {
        // The insertion level is the z of the wall axis start; with no wall it falls back to 0.
        return this.toolConstraint.InsertionWall.CenterLine.p1.z;
      } else {
        return 0.0;
      }
    }

    /// <summary>
    /// Give back the width (for windows and doors)
    /// </summary>
    /// <returns></returns>
    public virtual double GetElementWidth() {
      return 1.0;
    }

    /// <summary>
    /// Called when cursor is within a wall
    /// </summary>
    protected virtual void OnEnteringWall() {
      // Clearing both mitre infos before OnParentChanged lets the opening rebuild its solid
      // against the new wall.
      BaseOpening bo = this.cursoringObject as BaseOpening;
      if (bo != null) {
        Brivelin.CyAEC.Elements.Openings.BaseOpeningProperties bop = bo.OpeningProps;
        if (bop != null) {
          bop.MitreInfoLeft = null;
          bop.MitreInfoRight = null;
        }
        bo.OnParentChanged();
        bo.ConstructSolidGeometry();
      }
    }

    /// <summary>
    /// Called when cursor is no longer within a wall
    /// </summary>
    /// <param name="lastInsertionWall"></param>
    protected virtual void OnLeavingWall(BaseWall lastInsertionWall) {
      
    }

    /// <summary>
    /// Updates cursor
    /// </summary>
    protected virtual void UpdateCursor() {
    }

    /// <summary>
    /// Updates 3D Cursor
    /// </summary>
    protected virtual void UpdateCursor3D() {
    }

    /// <summary>
    /// Updates toggle offsets
    /// </summary>
    protected internal void UpdateToggleOffsets() {
      // Offsets are cleared first so those of a previous state do not accumulate.
      this.ResetToggleOffsets();
      this.cursoringObject.AddToggleOffsets(this.toggleOffsets, Modifications.AnyModification);
    }


    /// <summary>
    /// Loads arrow cursor object if possible.
    /// </summary>
    private void InitArrowCursorObject() {
      // The cursor model is loaded from the Resources folder beside the executable.
      string filename = System.Windows.Forms.Application.StartupPath + @"\Resources\Cursors\ArrowCursorPlatform.nwc";
      if (File.Exists(filename)) {
        try {
          this.arrowObject = SceneManager.LoadSceneNode(filename);
          // Centering the model lets it be placed at the cursor point.
          this.arrowObject.HardCenterObject();
          this.arrowObject.IsInternal = true;
          this.arrowObject.Selectable = false;
          this.arrowEdges = new Poly3ExList();
          InitArrowEdges(this.arrowObject, this.arrowEdges);
          // Returns early so a good load is not cleared below.
          return;
        } catch (Exception ex) {
          // A load error is logged and the tool keeps working without the arrow.
          Logging.Log(this, AECRes._1_cursor_object_could_not_be_set_, ex.Message, LoggingType.Error);
        }
      }
      this.arrowObject = null;
      this.arrowEdges = null;
    }

    /// <summary>
    /// Initializes the arrow edges to be snapped
    /// </summary>
    /// <param name="sceneNode">Scene node to examine</param>
    /// <param name="edges">Edges to store</param>
    private void InitArrowEdges(ISceneNode sceneNode, Poly3ExList edges) {
      if (sceneNode == null || edges == null) return;
      IDisplayList displayList = sceneNode.DisplayList;
      if (displayList != null) {
        int[] facePoints = new int[3];
        for (int j = 0; j < displayList.FaceCount; j++) {
          displayList.GetFace(j, ref facePoints[0], ref facePoints[1], ref facePoints[2]);
          // Faces with any negative index are skipped.
          if (facePoints[0] >= 0 && facePoints[1] >= 0 && facePoints[2] >= 0) {
            Vector3 p0 = new Vector3(), p1 = new Vector3(), p2 = new Vector3();
            displayList.GetVertex(facePoints[0], p0);
            displayList.GetVertex(facePoints[1], p1);
            displayList.GetVertex(facePoints[2], p2);
            // Each triangle becomes its own closed three-point contour, so a model with n faces
            // gives n edge polygons.
            Poly3 contour = new Poly3();
            contour.Closed = true;
            int iA = contour.Points.Add(p0);
            int iB = contour.Points.Add(p1);
            int iC = contour.Points.Add(p2);
            Poly3Ex polyEx = new Poly3Ex();
            polyEx.AddContour(contour);
            edges.Add(polyEx);
          }
        }
      }
      // Child nodes are walked recursively, so edges of the whole tree end up in one list.
      for (int i = 0; i < sceneNode.ChildCount; i++) {
        InitArrowEdges(sceneNode.GetChild(i), edges);
      }      
    }
  }
}
