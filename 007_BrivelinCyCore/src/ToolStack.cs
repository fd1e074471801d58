/*
 * Routes a view's mouse, keyboard and cursor-drawing calls to the tool on top of a stack, so the
 * most recently pushed tool handles input. Each input handler asks the top tool for a Tool.Result,
 * and any result other than GoOn pops that tool. Pop reactivates the tool below it and, for Point
 * or Object results, hands it the popped tool's point or object, which can set off further pops.
 * With an empty stack, mouse moves publish the current world coordinates and a double-click opens
 * the document's properties dialog.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

namespace Brivelin.CyCore
{
    public class ToolStack
    {
        #region ToolStack Members

        protected Document document;
        /// <summary>
        /// The top entry is the active tool; tools below it stay suspended until the ones above are
        /// popped.
        /// </summary>
        protected ToolCollStack toolStack; // typed stack for tools

        public ToolStack(Document doc)
        {
            document = doc;
            toolStack = new ToolCollStack();
        }

        public Document Document
        {
            get { return document; }
        }
        public bool IsEmpty
        {
            get { return (toolStack.Count == 0); }
        }
        public void OnMouseEnter(object sender, EventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool tool = toolStack.Peek();
                // If the tool keeps running, its own form cursor is shown, but only when it has
                // one and the view has a form.
                Tool.Result result = tool.OnMouseEnter(sender, e, viewMap);
                if (result != Tool.Result.GoOn)
                    Pop(result);

                else if (tool.FormCursor != null && viewMap != null && viewMap.ViewForm != null)
                    viewMap.ViewForm.Cursor = tool.FormCursor;
            }
            else
            {
                // An empty stack with a null view throws BaseException here; a non-empty stack
                // passes a null view on to the tool.
                if (viewMap == null)
                    throw new BaseException(Tokens.T_NullArgument);
            }
        }

        public void OnMouseLeave(object sender, EventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool.Result result = toolStack.Peek().OnMouseLeave(sender, e, viewMap);
                // If the tool keeps running, leaving the view restores the default cursor.
                if (result != Tool.Result.GoOn)
                    Pop(result);
                else if (viewMap != null && viewMap.ViewForm != null)
                    viewMap.ViewForm.Cursor = System.Windows.Forms.Cursors.Default;
            }
            else
            {
                if (viewMap == null)
                    throw new BaseException(Tokens.T_NullArgument);
            }
        }

        public void OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool.Result result = toolStack.Peek().OnMouseMove(sender, e, viewMap);
                if (result != Tool.Result.GoOn)
                    Pop(result);
            }
            else
            {
                if (viewMap == null)
                    throw new BaseArgumentNullException(Tokens.T_NullArgument);
                // With no active tool, the device point is converted to world coordinates with
                // DCtoWC and published as the current coordinates. The null check must come first
                // because viewMap is dereferenced here.
                Application.SetCurrentCoordinates(viewMap.DCtoWC(new Point(e.X, e.Y)));
            }
        }

        public void OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool.Result result = toolStack.Peek().OnMouseDown(sender, e, viewMap);
                if (result != Tool.Result.GoOn)
                    Pop(result);
            }
        }

        public void OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
        {
            if (!IsEmpty)
            {
                // Only the tool receives the context menu; with an empty stack, mouse-up does
                // nothing.
                Tool.Result result = toolStack.Peek().OnMouseUp(sender, e, viewMap, contextMenu);
                if (result != Tool.Result.GoOn)
                    Pop(result);
            }
        }

        public void OnDoubleClick(object sender, EventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool.Result result = toolStack.Peek().OnDoubleClick(sender, e, viewMap);
                if (result != Tool.Result.GoOn)
                    Pop(result);
            }
            else
                document.PropertiesDialog(viewMap); // open default properties dialog
        }

        public void OnMouseWheel(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool.Result result = toolStack.Peek().OnMouseWheel(sender, e, viewMap);
                if (result != Tool.Result.GoOn)
                    Pop(result);
            }
        }

        public void OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool.Result result = toolStack.Peek().OnKeyDown(sender, e, viewMap);
                if (result != Tool.Result.GoOn)
                    Pop(result);
            }
        }

        public void OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                Tool.Result result = toolStack.Peek().OnKeyUp(sender, e, viewMap);
                if (result != Tool.Result.GoOn)
                    Pop(result);
            }
        }

        /// <summary>
        /// A null tool is ignored. An exclusive tool first aborts every stacked tool. Any other
        /// tool clears the cursor of the tool below it and leaves that tool stacked, so it can
        /// later receive data from the new one.
        /// </summary>
        public void Push(Tool tool, bool clearCursor)
        {
            if (tool == null)
                return;

            if (tool.ExclusivityMode == Tool.ExclusiveMode.Exclusive)
            {
                if (!IsEmpty)
                    AbortAllTools();
            }
            else
            {
                if (!IsEmpty)
                {
                    Tool oldTool = Peek(); // in order to clear cursor on new tool activation
                    if (oldTool != null)
                        oldTool.UpdateAllViews(ViewUpdateReason.ClearCursor);
                }
            }

            toolStack.Push(tool); // finally put the new tool onto the toolStack
            // The tool is activated only after it is on the stack; clearCursor also clears the new
            // tool's own cursor.
            tool.OnActivate();
            if (clearCursor)
                tool.UpdateAllViews(ViewUpdateReason.ClearCursor);
        }

        /// <summary>
        /// Returns null instead of throwing on an empty stack, so callers check for null.
        /// </summary>
        public Tool Peek()
        {
            if (toolStack.Count == 0)
                return null;
            return toolStack.Peek();
        }

        public Tool Pop(Tool.Result result)
        {
            try
            {
                // Starts at GoOn, so results other than Point and Object never cause a further
                // pop.
                Tool.Result res = Tool.Result.GoOn;

                Tool tool = Peek();
                if (tool == null)
                    return null;
                {
                    tool.UpdateAllViews(ViewUpdateReason.ClearCursor);
                    tool.OnDeactivate();
                }

                Tool topTool = toolStack.Pop(); // evtl. remove cursors
                // Resets the cursor on the form the popped tool last worked in.
                if (topTool.CurrentViewMap != null && topTool.CurrentViewMap.ViewForm != null)
                    topTool.CurrentViewMap.ViewForm.Cursor = System.Windows.Forms.Cursors.Default;

                if (!IsEmpty)
                {
                    Tool newTool = Peek(); // activate new tool and transfer data to new tool
                    if (newTool != null)
                    {
                        newTool.OnActivate();
                        newTool.UpdateAllViews(ViewUpdateReason.ClearCursor);
                        // Example: a point-picking tool above a line tool returns Point. The
                        // picker is popped, and the line tool is reactivated and receives the
                        // picker's CurrentPoint. If its TransferPoint then returns a non-GoOn
                        // result, the line tool is popped too.
                        switch (result)
                        {
                            case Tool.Result.Point:
                                newTool.CurrentTransferPoint = topTool.CurrentPoint;
                                newTool.OnDataReceived(result);
                                res = newTool.TransferPoint();
                                break;
                            case Tool.Result.Object:
                                newTool.ResultingObject = topTool.ResultingObject;
                                newTool.OnDataReceived(result);
                                // Object transfers never cascade into another pop.
                                res = Tool.Result.GoOn;
                                break;
                        }
                        if (res != Tool.Result.GoOn)
                        {
                            // Recursive pop with the receiving tool's result; the removed tool is
                            // not used further.
                            Tool oldTool = Pop(res);
                        }
                    }
                }
                // Once the stack is empty after popping anything other than a ToolSelect, the main
                // window is switched to selection mode.
                if (IsEmpty && !(topTool is ToolSelect))
                    Application.MDIParent.SetSelectionMode(true);
                return topTool;
            }
            catch (Exception ex)
            {
                // Any exception is logged with its stack trace and Pop returns null. The tool may
                // already have been removed by then.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            return null;
        }

        /// <summary>
        /// Clears the stack from the top down. Unlike Pop, it reactivates no lower tool, transfers
        /// no data, does not reset form cursors and does not switch to selection mode.
        /// </summary>
        public void AbortAllTools()
        {
            while (!IsEmpty)
            {
                Tool tool = Peek();
                tool.UpdateAllViews(ViewUpdateReason.ClearCursor);
                tool.OnDeactivate();
                Tool oldTopOne = toolStack.Pop();
            }
        }

        /// <summary>
        /// Each cursor call goes only to the top tool and does nothing when the stack is empty.
        /// </summary>
        public void ReplaceCursor(Graphics graphics, IViewMapGeo viewMapGeo)
        {
            if (!IsEmpty)
                Peek().ReplaceCursor(graphics, viewMapGeo);
        }

        public void DrawCursor(Graphics graphics, IViewMapGeo viewMapGeo)
        {
            if (!IsEmpty)
                Peek().DrawCursor(graphics, viewMapGeo, null);
        }

        public void ClearCursor(Graphics graphics, IViewMapGeo viewMapGeo)
        {
            if (!IsEmpty)
                Peek().ClearCursor(graphics, viewMapGeo);
        }

        public void DrawOldCursor(Graphics graphics, IViewMapGeo viewMapGeo)
        {
            if (!IsEmpty)
                Peek().DrawOldCursor(graphics, viewMapGeo);
        }

        public void NotifyViewClosed(IViewMapGeo viewMap)
        {
            if (!IsEmpty)
            {
                // Every stacked tool is checked, not just the top one, and the views are compared
                // by reference.
                foreach (Tool tool in toolStack)
                {
                    if (tool.CurrentViewMap == viewMap)
                        tool.NotifyViewClosed(viewMap);
                }
            }
        }

        #endregion
    }
}
