/*
 * Picks bar elements under the cursor and keeps them in selectedObj, with Shift for
 * multi-selection and a cap set by SelectionCount. TransferPoint snaps a bar, stores the click
 * point on its Bough, then passes the bar to AddSelectedObject. AddSelectedObject updates the
 * list, raises the selection event and redraws the highlight cursor. Enter, the exit menu or
 * Menu_BarSelectionEnd pop the tool off the document's tool stack.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using System;
using System.Windows.Forms;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;

namespace DortaRo.Elements.BarTools
{
    public class BarToolSelect : CadToolNestable
    {
        /// <summary>
        /// Every entry must be a BarNcBaseElement, because RefreshCursor casts each one in its
        /// foreach.
        /// </summary>
        public BaseObjectCollList selectedObj = new BaseObjectCollList();

        /// <summary>
        /// Prefix for the status bar. statusTodo replaces the default "Select entity" hint when it
        /// is not empty.
        /// </summary>
        public string statusText = "";
        public string statusTodo = "";

        public BarToolSelect(Document doc, BFoil foil, Tool calledTool, string undoText, Cursor cursor, TypeList selTypeList)
            : base(doc, foil, undoText, calledTool, cursor, selTypeList)
        {

            // When no cursor is passed, a bar-selection cursor with box and arrow flags is
            // created.
            flags = ToolFlags.NoCursor;
            if (cursor == null)
            {
                this.cursor = new Cursor3dSelectBar(this);
                (this.cursor as Cursor3dSelectBar).cursorFlags = Cursor3dSelectBarFlags.boxed | Cursor3dSelectBarFlags.boxArrow;
            }

        }


        public override Tool.Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            if (e.KeyCode == Keys.Return)
                return LeaveObject();
            // Shift counts only when MultiSelect is on. OnKeyUp clears the flag on any key
            // release, not only Shift.
            if (e.KeyCode == Keys.ShiftKey && MultiSelect)
            {
                ShiftSelectionActive = true;
                return Result.GoOn;
            }

            return base.OnKeyDown(sender, e, viewMap);
        }


        public override Tool.Result OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            ShiftSelectionActive = false;
            return base.OnKeyUp(sender, e, viewMap);
        }

        public override Tool.Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
        {
            Tool.Result mouseupResult = base.OnMouseUp(sender, e, viewMap, contextMenu);
            // A right click with a context menu keeps that menu for FillMenu. GoOn is returned
            // whatever the base returned.
            if (e.Button == MouseButtons.Right && contextMenu != null)
            {
                this.menu = contextMenu;
                FillMenu();
            }
            return Result.GoOn;
        }

        public override void Menu_ExitClick(object sender, EventArgs e)
        {
            base.Menu_ExitClick(sender, e);
            // After the base exit handling, this tool pops itself with Done.
            Tool pop = document.ToolStack.Pop(Result.Done);

        }

        protected void AddSelectedObject(bool multiSelect, BaseObject obj)
        {
            // Clicking an object that is already selected removes it. Otherwise, in multi mode at
            // the cap, the last entry is replaced. Example: SelectionCount 2 with two selected, a
            // Shift-click on a third replaces the second. SelectionCount 0 means no cap. Without
            // multi mode the list is cleared to this one object.
            if (selectedObj.IndexOf(obj) >= 0) // unselect
                selectedObj.Remove(obj);
            else if (SelectionCount != 0 && selectedObj.Count >= SelectionCount && multiSelect != false) // reached max items     
            {
                selectedObj.RemoveAt(selectedObj.Count - 1);
                selectedObj.Add(obj);
            }
            else if (SelectionCount == 0 && multiSelect != false) // all items
            {
                selectedObj.Add(obj);
            }
            else if (multiSelect) // some items
            {
                selectedObj.Add(obj);
            }
            else // single items
            {
                selectedObj.Clear();
                selectedObj.Add(obj);
            }

            // The event fires after removals as well as additions.
            FireOnSelectedObject(this, new ToolEventSenderArgs(obj));
            RefreshCursor();
        }

        protected virtual void RefreshCursor()
        {
            // Only a Cursor3dSelectBar is rebuilt; with any other cursor the highlight is left as
            // it is.
            var bCursor = Cursor as Cursor3dSelectBar;
            if (bCursor == null)
                return;

            bCursor.ClearBars();
            foreach (BarNcBaseElement barNcElement in selectedObj)
                bCursor.AddBar(barNcElement);
        }

        protected override Tool.Result TransferPoint(Vector3 point)
        {
            BarNcBaseElement barEle = SnapBarComponents(point);

            // Important for rebar selection
            if (barEle != null)
            {
                // The clicked point is kept on the bar's Bough for later use. In a 2D view it is
                // replaced by the point where the view ray meets the ray from the element's XY
                // page, if that point exists.
                barEle.Bough.Tag = point.Clone() as Vector3;
                if (CurrentViewMap.ViewMan is ViewMan2D)
                {
                    var page = new NcPage(barEle.Bough, eRefPageTyp.PlaneXY,  false);
                    RayXYZ pageRay = page.GetRay(0, 0);
                    var wcsXY = CurrentViewMap.WCtoDC(point);
                    Ray worldRay = (CurrentViewMap as ViewMapGeo).GetViewRay(wcsXY);
                    RayXYZ vRay = new RayXYZ(false, worldRay.origin, worldRay.direction);
                    Vector3 intersection = RayXYZ.InterSectionTwoRays(pageRay, vRay);
                    if (intersection != (Vector3)null)
                        barEle.Bough.Tag = intersection;
                }

                // Shift being held decides between adding to the selection and replacing it.
                AddSelectedObject(ShiftSelectionActive, barEle);
            }
            return Tool.Result.GoOn;
         }


        public override void SetStatusbarText()
        {

            base.SetStatusbarText();
            string todoText = "";
            if (statusTodo.Length < 1)
                todoText = ResourceHelper.GetString("Select entity");
            else
                todoText = statusTodo;

            // The Shift hint is shown only when more than one selection is possible.
            if (SelectionCount == 1)
                Application.StatusbarText = statusText + ResourceHelper.GetString(" Select a single angle. ( Actual: ") + todoText
                    + ResourceHelper.GetString(" )") + ResourceHelper.GetString("Press Enter to end.");
            else
                Application.StatusbarText = statusText + ResourceHelper.GetString(" Select a single angle. ( Actual: ") + todoText
                    + ResourceHelper.GetString(" )") + ResourceHelper.GetString("Hold shift to select several entities.")
                    + ResourceHelper.GetString("Press Enter to end.");
        }


        /// <summary>
        /// Hook for derived tools to add items to the context menu stored by OnMouseUp.
        /// </summary>
        public virtual void FillMenu() { ; }

        #region EventHandling
        public void Menu_BarSelectionEnd(object sender, EventArgs e)
        {
            // Does nothing while the selection is empty.
            if (selectedObj.Count <= 0)
                return;

            ToolStack currToolStack = document.ToolStack;
            if (currToolStack != null)
            {
                // Verlassen, keine Punkteeingabe mehr
                Tool.Result finishResult = Finish(true);
                // Finish runs first; the tool is then popped with the result of LeaveObject.
                currToolStack.Pop(LeaveObject());
            }
        }
        #endregion
    }
}
