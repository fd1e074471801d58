/*
 * Steps a steel girder placement through point clicks: TransferPoint advances clickStep and turns
 * the clicks into a reference plane, a reference edge, a start point, an end point and, without
 * surfaces, a top-plane point, then places and inserts the beams and resets. SetStatusbarText
 * reads the same clickStep, so both methods rely on the same step numbering. InsertSteels builds a
 * girder through a dialog and hangs it and its beams into the element tree.
 */
using System;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Tools;

using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;


namespace Brivelin.AECPlus.Elements.BeamTools
{
  public class ToolDivideSteelGirderBase : ToolDivideBase
  {
    //
    // Construction
    //
    #region Construction

    //
    public ToolDivideSteelGirderBase(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode)
      : base(doc, foil, undoText, cursor, exclusiveMode)
    {
    }

    #endregion

    //
    // Publics
    //
    #region Publics

    //
    public override void SetStatusbarText()
    {
      // The base text is set first, so the hint below replaces it; for steps above 4 the base text
      // stays.
      base.SetStatusbarText();

      if (clickStep == 0)
      {
        Application.StatusbarText = ResourceHelper.GetString("tips_rs");
      }
      else if (clickStep == 1)
      {
        Application.StatusbarText = ResourceHelper.GetString("tips_rse");
      }
      else if (clickStep == 2)
      {
        Application.StatusbarText = ResourceHelper.GetString("tips_rspp");
      }
      else if (clickStep == 3)
      {
        Application.StatusbarText = ResourceHelper.GetString("tips_rspsp1");
      }
      else if (clickStep == 4)
      {
        Application.StatusbarText = ResourceHelper.GetString("tips_rspsp2");
      }
    }


    #endregion

    //
    // Protected
    //
    #region Protected

    //
    protected new bool InsertSteels()
    {
      // The local frame is combined with the reference plane frame, and the order matters because
      // matrix products do not commute.
      Matrix34 m34 = mLocalMat * referencePlaneMatrix;

      BaseBeamArea steel = new BaseBeamArea(Document, mClonedDivideProps, m34);
      steel.multiTool3D = this;

      DialogResult r = steel.ShowDialog();
      if (r == DialogResult.OK)
      {

        AECElement parent = mAecParent;

        if (parent != null)
        {
          // With surfaces in use and a BaseRoofCrease ancestor, the girder goes under the crease,
          // and parent is cleared so it is not added a second time below.
          if (mGarmeZoSurfaceList != null)
          {
            BaseRoofCrease rc = parent.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
            if (rc != null)
            {
              int res = rc.AddChildElement(steel, false);  // no undo
              parent = null;
            }
          }
          
          if (parent != null)
          {
            int res = parent.AddChildElement(steel, false);  // no undo
          }
        }


        // The geometry is built only after the girder is attached, and its beams then become its
        // children.
        steel.ConstructSolidGeometry();
        
        foreach (AECElement beam in steel.GetBeams())
        {
          int res = steel.AddChildElement(beam, false);
        }

        // The children are added without undo, so this single create entry stands for the whole
        // insert.
        steel.AddUndoEntry(Document.UndoMode.CreateItem, UndoManager.UndoType.Changed);
        steel.InsertTreeToDocument(TreeArgs.defaultTreeArgs, Foil, true);
      }

      // Returns false on every path, whether or not the dialog was confirmed.
      return false;
    }

    //
    protected override Result TransferPoint(Vector3 point)
    {
      try
      {
        // The step advances before the base sees the point, so a third click gives clickStep 3 and
        // sets P1.
        clickStep++;

        Result r = base.TransferPoint(point);

        // Any click without a reference plane sets one and restarts at step 1, so the next click
        // is taken as the reference edge.
        if (Referenceplane == null)
        {
          clickStep = 1;

          bool okay = SetReferencePlane(point);

          Poly.Points.Clear();

          MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
          MultiCursor3D.cursorFlags = CursorMulti3DFlags.edgeUnderCursor;
        }
        else if (clickStep == 2)    // ref edge
        {
          Line3 edge = GetSnapEdge();
          // With no edge under the cursor the step falls back to 1, so the next click retries the
          // edge.
          if (edge != null)
          {
            SetPlumbDirection();

            refEdge = edge.Clone() as Line3;

            MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
            MultiCursor3D.cursorFlags = CursorMulti3DFlags.crosswire | CursorMulti3DFlags.edgeAndPlumbEdge;
          }
          else
            clickStep = 1;
        }
        else if (clickStep == 3)
        {
          this.P1 = new Vector3(targetPoint);   // Start point

          MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
          MultiCursor3D.cursorFlags = CursorMulti3DFlags.beam | CursorMulti3DFlags.crosswire | CursorMulti3DFlags.beamWireframe;
        }
        else if (clickStep == 4)
        {
          this.P2 = new Vector3(targetPoint);   // End point

          MultiCursor3D.cursorFlags = CursorMulti3DFlags.none;
          MultiCursor3D.cursorFlags = CursorMulti3DFlags.beam | CursorMulti3DFlags.crosswire | CursorMulti3DFlags.beamWireframe;

          // With surfaces present the end point is enough and the tool resets, so step 5 is never
          // reached.
          if (mGarmeZoSurfaceList != null && mGarmeZoSurfaceList.Count > 0)
          {
            if (PlaceRunningBeams(P1, P2, null))
            {
              InsertBeams();
            }
            ResetTool();
          }
        }
        else if (clickStep == 5)
        {
          this.P3 = new Vector3(targetPoint);   // Top Plane
         

          // The tool resets whether or not the placement succeeds.
          if (PlaceRunningBeams(P1, P2, P3))
          {
            bool b = InsertBeams();
          }

          ResetTool();
        }

        return Result.GoOn;
      }
      catch (Exception e)
      {
        // Exceptions are logged at debug level and end the tool with Abort.
        Logging.Log(this, e.StackTrace, LoggingType.Debug);
        return Result.Abort;
      }
    }

    #endregion
    
    // Propertys        None
    // Internal         None
    // Debug            None
  }
}
