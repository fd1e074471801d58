/*
 * Runs an interactive line-selection step inside a stack of tools. Clicks are snapped to base
 * lines in TransferPoint and passed to AddSelectedObject, which updates selectedObj according to
 * SelectionCount and the Shift state set by the key handlers, then redraws the selected lines on
 * the CursorLineSelect. A right click adds menu entries that either end the selection or push a
 * ToolLineSelectOverLine; when that nested tool returns, OnDataReceived merges its lines into
 * selectedObj. Ending pops this tool off the document's ToolStack, so a parent tool can read
 * selectedObj from it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Brivelin.CyCore.Tools;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.PlugIns.Graphics2D.Objects;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.PlugIns.Graphics2D.Cursors;
using Brivelin.PrilaZo;

using Brivelin.CyCore.Graphics3D;
using Brivelin.AECPlus.Tools;
using Brivelin.PlugIns;
using Brivelin.CyCore.Cursors;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.Graphics2D.Tools
{
    #region ==> ToolLineSelect
    /// <summary>
    /// Allows the user to select lines by clicking them or by drawing a line across them.
    /// </summary>
    public class ToolLineSelect : ToolLineNestable
    {
        /// <summary>
        /// Current selection in the order it was built; RefreshCursor treats every entry as a
        /// BaseLine, and a parent tool reads this list after the tool is popped.
        /// </summary>
        public BaseObjectCollList selectedObj = new BaseObjectCollList();
        /// <summary>
        /// Prefix placed before every status bar message; parent tools set it so nested tools keep
        /// the same heading.
        /// </summary>
        public string statusText = string.Empty;
        /// <summary>
        /// When empty, SetStatusbarText falls back to a resource string for the instruction part.
        /// </summary>
        public string statusTodo = string.Empty;

        #region ==>> Constructors
        public ToolLineSelect(Document doc, BFoil foil, string undoText, Cursor cursor, TypeList selTypeList)
            : base(doc, foil, undoText, cursor, selTypeList)
        {
            flags = ToolFlags.UndoOnStop;

            // Without a supplied cursor, a CursorLineSelect bound to this tool is built with the
            // line and plane flags, so RefreshCursor has a cursor to draw selected lines into.
            if (cursor == null)
            {
                CursorLineSelect lineCursor = new CursorLineSelect(this);
                lineCursor.cursorFlags = CursorLineSelectFlags.line | CursorLineSelectFlags.plane;
                this.cursor = lineCursor;
            }
        }
        #endregion
        #region ==>> Virtual Keyboard Functions
        public override Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            try
            {
                // Return ends the tool at once with LeaveObject, whatever has been selected so
                // far, including nothing.
                if (e.KeyCode == Keys.Return)
                {
                    return LeaveObject();
                }
                else if (e.KeyCode == Keys.ShiftKey)
                {
                    // Shift arms additive selection only when the tool allows multiple selection;
                    // the key is then consumed and not passed on. Without MultiSelect, Shift falls
                    // through to the base handler.
                    if (MultiSelect)
                    {
                        ShiftSelectionActive = true;
                        return Result.GoOn;
                    }
                }
                return base.OnKeyDown(sender, e, viewMap);
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.GoOn;
            }
        }
        #endregion
        #region ==>> Virtual Keyboard Functions
        public override Result OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            try
            {
                // Releasing any key, not only Shift, clears the additive mode.
                ShiftSelectionActive = false;
                return base.OnKeyUp(sender, e, viewMap);
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.GoOn;
            }
        }
        #endregion
        #region ==>> Virtual Mouse Functions
        public override Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
        {
            try
            {
                // The base handler's result is ignored; this tool answers GoOn.
                base.OnMouseUp(sender, e, viewMap, contextMenu);
                // Only a right click with a menu available stores that menu and inserts this
                // tool's entries into it.
                if (e.Button == MouseButtons.Right && contextMenu != null)
                {
                    menu = contextMenu;
                    FillMenu();
                }
                return Result.GoOn;
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.GoOn;
            }
        }
        #endregion
        #region ==>> Virtual Menu Functions
        public override void Menu_ExitClick(object sender, EventArgs e)
        {
            try
            {
                base.Menu_ExitClick(sender, e);
                Document.ToolStack.Pop(Result.Exit);
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion
        #region ==>> Method AddSelectedObject
        /// <summary>
        /// Updates selectedObj for one picked object. An object already in the list is toggled off.
        /// Otherwise, with multiSelect and a nonzero SelectionCount already reached, the last entry
        /// is replaced: limit 2, list [a, b], adding c gives [a, c]. With multiSelect and room
        /// left, or no limit, the object is appended. Without multiSelect the list is cleared and
        /// then holds only obj. Every path raises the selection event and redraws the cursor.
        /// </summary>
        protected void AddSelectedObject(bool multiSelect, BaseObject obj)
        {
            try
            {
                if (selectedObj.IndexOf(obj) >= 0)
                {
                    selectedObj.Remove(obj);
                }
                else if ((SelectionCount != 0) && (selectedObj.Count >= SelectionCount) && multiSelect)
                {
                    selectedObj.RemoveAt(selectedObj.Count - 1);
                    selectedObj.Add(obj);
                }
                else if ((SelectionCount == 0) & (multiSelect))
                { selectedObj.Add(obj); }
                else if (multiSelect)
                { selectedObj.Add(obj); }
                else
                {
                    selectedObj.Clear();
                    selectedObj.Add(obj);
                }
                // The event carries obj even when it was just removed from the list.
                FireOnSelectedObject(this, new ToolEventSenderArgs(obj));
                RefreshCursor();
            }

            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion
        /// <summary>
        /// Rebuilds the cursor's highlighted lines from scratch out of selectedObj; does nothing
        /// when the active cursor is not a CursorLineSelect.
        /// </summary>
        protected virtual void RefreshCursor()
        {
            try
            {
                CursorLineSelect cursor = Cursor as CursorLineSelect;
                if (cursor == null) return;

                
                cursor.ClearBaseLines();
                foreach (BaseLine baseLine in selectedObj)
                {
                    cursor.AddBaseLine(baseLine);
                }

            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        protected override Result TransferPoint(Vector3 point)
        {
            try
            {
                // The clicked point is snapped to a nearby base line component; a click that hits
                // no line changes nothing.
                BaseLine iBL = SnapBaseLineComponents(point);
                if (iBL != null)
                {
                    // Shift held means add or toggle; a plain click replaces the whole selection.
                    AddSelectedObject(ShiftSelectionActive, iBL);
                }
                return Result.GoOn;
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.GoOn;
            }
        }
        
        #region ==>> OnDataReceived
        public override void OnDataReceived(Result result)
        {
            try
            {
                base.OnDataReceived(result);
                
                // Only a returning ToolLineSelectOverLine contributes lines here; they go in with
                // multiSelect true, so a line already selected is toggled off rather than
                // duplicated.
                ToolLineSelectOverLine tLLO = resultingObject as ToolLineSelectOverLine;
                if (tLLO != null)
                {
                    foreach (BaseObject bOByLO in tLLO.selectedObjects)
                    {
                        AddSelectedObject(true, bOByLO);
                    }
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion
        
        #region ==>> Method SetStatusbarText
        public override void SetStatusbarText()
        {
            try
            {
                base.SetStatusbarText();
                string textTodo = "";
                if (statusTodo.Length < 1)
                {
                    textTodo = ResourceHelper.GetString(A.UN.L(4388));
                }
                else
                {
                    textTodo = statusTodo;
                }
                // With a limit of exactly one, the message leaves out one resource segment that
                // the multi-selection message includes.
                if (SelectionCount == 1)
                {
                    
                    Application.StatusbarText = statusText + ResourceHelper.GetString(A.UN.L(4101)) + textTodo + ResourceHelper.GetString(A.UN.L(4132)) + ResourceHelper.GetString(A.UN.L(4155));
                }
                else
                {
                    Application.StatusbarText = statusText + ResourceHelper.GetString(A.UN.L(4101)) + textTodo + ResourceHelper.GetString(A.UN.L(4132)) + ResourceHelper.GetString(A.UN.L(4192)) + ResourceHelper.GetString(A.UN.L(4132)) + ResourceHelper.GetString(A.UN.L(4155));
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion
        
        #region ==> Method FillMenu
        public virtual void FillMenu()
        {
            try
            {
                // Entries are inserted at fixed positions 0 to 3 so they appear at the top of the
                // supplied menu, ahead of its existing items.
                int atPos = menu.MenuItems.Add(0, new MenuItem(ResourceHelper.GetString(A.UN.L(4429)), new EventHandler(Menu_LineSelectionEnd)));
                menu.MenuItems.Add(1, new MenuItem(A.UN.L(4476)));
                // The over-line entry is offered only when multiple selection is allowed, matching
                // how its result is merged.
                if (MultiSelect)
                {
                    
                    int pos = menu.MenuItems.Add(2, new MenuItem(ResourceHelper.GetString(A.UN.L(4479)), new EventHandler(Menu_LineSelectionOverLine)));
                    int pos2 = menu.MenuItems.Add(3, new MenuItem(A.UN.L(4476)));
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        public void Menu_LineSelectionOverLine(object sender, EventArgs e)
        {
            try
            {
                // The nested tool shares this tool's document, foil, undo text, cursor and status
                // prefix; once it is popped, OnDataReceived collects its selectedObjects.
                ToolLineSelectOverLine tLLO = new ToolLineSelectOverLine(document, foil, undoText, cursor);
                tLLO.statusText = statusText;

                ToolStack toolStack = document.ToolStack;
                if (toolStack != null)
                {
                    toolStack.Push(tLLO, true);
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        public void Menu_LineSelectionEnd(object sender, EventArgs e)
        {
            try
            {
                // Ending with nothing selected is ignored and the tool keeps running.
                if (selectedObj.Count <= 0)
                {
                    return;
                }
                ToolStack toolStack = document.ToolStack;
                if (toolStack != null)
                {
                    // Finish runs before the pop; the tool is then popped with the result of
                    // LeaveObject, handing control back to the parent.
                    Result result = Finish(true);
                    toolStack.Pop(LeaveObject());
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        #endregion
    }
    #endregion
}
