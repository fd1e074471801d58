/*
 * Provides a rectangle tool that differs from ToolRectangle only in its cursor: point input comes
 * from the base class, and CreateDefaultCursor supplies a CursorInsulation bound to this tool.
 */
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath.Collections;
using Brivelin.PlugIns.Graphics2D.Cursors;
using Brivelin.CyCore.Graphics2D;


namespace Brivelin.PlugIns.Graphics2D.Tools
{
    public class ToolInsulation : ToolRectangle
    {
        #region Construction/Destruction

        //*******************************************
		public ToolInsulation(Document doc, BFoil foil, string undoText, 
            Cursor cursor, ExclusiveMode exclusiveMode, 
            int nPoints, RectType rectType)
			: base(doc, foil, undoText, cursor, exclusiveMode, nPoints, rectType)
		{ }

        #endregion

		#region Methods

		//*******************************************
		protected override void CreateDefaultCursor(bool show3D)
		{
			// show3D is ignored, so the same cursor is created for every view kind.
			cursor = new Brivelin.PlugIns.Graphics2D.Cursors.CursorInsulation(this);
		}

		#endregion
	}
}
