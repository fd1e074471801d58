/*
 * Lets the user pick lines by drawing a segment across them with two clicks. The first click in
 * TransferPoint fixes line.p1 and snaps a line there, mouse moves drag line.p2 to the pointer, and
 * the second click snaps a line at the end, adds the base lines the segment crosses via
 * GetCrossedLines, and leaves the tool. The result stays in selectedObjects for the parent, which
 * ToolLineSelect merges in OnDataReceived. Step tracks which click comes next and also gates
 * GetCrossedLines.
 */
using System;
using System.Text;
using Brivelin.CyCore.Tools;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.PlugIns.Graphics2D.Objects;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.PlugIns.Graphics2D.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath.Geo3D;
using Brivelin.AECPlus.Tools;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PlugIns;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.Graphics2D.Tools
{
    class ToolLineSelectOverLine : ToolLineNestable
    {
        #pragma warning disable 0414
        
        /// <summary>
        /// True when Return ended the tool, reset to false when a second click ends it.
        /// </summary>
        public bool endedByReturn = false;
        /// <summary>
        /// Segment being drawn; ModifyCursorOnReplace hands it to the cursor, and the mouse and
        /// click handlers move its end points.
        /// </summary>
        Line3 line = new Line3();
        /// <summary>
        /// Lines picked in one drag; cleared at each first click.
        /// </summary>
        public BaseObjectCollList selectedObjects = new BaseObjectCollList();
        public string statusText = A.UN.L(4337);
        
        public ToolLineSelectOverLine(Document doc, BFoil foil, string undoText, Cursor cursor) : base(doc, foil, undoText, cursor, null)
        {
            try
            {
                flags = ToolFlags.UndoOnStop;

                // With no cursor given, a new CursorLineSelect gets exactly the line and plane
                // flags; a given cursor, expected to be a CursorLineSelect, keeps its flags with
                // line and plane added.
                if (cursor == null)
                {
                    Cursor = new CursorLineSelect(this);
                    ((CursorLineSelect)Cursor).cursorFlags = 
                                CursorLineSelectFlags.line |
                                CursorLineSelectFlags.plane;
                }
                else
                {
                    
                    ((CursorLineSelect)cursor).cursorFlags |= 
                                CursorLineSelectFlags.line |
                                CursorLineSelectFlags.plane;
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Returns the base lines of the start view's foil that the drawn segment crosses. A plane
        /// is built through crossLine.p1 containing both the segment direction and the view ray, so
        /// it stands edge-on to the screen along the segment. Each line's ray is intersected with
        /// that plane, and the hit must lie within the line and also on the drawn segment. Outside
        /// a 2D view map and 2D view manager the list stays empty.
        /// </summary>
        BaseObjectCollList GetCrossedLines(Line3 crossLine)
        {
            try
            {
                BaseObjectCollList crossed = new BaseObjectCollList();

                if (CurrentViewMap is ViewMap2D)
                {

                    Ray viewRay = ((ViewMapGeo)CurrentViewMap).GetViewRay(crossLine.p1);
                    
                    Vector3 N = Vector3.CrossProduct(Vector3.Normalize(crossLine.p2 - crossLine.p1), viewRay.direction);
                    PlanePN pp = new PlanePN(crossLine.p1, N);
                    
                    if (CurrentViewMap.ViewMan is ViewMan2D)
                    {
                        foreach (BaseObject O in ((BGroup)StartViewMap.ViewFoil).BaseObjectList)
                        {
                            // Lines are collected only once the first point is set; at Step 0
                            // nothing is added.
                            if (Step == 1)
                            {
                                BaseLine bl = O as BaseLine;
                                if (bl != null)
                                {
                                    RayXYZ rxyz = new RayXYZ(true, bl.StartPoint, bl.EndPoint);
                                    double l = rxyz.GetLambdaInterSection(pp);
                                    Vector3 pInt = (rxyz.Org + rxyz.Dir * l);

                                    // The bounds accept l from just above zero up to the line's
                                    // length measured in units of Dir, so a hit at l = 0 is
                                    // skipped.
                                    if ((l > 1e-5) & (l < (bl.EndPoint - bl.StartPoint).Length / rxyz.Dir.Length))
                                    {
                                        if (crossLine.OnLineSegment(pInt))
                                        {
                                            crossed.Add(bl);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                return crossed;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                // On any error the caller gets an empty list, so the second click adds no crossed
                // lines.
                return new BaseObjectCollList();
            }
        }
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            try
            {
                base.ModifyCursorOnReplace(viewMap);
                CursorLineSelect cursor = Cursor as CursorLineSelect;
                if (cursor == null) return;
                cursor.ClearLines();
                cursor.AddLine(line);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        public override Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            try
            {
                if (e.KeyCode == Keys.Return)
                {
                    endedByReturn = true;
                    return LeaveObject();
                }
                return base.OnKeyDown(sender, e, viewMap);
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.GoOn;
            }
        }
        public override Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            try
            {

                // The free end follows the pointer using 0 for GetInterPoint, where the clicks
                // pass 0.005.
                line.p2 = GetInterPoint(0);
                return base.OnMouseMove(sender, e, viewMap);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.GoOn;
            }
        }
        protected override Result TransferPoint(Vector3 point)
        {
            try
            {
                Result result = base.TransferPoint(point);
                double ol = 0.005;

                
                // First click: start a fresh selection, advance Step so GetCrossedLines will run,
                // and fix the segment's start.
                if (Step == 0)
                {
                    selectedObjects.Clear();

                    Step++;
                    line.p1 = GetInterPoint(ol);
                    
                    BaseLine bLP1 = SnapBaseLineComponents(point);
                    if (bLP1 != null)
                    {
                        selectedObjects.Add(bLP1);
                        
                    }
                    return Result.GoOn;
                }
                else
                {
                    endedByReturn = false;
                    // Second click: fix the end point and add the line snapped there; crossed
                    // lines already present are then skipped.
                    line.p2 = GetInterPoint(ol);

                    
                    BaseLine bLP2 = SnapBaseLineComponents(point);
                    if (bLP2 != null)
                    {
                        selectedObjects.Add(bLP2);
                    }
                    
                    foreach (BaseObject bO in GetCrossedLines(new Line3(line.p1, line.p2)))
                    {
                        if (!selectedObjects.Contains(bO))
                        {
                            selectedObjects.Add(bO);
                        }
                    }
                    
                    // Without a CursorLineSelect the tool returns GoOn and stays open with its
                    // selection filled; otherwise the drawn segment is cleared from the cursor and
                    // the tool is left.
                    CursorLineSelect cursor = Cursor as CursorLineSelect;
                    if (cursor == null)
                    {
                        return Result.GoOn;
                    }
                    cursor.ClearLines();
                    return LeaveObject();
                }
            }

            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.GoOn;
            }
        }
        public override void Menu_ExitClick(object sender, EventArgs e)
        {
            base.Menu_ExitClick(sender, e);
            Document.ToolStack.Pop(Result.Exit);
        }
        public override void SetStatusbarText()
        {
            base.SetStatusbarText();

            // The prompt differs between waiting for the first point and waiting for the second.
            if (Step == 0)
            {
                Application.StatusbarText = statusText + "" + ResourceHelper.GetString(A.UN.L(4101))  + ResourceHelper.GetString(A.UN.L(4235));
            }
            else if (Step > 0)
            {
                Application.StatusbarText =  statusText + "" + ResourceHelper.GetString(A.UN.L(4101)) + ResourceHelper.GetString(A.UN.L(4288))  ;
            }
        }
    }
}
