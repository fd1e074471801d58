/*
 * A selection tool that passes each selected beam to CursorBeamSelect as a TransparentBeam.
 * RefreshCursor clears and re-adds all of them whenever it is called. OnDeactivate removes them
 * again when the tool ends without a ResultingObject.
 */
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;

using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Tools;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    public class ToolBeamSelectTransparent : ToolBeamSelect
    {
        public ToolBeamSelectTransparent(Document doc, BFoil foil, string undoText, Cursor cursor, TypeList selTypeList)
            : base(doc, foil, undoText, cursor, selTypeList)
        {
            flags = ToolFlags.flag_locked;
            if (cursor == null)
            {
                CursorBeamSelect c = new CursorBeamSelect(this);
                // This cursor uses only the boxed flag, without the arrow and plane flags that the
                // target tool uses.
                c.cursorFlags = CursorBeamSelectFlags.boxed;
                this.cursor = c;
            }
        }

        public override void OnDeactivate()
        {
            // The transparent beams stay in place when the tool produced a result. They are
            // cleared only when it produced none, and this happens before the base deactivation
            // runs.
            if (base.ResultingObject == null)
            {
                CursorBeamSelect curs = this.Cursor as CursorBeamSelect;
                if (curs != null)
                    curs.ClearTransparentBeams(this.Document);
            }
            base.OnDeactivate();
        }


        protected override void RefreshCursor()
        {
            CursorBeamSelect curs = this.Cursor as CursorBeamSelect;
            if (curs == null) return;

            curs.ClearTransparentBeams(this.Document);

            // The foreach casts every entry to AECNcNodeElement, so selectedObj must hold only
            // beam elements.
            foreach (AECNcNodeElement bough in selectedObj)
            {
                curs.AddTransparentBeam(this.Document,new TransparentBeam(bough));
            }

        }

        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            string todo = "";
            // This follows the same status bar pattern as the target tool, but with the
            // transparent prompt as the default.
            if (statusTodo.Length < 1)
            {
                todo = ResourceHelper.GetString(Resource.strBeamTransparentText);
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

    }
}
