/*
 * Collects planes picked in the model into selectedPln, running as a nested tool under a parent
 * tool. Each click goes through TransferPoint, which snaps a plane, attaches highlight triangles
 * to it and passes it to AddSelectedObject. AddSelectedObject toggles, replaces or appends the
 * plane according to Shift and SelectionCount, then redraws the cursor highlight. The context menu
 * ends the selection or pushes ToolSelectPlane3P, and OnDataReceived adds the plane that tool
 * returns.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.BeamTools;
using Brivelin.AECPlus.Tools;

using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;


namespace Brivelin.AECPlus.Elements.BeamTools
{
  public class ToolSelectPlanes : ToolNestable
  {
    //
    // Member
    //
    #region Member

    //
    private bool mSingleSelection;

    #endregion

    //
    // Constructions
    //
    #region Constructions

    //
    public ToolSelectPlanes(Document doc, BFoil foil, string undoText,
                                 Cursor cursor)
      : base(doc, foil, undoText, cursor, (TypeList)null)
    {
      flags = ToolFlags.pointTransfer;
    }

    #endregion
    
    //
    // Publics
    //
    #region Publics

    //
    public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
    {
      if (e.KeyCode == Keys.Return)
      {
        return LeaveObject();
      }

      if (e.KeyCode == Keys.ShiftKey)
      {
        // In single-selection mode Shift is not captured and goes on to the base handler.
        if (!mSingleSelection)
        {
          ShiftSelectionActive = true;
          return Result.GoOn;
        }
      }

      return (base.OnKeyDown(sender, e, viewMap));
    }

    //
    public override Tool.Result OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
    {
      // Any key release, not only Shift, clears the multi-select flag.
      ShiftSelectionActive = false;
      return (base.OnKeyUp(sender, e, viewMap));
    }

    //
    public override Tool.Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap,
                                           ContextMenu contextMenu)
    {
      Tool.Result r = base.OnMouseUp(sender, e, viewMap, contextMenu);

      // The base result is ignored: a right-click fills the supplied menu, and the tool always
      // goes on.
      if (e.Button == MouseButtons.Right)
      {
        if (contextMenu != null)
        {
          menu = contextMenu;
          BuildBeamContextMenu();
        }
      }

      return Tool.Result.GoOn;
    }

    //
    public override void Menu_ExitClick(object sender, EventArgs e)
    {
      base.Menu_ExitClick(sender, e);
      // After the base exit handling, this tool is also popped with Abort.
      Tool t = Document.ToolStack.Pop(Result.Abort);
    }

    #endregion

    //
    // Protected
    //
    #region Protected

    //
    public List<PlanePN> selectedPln = new List<PlanePN>();

    protected Result AddSelectedObject(bool multiSelect, PlanePN pln)
    {
      int nDel = -1;

      // A click on an already selected plane deselects it. Same plane means the point lies within
      // 0.0001 of it and the normals agree (dot product within 0.0001 of 1). A reversed normal
      // gives -1, so that plane is added as a new entry.
      for (int i = 0; i < selectedPln.Count; i++)
      {
        if (selectedPln[i].DistanceToPointAbs(pln.Point) < 0.0001)
        {
          double d = Vector3.DotProduct(selectedPln[i].Normal, pln.Normal);

          if (Util.Abs(d - 1.0) < 0.0001)
          {
            nDel = i;
            break;
          }
        }
      }
      if (nDel >= 0)
      {
        selectedPln.RemoveAt(nDel);
      }
      else
      {
        // At the limit, a Shift click replaces the last entry: with a limit of 2 and two planes
        // selected, a third plane takes the second one's place. A SelectionCount of 0 means no
        // limit.
        if ((SelectionCount != 0) && (selectedPln.Count >= SelectionCount) && multiSelect)
        {
          selectedPln.RemoveAt(selectedPln.Count - 1);
          selectedPln.Add(pln);
        }
        else
        {
          
          if (multiSelect)
          {
            selectedPln.Add(pln);
          }
          else
          {
            selectedPln.Clear();
            selectedPln.Add(pln);
          }
        }
      }
      // The event also fires when the clicked plane was just removed.
      FireOnSelectedObject(this, new ToolEventSenderArgs(pln));
      SetCursorItems();
      return Result.GoOn;
    }

    //
    private void SetCursorItems()
    {
      // Only a CursorBeamSelect shows the highlight; with any other cursor, selectedPln still
      // changes but nothing is drawn.
      CursorBeamSelect csb = Cursor as CursorBeamSelect;
      if (csb == null)
        return;

      csb.ClearPlanes();
      foreach (PlanePN p in selectedPln)
      {
        // A plane without a triangle list is kept but not drawn. Each triangle takes the plane's
        // tag, which is the snapped object.
        Triangle3List l3 = p.Point.Tag as Triangle3List;
        if (l3 != null)
        {
          foreach (Triangle3 t in l3)
            t.Tag = p.Tag;
          csb.AddPlane(l3);
        }
      }
    }

    //
    protected override Result TransferPoint(Vector3 point)
    {
      try
      {
        object obj;
        // obj is what the plane was snapped from, and it decides how the highlight triangles are
        // built.
        PlanePN ppn = SnapPlanePN(out obj);

        if (ppn == null)
          return Result.GoOn;

        if (obj is Line3)
        {
          Line3 l3 = obj as Line3;
          ppn.Point.Tag = CreateTrianglesFromLine(l3, ppn, point);
        }
        else if (obj is BGuide3D)
        {
          // A guide is reduced to the line between its two points and handled like an edge.
          BGuide3D g3 = obj as BGuide3D;
          Line3 l3 = new Line3(g3.P1, g3.P2);
          ppn.Point.Tag = CreateTrianglesFromLine(l3, ppn, point);
        }
        else if (obj is AECElement)
        {
          // For an element, the surface under the cursor is used; without one the click is
          // ignored.
          Triangle3List tl3 = CursorMulti3D.SurfaceUnderCursor(this, point);
          if (tl3 != null)
            ppn.Point.Tag = tl3;
          else
            return Result.GoOn;
        }
        else
          return Result.GoOn;

        ppn.Tag = obj;
        return AddSelectedObject(ShiftSelectionActive, ppn);
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Debug);
        // Errors are logged, and the tool keeps running instead of aborting.
        return Result.GoOn;
      }
    }

    //
    public override void OnDeactivate()
    {
      ToolNestable t = Parent;

      // The parent is told that the sub tool was cancelled before this tool deactivates.
      if (t != null)
        t.SubToolCanceled();

      base.OnDeactivate();
    }

    //
    public override void OnDataReceived(Result result)
    {
      base.OnDataReceived(result);

      if (resultingObject is ToolSelectPlane3P)
      {
        ToolSelectPlane3P t = resultingObject as ToolSelectPlane3P;

        if (t != null)
        {
          // A plane from the 3-point tool always counts as multi-select, so it toggles or appends
          // instead of replacing the selection.
          AddSelectedObject(true, t.inputPlane);
        }
      }
    }

    //
    public string statusText = "";
    public string statusTodo = "";
    //
    override public void SetStatusbarText()
    {
      base.SetStatusbarText();
      string currOp = "";

      // A null or empty statusTodo falls back to a default prompt for the mode; the
      // single-selection text also leaves out one segment.
      if (statusTodo == null || statusTodo.Length < 1)
      {
        if (!mSingleSelection)
        {
          currOp = ResourceHelper.GetString(34066);
        }
        else
          currOp = ResourceHelper.GetString(34043);
      }
      else
      {
        currOp = statusTodo;
      }

      string txt;

      if (mSingleSelection)
      {
        txt = statusText + ResourceHelper.GetString(33605) + currOp + ResourceHelper.GetString(33635) +
                ResourceHelper.GetString(33909);
      }
      else
      {
        txt = statusText + ResourceHelper.GetString(33605) + currOp + ResourceHelper.GetString(33635) +
                ResourceHelper.GetString(33983) + ResourceHelper.GetString(33635) +
                ResourceHelper.GetString(33909);
      }

      Application.StatusbarText = txt;
    }

    //
    private void BuildBeamContextMenu()
    {
      // Items are inserted at indexes 0 to 3, ahead of existing entries; the 3-point item and its
      // separator appear only in multi-selection mode.
      int mnu;

      // End Selection
      mnu = menu.MenuItems.Add(0, new MenuItem(ResourceHelper
                                      .GetString(33860),
                                      new EventHandler(Menu_BeamSelectionEnd)));
      
      // Separator
      menu.MenuItems.Add(1, new MenuItem("-"));

      if (!mSingleSelection)
      {
        // 3P plane
        int mnu2 = menu.MenuItems.Add(2, new MenuItem(ResourceHelper
                                    .GetString(33934),
                                    new EventHandler(Menu_BeamSelectionPlane3P)));

        // Separator
        menu.MenuItems.Add(3, new MenuItem("-"));
      }
    }
    

    //
    public void Menu_BeamSelectionPlane3P(System.Object sender, System.EventArgs e)
    {
      ToolSelectPlane3P t = new ToolSelectPlane3P(Document, Foil, undoText, Cursor);
      t.statusText = statusText;

      ToolStack ts = Document.ToolStack;
      if (ts != null)
        ts.Push(t, true);
    }

    //
    public void Menu_BeamSelectionEnd(System.Object sender, System.EventArgs e)
    {
      // With nothing selected, ending is ignored and the tool stays active.
      if (selectedPln.Count <= 0)
        return;

      ToolStack ts = Document.ToolStack;
      if (ts != null)
      {
        // Finish runs before the pop, which passes on the result of LeaveObject.
        Result r = Finish(true);
        ts.Pop(LeaveObject());
      }
    }

    //
    public bool SingleSelection
    {
      set { mSingleSelection = value; }
      get { return mSingleSelection; }
    }

    #endregion
  }
}
