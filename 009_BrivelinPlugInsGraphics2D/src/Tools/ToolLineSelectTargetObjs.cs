/*
 * Selects target lines and planes by clicking and shows them in a CursorLineSelect. A click first
 * looks for a line through SnapBaseLineComponents; failing that, it snaps a plane and records the
 * snapped Line3 or BGuide3D edge with it. AddSelectedPlane wraps the plane in a new BGuide3D, then
 * toggles it in selectedObj or adds it, honouring SelectionCount and multi-select, and
 * RefreshCursor rebuilds the cursor from the selection. Data is chained through tags: the guide's
 * Tag holds the plane, the plane's Tag holds the snapped object, and for guide edges the plane
 * point's Tag holds triangles. Errors are logged, and the tool keeps returning GoOn.
 */
using System;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.AECPlus.Tools;
using Brivelin.PlugIns.Graphics2D.Cursors;
using Brivelin.CyCore.Guides;


namespace Brivelin.PlugIns.Graphics2D.Tools
{
    //******************************************************
	public class ToolLineSelectTargetObjs : ToolLineSelect
	{
        #region Construction/Destruction

		//*******************************************
		public ToolLineSelectTargetObjs(Document doc, BFoil foil, 
			string undoText,	Cursor cursor, TypeList selTypeList) 
			: base(doc, foil, undoText, cursor, selTypeList)
		{
			// Replaces whatever flags the base constructor set.
			flags = ToolFlags.Target;

			// A cursor is built only when none was passed, set to show both lines and planes.
			if (cursor == null)
			{
                CursorLineSelect c = new CursorLineSelect(this);

                c.cursorFlags = CursorLineSelectFlags.line | CursorLineSelectFlags.plane;

				this.cursor = c;                
			}
		}

        #endregion

        //*******************************************************
        protected override void RefreshCursor()
        {
            try
            {
                CursorLineSelect cur = base.Cursor as CursorLineSelect;

                if (cur == null)
                    return;

                // Both lists are emptied first, so the cursor mirrors the current selection and
                // entries toggled off disappear.
                cur.ClearTargetLines();
                cur.ClearPlanes();

                IIBaseObjectEnumerator enumerator = selectedObj.GetEnumerator();

                while (enumerator.MoveNext())
                {
                    BaseObject o = (BaseObject)enumerator.Current;

                    BaseLine l = o as BaseLine;

                    if (l != null)
                    {
                        cur.AddTargetLine(new TargetLine(l));
                    }
                    else
                    {
                        // Objects that are neither BaseLines nor guides are skipped.
                        BGuide3D g = o as BGuide3D;
				        if (g != null)
				        {
                            // AddSelectedPlane stores this PlanePN in the guide's Tag.
                            PlanePN pln = g.Tag as PlanePN;
					        if (pln != null)
					        {
						        // Triangles are attached in TransferPoint when the snapped object
						        // was a BGuide3D. Without them, the guide's edge is shown as a
						        // line.
						        Triangle3List tl3 = pln.Point.Tag as Triangle3List;
						        if (tl3 != null)
						        {
                                    foreach (var t3 in tl3)
		                            {
			                            // Each triangle carries the plane's snapped object.
			                            t3.Tag = pln.Tag;
                                    }
                                    cur.AddPlane(tl3);
						        }
                                else
                                {
                                    cur.AddLine(new Line3(g.P1, g.P2));
                                }
                            }
				        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        //*******************************************
        public override void SetStatusbarText()
        {
            base.SetStatusbarText();

            string todo = "";
            // An empty statusTodo falls back to the resource text.
            if (statusTodo.Length < 1)
                todo = ResourceHelper.GetString("msQuitWithRightSidebutton");
            else
                todo = statusTodo;

            // With exactly one allowed selection, only the new-point hint is added. Otherwise the
            // add hint comes before it.
            if (SelectionCount == 1)
            {
                Application.StatusbarText = statusText + ResourceHelper.GetString("MightyCursor") + todo
                    + ResourceHelper.GetString("EqualSign") + ResourceHelper.GetString("msAddNewPoint");
            }
            else
            {
                Application.StatusbarText = statusText + ResourceHelper.GetString("MightyCursor") + todo
                    + ResourceHelper.GetString("EqualSign") + ResourceHelper.GetString("msAdd")
                    + ResourceHelper.GetString("EqualSign") + ResourceHelper.GetString("msAddNewPoint");
            }
        }

        //*******************************************
		protected override Tool.Result TransferPoint(Vector3 point)
		{
            try
            {
                // Lines take priority, so a found line skips the plane lookup.
                BaseLine line = SnapBaseLineComponents(point);

                if (line != null)
                    AddSelectedObject(ShiftSelectionActive, line);
                else
                {
                    object obj = null;
                    PlanePN plane = SnapPlanePN(out obj);
                    
                    // With neither a line nor a plane under the point, the click is ignored.
                    if (plane == null)
                        return Tool.Result.GoOn;

                    if (obj is Line3)
                    {
                        Line3 l3 = obj as Line3;
                        
                        // The snapped object is kept on the plane so RefreshCursor can tag the
                        // triangles with it.
                        plane.Tag = obj;
                        
                        AddSelectedPlane(ShiftSelectionActive, plane, l3);
                    }
                    else if (obj is BGuide3D)
                    {
                        BGuide3D g3 = obj as BGuide3D;
                        Line3 l3 = new Line3(g3.P1, g3.P2);
                        // Triangles built from the guide edge, the plane and the click point are
                        // stored on the plane's point for RefreshCursor.
                        plane.Point.Tag = CreateTrianglesFromLine(l3, plane, point);
                        
                        plane.Tag = obj;

                        Tool.Result res = AddSelectedPlane(ShiftSelectionActive, plane, l3);
                    }
                }
             
                // Every click result is GoOn, so clicking never finishes the tool.
                return Tool.Result.GoOn;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return Tool.Result.GoOn;
            }
		}

        //*******************************************
        protected Tool.Result AddSelectedPlane(bool multiSelect, PlanePN pln, Line3 l3)
        {
            try
            {
                // The plane passes through the edge's first point with the snapped plane's normal.
                Plane p = new Plane(pln.Normal, l3.p1);

                BGuide3D guide = new BGuide3D(document,
                    null, l3.p1, l3.p2, true, p);

                // RefreshCursor reads this link back to find the plane.
                guide.Tag = pln;

                int index = -1; //to remove selection when click second time

                // A new guide is made on every click, so identity is judged by endpoints within
                // 0.0001 in the same order. Clicking the same edge again removes it.
                for (int i = 0; i < selectedObj.Count; i++)
                {
                    BGuide3D g3 = selectedObj[i] as BGuide3D;
                    if(g3 != null)
                        if(g3.P1.GetDistanceTo(guide.P1) < 0.0001)
                            if(g3.P2.GetDistanceTo(guide.P2) < 0.0001)
                            {
                                index = i;
                                break;
                            }
                }

                if (index >= 0)     //toggle the selection
                    selectedObj.RemoveAt(index);
                else
                {
                    // When the limit is reached in multi-select, the last entry is replaced. For
                    // example, with SelectionCount 2 and two entries, a third click drops the
                    // second and adds the new one.
                    if ((SelectionCount != 0) && (selectedObj.Count >= SelectionCount) && multiSelect)
                    {
                        //last selected item->index = selectedObj.Count - 1
                        selectedObj.RemoveAt(selectedObj.Count - 1);
                        
                        int ix = selectedObj.Add(guide);
                    }
                    
                    else
                    {
                        // Both multi-select branches simply append. Without multi-select, the
                        // selection is replaced by the new guide.
                        if (SelectionCount == 0 && multiSelect)
                        {
                            int ix = selectedObj.Add(guide);
                        }
                        else if (multiSelect)
                        {
                            int ix = selectedObj.Add(guide);
                        }
                        else
                        {
                            selectedObj.Clear();
                            int ix = selectedObj.Add(guide);
                        }
                    }
                }

                // The event fires with the plane even when the click removed it from the
                // selection.
                FireOnSelectedObject(this, new ToolEventSenderArgs(pln));

                RefreshCursor();

                return Tool.Result.GoOn;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return Tool.Result.GoOn;
            }
        }      
	}
}
