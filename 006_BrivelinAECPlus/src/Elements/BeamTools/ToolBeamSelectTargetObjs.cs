/*
 * A beam selection tool that collects beams and planes picked with the cursor. TransferPoint first
 * tries to snap a beam at the point; if none is found, it tries to snap a plane. It stores picked
 * planes as BGuide3D objects in selectedObj through AddSelectedPlane. Each plane carries a tag
 * chain: the guide's Tag holds the PlanePN, whose Point.Tag holds the Triangle3List and whose Tag
 * holds the snapped Line3 or BGuide3D. These tags must be set before AddSelectedPlane runs,
 * because AddSelectedPlane ends by calling RefreshCursor, which reads the chain back to rebuild
 * what the cursor shows.
 */
using System;
using System.Text;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;


using Brivelin.CyCore;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics3D;

using Brivelin.PrilaZo.Configuration;

using Brivelin.MeltaBex;

using Brivelin.CyAEC.Collections;

using Brivelin.CyNcStruct.Lib3D;

using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Tools;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    public class ToolBeamSelectTargetObjs : ToolBeamSelect
    {
        #region constructors
        public ToolBeamSelectTargetObjs(Document doc, BFoil foil, string undoText, Cursor cursor, TypeList selTypeList)
            : base(doc, foil, undoText, cursor, selTypeList)
        {
            flags = ToolFlags.flag_locked;

            // A CursorBeamSelect is built here only when no cursor is passed in. Any other cursor
            // is left to the base constructor.
            if (cursor == null)
            {
                CursorBeamSelect c = new CursorBeamSelect(this);
                c.cursorFlags = CursorBeamSelectFlags.boxed | CursorBeamSelectFlags.boxArrow | CursorBeamSelectFlags.plane;
                this.cursor = c;
            }
        }



        #endregion
        #region Methods
        /// <summary>
        /// Rebuilds the cursor's target beams and planes from scratch out of selectedObj on every
        /// call, so anything removed from the selection also disappears from the cursor. Does
        /// nothing if the cursor is not a CursorBeamSelect.
        /// </summary>
        protected override void RefreshCursor()
        {
            CursorBeamSelect curs = this.Cursor as CursorBeamSelect;
            if (curs == null) return;

            curs.ClearTargetBeams();
            curs.ClearPlanes();

            foreach (BaseObject o in selectedObj)
            {


                AECNcNodeElement b = o as AECNcNodeElement;

                if (b != null)
                {
                    curs.AddTargetBeam(new TargetBeam(b));

                }

                // Each selected object is tested for both types on its own. A guide is drawn only
                // when every link in the Tag chain set by TransferPoint is present.
                BGuide3D g3 = o as BGuide3D;
                if (g3 != null)
                {
                    PlanePN pln = g3.Tag as PlanePN;
                    if (pln != null)
                    {
                        Triangle3List p3l = pln.Point.Tag as Triangle3List;
                        if (p3l != null)
                        {
                            // Every triangle receives the plane's tag, which is the snapped Line3
                            // or BGuide3D, so each triangle points back to its source.
                            foreach (Triangle3 t in p3l)
                            {
                                t.Tag = pln.Tag;
                            }
                            curs.AddPlane(p3l);
                        }
                    }

                }

            }
        }

        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            string todo = "";
            // A non-empty statusTodo replaces the default prompt. With a SelectionCount other than
            // 1, one more resource text and a second button hint are appended.
            if (statusTodo.Length < 1)
            {
                todo = ResourceHelper.GetString(Resource.strBeamSelectTargetBeams);
            }
            else
            {
                todo = statusTodo;
            }
            if (SelectionCount == 1)
            {
                Brivelin.CyCore.Application.StatusbarText = this.statusText + ResourceHelper.GetString(Resource.strSelect)
                    + todo + ResourceHelper.GetString(Resource.strButtonText)
                    + ResourceHelper.GetString(Resource.strContextMenu);
            }
            else
            {
                Brivelin.CyCore.Application.StatusbarText = this.statusText + ResourceHelper.GetString(Resource.strSelect)
                    + todo + ResourceHelper.GetString(Resource.strButtonText) + ResourceHelper.GetString(Resource.strMarius20)
                    + ResourceHelper.GetString(Resource.strButtonText) + ResourceHelper.GetString(Resource.strContextMenu);
            }
        }

        /// <summary>
        /// Tries beam snapping before plane snapping, and returns Result.Abort on every path,
        /// including when nothing was snapped.
        /// </summary>
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            AECNcNodeElement bough = SnapBeamComponents(point);

            if (bough != null)
            {
                // The bough's Tag receives a clone of the picked point before the element is added
                // to the selection.
                bough.Bough.Tag = point.Clone() as Vector3;
                AddSelectedObject(this.ShiftSelectionActive, bough);
            }
            else
            {
                object o;
                PlanePN pln = this.SnapPlanePN(out o);
                if (pln == null) return Result.Abort;

                // The snapped line is treated as a ray and intersected with the view ray through
                // currentPoint. The line is then reset to length 10, centred on the hit. Example:
                // direction (2,0,0) and hit (1,1,0) give p1 = (6,1,0) and p2 = (-4,1,0). If there
                // is no intersection, the line keeps its endpoints. Because o is l3, the snapped
                // object itself is changed.
                if (o is Line3)
                {
                    Line3 l3 = o as Line3;
                    System.Drawing.Point pt = base.CurrentViewMap.WCtoDC(currentPoint);
                    Ray r = ((ViewMapGeo)base.CurrentViewMap).GetViewRay(pt);
                    RayXYZ viewRay = new RayXYZ(false, r.origin, r.direction);
                    RayXYZ ray = new RayXYZ(true, l3.p1, l3.p2);
                    Vector3 newPoint = RayXYZ.InterSectionTwoRays(ray, viewRay);
                    if (newPoint != null)
                    {
                        double lenV = 10;
                        Vector3 v = Vector3.Normalize(ray.Dir) * 0.5 * lenV;
                        l3.p1.CopyValuesFrom(newPoint + v);
                        l3.p2.CopyValuesFrom(newPoint - v);
                    }
                    pln.Point.Tag = CreateTrianglesFromLine(l3, pln, point);
                    pln.Tag = o;
                    AddSelectedPlane(this.ShiftSelectionActive, pln, l3);
                }
                else if (o is BGuide3D)
                {
                    BGuide3D bg3 = o as BGuide3D;
                    Line3 l3 = new Line3(bg3.P1, bg3.P2);
                    pln.Point.Tag = CreateTrianglesFromLine(l3, pln, point);
                    pln.Tag = o;

                    Tool.Result res = AddSelectedPlane(this.ShiftSelectionActive, pln, l3);
                }
            }
            return Result.Abort;
        }


        /// <summary>
        /// Wraps the plane in a new BGuide3D on a Plane through l3.p1 with the plane's normal. The
        /// guide's Tag is set to the PlanePN so that RefreshCursor can find its triangles.
        /// </summary>
        protected Tool.Result AddSelectedPlane(bool multiSelect, PlanePN pln,Line3 l3)
        {
            Plane p = new Plane(pln.Normal, l3.p1);

            BGuide3D g3 = new BGuide3D(this.document, null, l3.p1, l3.p2,false,p);
            g3.Tag = pln;
                
            int nIndex = -1;
            // Looks for an existing guide whose P1 and P2 both lie within 0.0001 of the new
            // guide's P1 and P2, in the same order. A match means the pick is removed from the
            // selection, so picking the same line twice deselects it. Reversed endpoints do not
            // match.
            for (int i = 0; i < this.selectedObj.Count; i++)
            {
                BGuide3D bg3 = this.selectedObj[i] as BGuide3D;
                if (bg3 != null)
                {
                    if (bg3.P1.GetDistanceTo(g3.P1) < 0.0001)
                    {
                        if (bg3.P2.GetDistanceTo(g3.P2) < 0.0001)
                        {
                            nIndex = i;
                            break;
                        }
                    }
                }
            }
            if (nIndex >= 0)
            {
                this.selectedObj.RemoveAt(nIndex);
            }
            else
            {
                // When SelectionCount is non-zero, the selection is full and multiSelect is on,
                // the last entry is replaced. Example: with SelectionCount 2 and two items
                // selected, a shift pick swaps out the second item. When SelectionCount is 0,
                // there is no cap here.
                if (SelectionCount != 0 && this.selectedObj.Count >= SelectionCount && multiSelect)
                {
                    this.selectedObj.RemoveAt(this.selectedObj.Count - 1);
                    int i = this.selectedObj.Add(g3);
                }
                else if (SelectionCount == 0 && multiSelect)
                {
                    int j = this.selectedObj.Add(g3);
                }
                else if (multiSelect)
                {
                    int j = this.selectedObj.Add(g3);
                }
                else
                {
                    // Without multiSelect the selection becomes just this guide.
                    this.selectedObj.Clear();
                    int j = this.selectedObj.Add(g3);
                }
            }
            // The event fires with the PlanePN for both additions and removals, before the cursor
            // is rebuilt.
            FireOnSelectedObject(this, new Brivelin.AECPlus.Tools.ToolEventSenderArgs(pln));

            RefreshCursor();
            return Result.Abort;
        }

       
        
        #endregion
     

        
    }
}
