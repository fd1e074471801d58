/*
 * Runs a two-stage cut as a chain of nested selection tools. A ToolLineSelect returning to
 * OnDataReceived supplies the cutting lines, after which a ToolLineSelectTargetObjs is pushed;
 * when that one returns, its lines are cut with BaseLineSeperate.CutObjects and a fresh
 * ToolLineSelect is pushed so the cycle starts over.
 */
using System;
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


namespace Brivelin.PlugIns.Graphics2D.Tools
{
    #region ==> ToolLineSeperate
    /// <summary>
    /// Lets the user select cutting lines and then target lines, and cuts the target lines at the cutting lines.
    /// </summary>
    public class ToolLineSeperate : Tool
    {
        /// <summary>
        /// Cutting lines from the first stage; they must be stored before the target stage returns,
        /// since CutObjects takes both lists together.
        /// </summary>
        BaseObjectCollList cutObjList;
        BaseObjectCollList toCutObjs;
        public string statusText = string.Empty;

        #region ==>> Constructors
        public ToolLineSeperate(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
        }
        #endregion
        #region ==>> OnDataReceived
        public override void OnDataReceived(Result result)
        {
            try
            {
                base.OnDataReceived(result);

                ToolLineSelect tLS = resultingObject as ToolLineSelect;
                ToolLineSelectTargetObjs tLSTO = resultingObject as ToolLineSelectTargetObjs;
                if (tLS != null)
                {
                    // A returned tool that is a ToolLineSelect but not a ToolLineSelectTargetObjs
                    // marks the end of the cutting-line stage.
                    if (tLSTO == null)
                    {

                        cutObjList = tLS.selectedObj;

                        // The first stage's cursor is reused for the target stage with its flags
                        // reset to line and plane; it is expected to be a CursorLineSelect.
                        CursorLineSelect cursor = tLS.Cursor as CursorLineSelect;
                        cursor.cursorFlags = CursorLineSelectFlags.line | CursorLineSelectFlags.plane;

                        ToolLineSelectTargetObjs tLSTONew = new ToolLineSelectTargetObjs(Document, Foil, undoText, cursor, null);
                        tLSTONew.statusText = statusText;
                        Document.ToolStack.Push(tLSTONew, false);
                    }
                }
                if (tLSTO != null)
                {

                    toCutObjs = tLSTO.selectedObj;
                    LineSeperateProperties bOProps = new LineSeperateProperties(cutObjList, toCutObjs);
                    BaseLineSeperate.CutObjects(this, bOProps);

                    // The new first-stage tool gets a new CursorLineSelect rather than the cursor
                    // of the finished stages.
                    ToolLineSelect tLSNew = new ToolLineSelect(Document, Foil, undoText, null, null);
                    tLSNew.statusText = statusText;
                    tLSNew.Cursor = new CursorLineSelect(tLSNew);

                    ((CursorLineSelect)tLSNew.Cursor).cursorFlags =
                            CursorLineSelectFlags.line |
                            CursorLineSelectFlags.plane;

                    Document.ToolStack.Push(tLSNew, false);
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
