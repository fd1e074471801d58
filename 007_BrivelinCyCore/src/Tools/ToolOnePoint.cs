/*
 * Single-point tool that links the cursor back to itself and sets a fixed status-bar prompt,
 * leaving point handling to the base Tool.
 */
using System.Text;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Locale = A.UA;

namespace Brivelin.CyCore.Tools
{
    public class ToolOnePoint : Tool
    {
        public ToolOnePoint(Document doc, BFoil foil, string undoText, Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            this.cursor.Tool = this;
        }

        public override void SetStatusbarText()
        {
            // Fills one format pattern with two localized resource strings. It does not depend on
            // the tool's state, so the text never changes while the tool runs.
            Application.StatusbarText = string.Format( Locale.L(25200), ResourceHelper.GetString(Locale.L(38979)), ResourceHelper.GetString(Locale.L(39022)));
        }
    }
}
