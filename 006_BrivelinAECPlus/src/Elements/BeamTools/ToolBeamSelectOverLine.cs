/*
 * Collects beams along a line drawn with two picks, for ToolBeamSelect to merge into its
 * selection. The first pick clears foundObj, sets the line start and adds any beam snapped there.
 * While the mouse moves, the line end follows the pointer, and ModifyCursorOnReplace draws nLine
 * on the cursor. The second pick fixes the end and adds a snapped beam. It then adds every beam
 * found by SelectBeamsOnLine that is not already listed, and the tool leaves. Each found beam
 * carries its hit point in Bough.Tag.
 */
using System;
using System.Windows.Forms;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Tools;
using Brivelin.CyCore;
using Application = Brivelin.CyCore.Application;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using SL=A.SL;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    /// <summary>
    /// Summary description for ToolBeamSelectOverLine.
    /// </summary>
    internal class ToolBeamSelectOverLine : ToolNestable
    {

        /// <summary>
        /// Set by Return and cleared again by the second pick, which leaves the tool on its own.
        /// </summary>
        public bool isDone = false;
        /// <summary>
        /// Rubber-band line: p1 comes from the first pick, and p2 follows the pointer until the
        /// second pick fixes it.
        /// </summary>
        Line3 nLine = new Line3();
        public BaseObjectCollList foundObj = new BaseObjectCollList();
        public string statusText = SL.L(215929);

        public ToolBeamSelectOverLine(Document doc, BFoil foil, string undoText, Cursor cursor) : base(doc, foil, undoText, cursor, null) 
        {
            try
            {
                this.flags = ToolFlags.duplicate;
                // A supplied cursor, such as the one ToolBeamSelect passes, is shared, so the line
                // and cross flags are ORed into its flags instead of replacing them.
                if (cursor == null)
                {
                    CursorBeamSelect curs = new CursorBeamSelect(this);
                    curs.cursorFlags = CursorBeamSelectFlags.boxed | CursorBeamSelectFlags.boxArrow | CursorBeamSelectFlags.line | CursorBeamSelectFlags.cross;
                    this.cursor = curs;
                }
                else
                {
                    (cursor as CursorBeamSelect).cursorFlags |= CursorBeamSelectFlags.line | CursorBeamSelectFlags.cross;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }



        internal BaseObjectCollList SelectBeamsOnLine(Line3 line)
        {
            try
            {
                BaseObjectCollList baseObjectCollList = new BaseObjectCollList();

                // In 2D views, the plane through p1 spanned by the line direction and the view
                // direction is what projects onto the drawn line, so beams are tested against that
                // plane.
                if (this.CurrentViewMap is ViewMap2D)
                {
                    Matrix34 matrix = null;
                    Vector3 boxSize = null;
                    Ray viewRay = (this.CurrentViewMap as ViewMapGeo).GetViewRay(line.p1);
                    Vector3 direction = Vector3.CrossProduct(Vector3.Normalize(line.p2 - line.p1), viewRay.direction);
                    PlanePN planePN = new PlanePN(line.p1, direction);

                    if ((this.CurrentViewMap as ViewMap2D).ViewMan is ViewManTopView)
                    {
                        // Top view: each beam that yields box parameters is tested along its box X
                        // axis.
                        foreach (BaseObject obj in (foil as BGroup).BaseObjectList)
                        {
                            AECNcNodeElement aECNcNodeElement = obj as AECNcNodeElement;
                            if (aECNcNodeElement != null && aECNcNodeElement.GetBoxParameter(out matrix, out boxSize))
                            {
                                RayXYZ right = RayXYZ.GetXAxis(matrix, boxSize.x);
                                double lambdaInterSection = right.GetLambdaInterSection(planePN);
                                Vector3 point = right.Org + right.Dir * lambdaInterSection;
                                // The hit must lie ahead of the axis origin, within boxSize.x
                                // measured as lambda times the axis length, and on the drawn
                                // segment. For example, with a unit axis and boxSize.x 4000,
                                // lambda 1500 qualifies if the point is on the segment, but lambda
                                // 5000 does not.
                                if (lambdaInterSection > 1e-05 && lambdaInterSection * right.Dir.Length < boxSize.x && line.OnLineSegment(point))
                                {
                                    ((aECNcNodeElement).Bough).Tag = point;
                                    baseObjectCollList.Add(aECNcNodeElement);
                                }
                            }
                        }
                    }
                    else if ((this.CurrentViewMap as ViewMap2D).ViewMan is ViewManSection)
                    {
                        // Section view uses IsPiercing against the line itself; v is reused across
                        // the loop, so each tag is set to a new Vector3 built from it.
                        Vector3 v = new Vector3();
                        foreach (BaseObject obj in (foil as BGroup).BaseObjectList)
                        {
                            AECNcNodeElement aECNcNodeElement2 = obj as AECNcNodeElement;
                            if (aECNcNodeElement2 != null && aECNcNodeElement2.IsPiercing(line, ref v))
                            {
                                (aECNcNodeElement2.Bough).Tag = new Vector3(v);
                                baseObjectCollList.Add(aECNcNodeElement2);
                            }
                        }
                    }
                }
                else
                {
                    // Outside 2D views the same piercing test applies; 2D views that are neither
                    // top nor section views return an empty list.
                    Vector3 v = new Vector3();
                    foreach (BaseObject obj in (foil as BGroup).BaseObjectList)
                    {
                        AECNcNodeElement aECNcNodeElement3 = obj as AECNcNodeElement;
                        if (aECNcNodeElement3 != null && aECNcNodeElement3.IsPiercing(line, ref v))
                        {
                            (aECNcNodeElement3.Bough).Tag = new Vector3(v);
                            int num = baseObjectCollList.Add(aECNcNodeElement3);
                        }
                    }
                }
                return baseObjectCollList;
            }
            catch (Exception ex)
            {
                // Any exception is logged and an empty list is returned, so the caller just finds
                // nothing.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return new BaseObjectCollList();
            }
        }

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            // After the cursor is replaced, its lines are reset to the current nLine so the rubber
            // band stays visible.
            CursorBeamSelect cursorBeamSelect = (this.Cursor as CursorBeamSelect);
            if (cursorBeamSelect == null)
            {
                return;
            }
            cursorBeamSelect.ClearLines();
            cursorBeamSelect.AddLine(this.nLine);
        }


        public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {

            if (e.KeyCode == Keys.Return)
            {
                // Return leaves with whatever foundObj already holds; after only the first pick,
                // that is at most the snapped beam.
                this.isDone = true;
                return LeaveObject();
            }
            return base.OnKeyDown(sender, e, viewMap);
        }

        public override Tool.Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            // The line end tracks the pointer with tolerance 0 while the tool waits for the second
            // pick.
            this.nLine.p2 = this.GetInterPoint(0);
            return base.OnMouseMove(sender, e, viewMap);
        }

        //This function is executed after selecting a point
        protected override Tool.Result TransferPoint(Vector3 point)
        {
           
            Tool.Result ret=base.TransferPoint (point);
            // Tolerance passed to GetInterPoint for the fixed line ends, unlike the 0 used while
            // the mouse moves.
            double epsilon=0.005;
            if (this.Step == 0)
            {
                // Every line starts with an empty result list.
                this.foundObj.Clear();
                // Step becomes 1, so the next pick completes the line and the status text switches
                // prompts.
                int help = this.Step; help++; this.Step = help;
                this.nLine.p1 = this.GetInterPoint(epsilon);
                AECNcNodeElement beam=this.SnapBeamComponents(point);
                if(beam!=null)
                {
                    beam.Bough.Tag=new Vector3(point);
                    this.foundObj.Add(beam);
                }
                
                return Tool.Result.GoOn;
            }
            else
            {
                this.isDone = false;
                this.nLine.p2 = this.GetInterPoint(epsilon);
                AECNcNodeElement beam=this.SnapBeamComponents(point);
                if(beam!=null)
                {
                    beam.Bough.Tag=new Vector3(point);
                    this.foundObj.Add(beam);
                }
                // SelectBeamsOnLine sets Bough.Tag on every beam it hits. A snapped beam that also
                // lies on the line therefore ends up tagged with the line hit, while Contains
                // keeps it listed only once.
                foreach (BaseObject b in this.SelectBeamsOnLine(new Line3(this.nLine.p1, this.nLine.p2)))
                {
                    if(!this.foundObj.Contains(b))
                        this.foundObj.Add(b);
                }
                CursorBeamSelect curs= this.Cursor as CursorBeamSelect;
                // Without a CursorBeamSelect, the tool stays active after the second pick instead
                // of leaving.
                if(curs==null)
                    return Tool.Result.GoOn;
                curs.ClearLines();
                return LeaveObject();
            }
        }

        public override void Menu_ExitClick(object sender, EventArgs e)
        {
            base.Menu_ExitClick(sender, e);
            Tool bs = this.Document.ToolStack.Pop(Tool.Result.Exit);
        }

        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            // The prompt depends on whether the line start has already been picked.
            if (this.Step == 0)
            {
                Application.StatusbarText = this.statusText + " " + ResourceHelper.GetString("TT000007");
            }
            else if (this.Step > 0)
            {
                Application.StatusbarText = this.statusText + " " + ResourceHelper.GetString("TT000009");
            }
        }
    }
}
