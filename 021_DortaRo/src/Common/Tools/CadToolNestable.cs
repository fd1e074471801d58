/*
 * Two nestable CAD sub-tools collect a selection from mouse clicks and hand it back through the
 * tool stack. CadToolSelectElements snaps a click to an NC element and stores a point in that
 * element's node Tag. It then adds the element to selectedObj and marks every selected object in
 * each view manager. CadToolSelectPlanes snaps a click to a plane, attaches triangles built from a
 * line, guide or surface under the cursor, and toggles the plane in selectedPln before pushing the
 * triangles to the select-bar cursor. In both tools, holding Shift (when allowed) makes clicks add
 * instead of replace, Return ends the selection through LeaveObject, and the exit menu pops the
 * tool with Abort.
 */
namespace DortaRo.Common.Tools
{
  using System;
  using System.Collections.Generic;
  using System.Text;
  using System.Windows.Forms;
  using System.Drawing;
  using Brivelin.CyAEC.Elements;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.CyMath.Collections;
  using Brivelin.CyNcStruct;
  using Brivelin.CyNcStruct.CAM;
  using Brivelin.CyNcStruct.Lib3D;
  using Brivelin.PrilaZo;
  using Brivelin.CyCore;
  using Brivelin.CyCore.Tools;
  using Brivelin.CyCore.Collections;
  using Brivelin.CyCore.Guides;
  using Brivelin.CyCore.Cursors;
  using global::DortaRo.Elements;
  using ResourceHelper = global::DortaRo.ResourceHelper;
  using Application = Brivelin.CyCore.Application;
  using Cursor = Brivelin.CyCore.Cursors.Cursor;

  public class CadToolSelectElements : CadToolNestable
  {
    /// <summary>
    /// Copied into TransparentVisualization of every selected BConstructionalElement each time the
    /// selection is rebuilt.
    /// </summary>
    public bool transparent;
    /// <summary>
    /// Order matters: once SelectionCount is reached, a shift-click replaces the last entry.
    /// </summary>
    public BaseObjectCollList selectedObj = new BaseObjectCollList();
    /// <summary>
    /// Prefix of the status bar text; statusTodo, when non-empty, replaces the default prompt.
    /// </summary>
    public string statusText = "";
    public string statusTodo = "";

    public CadToolSelectElements(Document doc, BFoil foil, Tool calledTool, string undoText, Cursor cursor,
    TypeList selTypeList)
    : base(doc, foil, undoText, calledTool, cursor, selTypeList)
    {
      // Plain assignment, so any flags set by the base constructor are replaced.
      this.flags = ToolFlags.RetainTransformationCS;
    }

    public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
    {
      if (e.KeyCode == Keys.Return)
      {
        // Return ends the selection at once and passes LeaveObject's result to the caller.
        return LeaveObject();
      }

      if (e.KeyCode == Keys.ShiftKey)
      {
        // Shift switches to add mode only when MultiSelect is set; otherwise the key falls through
        // to the base handler.
        if (this.MultiSelect)
        { this.ShiftSelectionActive = true; return Tool.Result.GoOn; }
      }

      if (e.KeyCode == Keys.Escape)
      {
        // Escape clears the visible selection and the list and deactivates the calling tool, then
        // still lets the base handle the key.
        CadTool3dUniversal.DeSelectObjects(true, this.document, this.selectedObj);
        this.selectedObj.Clear();
        if (CalledTool != null) { CalledTool.OnDeactivate(); }
      }

      return base.OnKeyDown(sender, e, viewMap);
    }

    public override Tool.Result OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
    {
      // Any key release ends add mode, not only Shift.
      this.ShiftSelectionActive = false;
      return base.OnKeyUp(sender, e, viewMap);
    }

    public override Tool.Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
    {
      {
        // The base result is discarded; this handler always returns GoOn.
        Tool.Result rc = base.OnMouseUp(sender, e, viewMap, contextMenu);
      }
      if (e.Button == MouseButtons.Right)
      {
        // FillMenu is empty here and runs only on a right click with a context menu, so subclasses
        // override it to add entries.
        if (contextMenu != null)
        {
          this.menu = contextMenu;
          FillMenu();
        }
      }
      return Tool.Result.GoOn;
    }

    public override void Menu_ExitClick(object sender, EventArgs e)
    {
      base.Menu_ExitClick(sender, e);
      // After the base exit handling, the tool removes itself from the stack with Abort.
      Tool dummy = this.Document.ToolStack.Pop(Tool.Result.Abort);
    }

    public void DeSelectObjects(bool updateScreen)
    {
      CadTool3dUniversal.DeSelectObjects(updateScreen, Document, this.selectedObj);
    }

    protected void AddSelectedObject(bool multiSelect, BaseObject obj)
    {
      // View managers are disabled during the update; b records whether the finally block must
      // enable them again.
      bool b = Document.DisableAllViewMans(ViewManEnableToggleFlags.enable);
      try
      {
        // Everything is deselected without a redraw first, because each remaining entry is
        // selected again in the loop below.
        DeSelectObjects(false);

        // prevent multiple entries
        if (this.selectedObj.IndexOf(obj) >= 0)
        {
          // Clicking an object already in the list removes it, whether or not multiSelect is set.
          this.selectedObj.Remove(obj);
          // wenn bereits drin: toggle
        }
        else
        {
          // wenn noch nicht drin: standardmaessig Ersetzen, es sei denn multiSelect==true
          // multiple selection
          if (this.SelectionCount != 0 && this.selectedObj.Count >= this.SelectionCount && multiSelect)
          {
            // With SelectionCount 2 and [A, B] selected, shift-clicking C gives [A, C].
            this.selectedObj.RemoveAt(this.selectedObj.Count - 1);
            this.selectedObj.Add(obj);
          }
          else if (this.SelectionCount == 0 && multiSelect)
          {
            // Without a count limit, or below it, a shift-click appends.
            this.selectedObj.Add(obj);
          }
          else if (multiSelect)
          {
            this.selectedObj.Add(obj);
          }
          else
          {
            // Without Shift the click replaces the whole selection with obj.
            this.selectedObj.Clear();
            this.selectedObj.Add(obj);
          }
        }
        // The event fires even when the click removed obj from the list.
        FireOnSelectedObject(this, new ToolEventSenderArgs(obj));

        // Selektionseigenschaft setzen in Model UND View
        foreach (BaseObject obja in this.selectedObj)
        {
          // Enumerate All ViewMans
          foreach (ViewMan viewMan in Document.ViewManContainer)
          {
            // Select is called once per object for each view manager.
            BConstructionalElement bce = obja as BConstructionalElement;
            if (bce != null) bce.TransparentVisualization = this.transparent;
            obja.IsSelected = true;
            obja.Select(viewMan);
          }
        }
      }
      finally
      {
        if (b) Document.EnableAllViewMans(true);
      }

    } // AddSelectedObject

    protected override Tool.Result TransferPoint(Vector3 point)
    {
      INcElement element = SnapNcEleComponents(point);
      // Clicks that snap to no NC element are ignored; otherwise the element's node Tag first
      // receives a copy of the clicked point.
      if (element != null)
      {
        ((NcBaseNode)element.Bough).Tag = point.Clone() as Vector3;
        // In a 2D view the Tag is replaced by the intersection of the element's center ray with
        // the view ray through the click, if they intersect.
        if (CurrentViewMap.ViewMan is ViewMan2D)
        {
          RayXYZ ncRay = new NcPage(element.Bough, eRefPageTyp.eCenter, false).GetRay(0, 0);

          // The world point is mapped to a pixel and back to a ray from the view, giving a line
          // through the click in depth.
          Point p = CurrentViewMap.WCtoDC(point);
          Ray r = (CurrentViewMap as ViewMapGeo).GetViewRay(p);
          RayXYZ viewRay = new RayXYZ(false, r.origin, r.direction);

          Vector3 point1 = RayXYZ.InterSectionTwoRays(ncRay, viewRay);
          if (point1 != null)
          {
            ((NcBaseNode)element.Bough).Tag = point1;
          }
        }
        // Shift held means add; otherwise the selection is replaced.
        AddSelectedObject(this.ShiftSelectionActive, element as BaseObject);
      }
      return Tool.Result.GoOn;
    }

    public override void SetStatusbarText()
    {
      base.SetStatusbarText();

      string todoText = "";
      // An empty statusTodo falls back to the generic click prompt.
      if (statusTodo.Length < 1)
      {
        todoText = ResourceHelper.GetString("CClickToAny");
      }
      else
      {
        todoText = statusTodo;
      }

      // With SelectionCount 1 the hint about clicking to add more is left out.
      if (this.SelectionCount == 1)
      {
        Application.StatusbarText =
        this.statusText +
        ResourceHelper.GetString("CDotDotDot") +
        todoText +
        ResourceHelper.GetString("CDotDot") +
        ResourceHelper.GetString("CDotUndoEsc");
      }
      else
      {
        Application.StatusbarText =
        this.statusText +
        ResourceHelper.GetString("CDotDotDot") +
        todoText +
        ResourceHelper.GetString("CDotDot") +
        ResourceHelper.GetString("CClickToAdd") +
        ResourceHelper.GetString("CDotDot") +
        ResourceHelper.GetString("CDotUndoEsc");
      }
    }

    public virtual void FillMenu()
    {
    }

    // Event hanler
    public void Menu_BarSelectionEnd(object sender, EventArgs e)
    {
      // Nothing selected means nothing happens.
      if (this.selectedObj.Count <= 0) return;
      ToolStack toolStack = Document.ToolStack;
      if (toolStack != null)
      {
        // Finish runs before the pop and its result is unused; the stack receives LeaveObject's
        // result.
        Tool.Result rc = Finish(true);
        Tool dummy = toolStack.Pop(LeaveObject());
      }
    }
  } // class CadToolSelectElements
  //*********************************************************************
  public class CadToolSelectPlanes : CadToolNestable
  {
    /// <summary>
    /// When true, Shift does not enable add mode, and the status text prompts for one bar surface.
    /// </summary>
    private bool singleSelection;
    //
    public List<PlanePN> selectedPln = new List<PlanePN>();
    public string statusText = "";
    public string statusTodo = "";

    //
    public CadToolSelectPlanes(Document doc, BFoil foil, Tool calledTool, string undoText, Cursor cursor)
    : base(doc, foil, undoText, calledTool, cursor, null)
    {
      // Plain assignment, so any flags from the base constructor are replaced.
      this.flags = ToolFlags.RetainTransformationCS;
    }

    public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
    {
      if (e.KeyCode == Keys.Return)
      {
        return LeaveObject();
      }

      if (e.KeyCode == Keys.ShiftKey)
      {
        if (singleSelection == false)
        {
          this.ShiftSelectionActive = true; return Tool.Result.GoOn;
        }
      }

      if (e.KeyCode == Keys.Escape)
      {
        // Escape only deactivates the calling tool; selectedPln is left as it is.
        if (CalledTool != null) { CalledTool.OnDeactivate(); }
      }

      return base.OnKeyDown(sender, e, viewMap);
    }

    public override Tool.Result OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
    {
      this.ShiftSelectionActive = false;
      return base.OnKeyUp(sender, e, viewMap);
    }

    public override Tool.Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
    {
      {
        base.OnMouseUp(sender, e, viewMap, contextMenu);
      }

      if (e.Button == MouseButtons.Right)
      {
        if (contextMenu != null)
        {
          // The menu is stored but nothing is added to it here.
          this.menu = contextMenu;
        }
      }
      return Tool.Result.GoOn;
    }

    public override void Menu_ExitClick(object sender, EventArgs e)
    {
      base.Menu_ExitClick(sender, e);
      Tool dummy = this.Document.ToolStack.Pop(Tool.Result.Abort);
    }

    protected Tool.Result AddSelectedObject(bool multiSelect, PlanePN pln)
    {
      // Two planes count as the same when the new point lies within 0.0001 of the stored plane and
      // the normals point the same way (dot product within 0.0001 of 1); a plane with the opposite
      // normal (dot −1) becomes a separate entry.
      int found = -1;

      // prevent multiple entries
      for (int i = 0; i < this.selectedPln.Count; i++)
      {
        if (this.selectedPln[i].DistanceToPointAbs(pln.Point) < 0.0001)
        {
          if (Util.Abs(Vector3.DotProduct(this.selectedPln[i].Normal, pln.Normal) - 1) < 0.0001)
          {
            found = i;
            break;
          }
        }
      }
      if (found >= 0)
      {
        this.selectedPln.RemoveAt(found); // wenn bereits drin: toggle
      }
      else
      {
        // wenn noch nicht drin: standardmaessig Ersetzen, es sei denn multiSelect==true
        // multiple selection
        if (this.SelectionCount != 0 && this.selectedPln.Count >= this.SelectionCount && multiSelect)
        {
          // At the limit, a shift-click replaces the last plane, e.g. [P1, P2] with limit 2
          // becomes [P1, P3].
          this.selectedPln.RemoveAt(this.selectedPln.Count - 1);
          this.selectedPln.Add(pln);
        }
        else if (multiSelect)
        {
          this.selectedPln.Add(pln);
        }
        else
        {
          this.selectedPln.Clear();
          this.selectedPln.Add(pln);
        }
      }
      // Fires after any change, including removal, then refreshes the cursor display.
      FireOnSelectedObject(this, new ToolEventSenderArgs(pln));

      ////////////
      CursorNCPosition();
      ////////////

      return Tool.Result.GoOn;

    } // AddSelectedPlane

    /// <summary>
    /// Rebuilds the cursor's plane display from scratch: each plane's triangle list (held in its
    /// point Tag) gets the plane's source object as each triangle's Tag. Planes without triangles
    /// are skipped, and nothing happens unless the cursor is a Cursor3dSelectBar.
    /// </summary>
    void CursorNCPosition()
    {
      global::DortaRo.Elements.BarTools.Cursor3dSelectBar curs = this.Cursor as global::DortaRo.Elements.BarTools.Cursor3dSelectBar;
      if (curs == null) return;
      curs.ClearPlanes();
      foreach (PlanePN pn in this.selectedPln)
      {
        Triangle3List tri = pn.Point.Tag as Triangle3List;
        if (tri != null)
        {
          foreach (Triangle3 s in tri)
          {
            s.Tag = pn.Tag;
          }
          curs.AddPlane(tri);
        }
      }
    }

    protected override Tool.Result TransferPoint(Vector3 point)
    {
      try
      {
        Object obj;

        // obj receives the object the plane was snapped from; no plane means the click is ignored.
        PlanePN pln = SnapPlanePN(out obj);
        if (pln == null)
        {
          return Tool.Result.GoOn;
        }
        // Lines and guides get triangles built along the line, AEC elements use the surface under
        // the cursor, and any other source is ignored.
        if (obj is Line3)
        {
          Line3 line = obj as Line3;
          pln.Point.Tag = CreateTrianglesFromLine(line, pln, point);
        }
        else
          if (obj is BGuide3D)
          {
            BGuide3D guide = obj as BGuide3D;
            Line3 line = new Line3(guide.P1, guide.P2);
            pln.Point.Tag = CreateTrianglesFromLine(line, pln, point);
          }
          else if (obj is AECElement)
          {
            Triangle3List tri = Cursor3dUniversal.SurfaceUnderCursor(this, point);
            if (tri == null)
            {
              return Tool.Result.GoOn;
            }
            pln.Point.Tag = tri;
          }
          else
          {
            return Tool.Result.GoOn;
          }
        // The source object travels with the plane and is later copied onto its triangles.
        pln.Tag = obj;
        return AddSelectedObject(this.ShiftSelectionActive, pln);
      }
      catch (Exception ex)
      {
        // Any failure is logged with its stack trace and the click is ignored.
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        return Tool.Result.GoOn;
      }
    }

    public override void OnDeactivate()
    {
      CadToolNestable parent = this.Parent;
      // The parent tool is told the sub-tool was canceled before base deactivation runs.
      if (parent != null) parent.SubToolCanceled();
      base.OnDeactivate();
    }

    public override void SetStatusbarText()
    {
      base.SetStatusbarText();

      string todoText = "";
      // Unlike CadToolSelectElements, a null statusTodo is also treated as empty here.
      if (this.statusTodo == null || this.statusTodo.Length < 1)
      {
        if (singleSelection == false)
        {
          todoText = ResourceHelper.GetString("CSelectSurface");
        }
        else
        {
          todoText = ResourceHelper.GetString("CSelectBarSurface");
        }
      }
      else
      {
        todoText = this.statusTodo;
      }

      if (singleSelection)
      {
        Application.StatusbarText =
        this.statusText +
        ResourceHelper.GetString("CDotDotDot") +
        todoText +
        ResourceHelper.GetString("CDotDot") +
        ResourceHelper.GetString("CClickToAccept");
      }
      else
      {
        Application.StatusbarText =
        this.statusText +
        ResourceHelper.GetString("CDotDotDot") +
        todoText +
        ResourceHelper.GetString("CDotDot") +
        ResourceHelper.GetString("CClickToAdd") +
        ResourceHelper.GetString("CDotDot") +
        ResourceHelper.GetString("CClickToAccept");
      }
    }

    public bool SingleSelection
    {
      get { return this.singleSelection; }
      set { this.singleSelection = value; }
    }
  } // class CadToolSelectPlanes
}
