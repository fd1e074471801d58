/*
 * Sets up a 3D tool for closed polygons: the first transferred point sets the reference plane,
 * then the point Count decides whether targetPoint goes to P1 or P2. The multi-cursor changes from
 * a crosswire to a crosswire with a rectangle.
 */
using System.Text;
using System.Windows.Forms;

using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;

namespace Brivelin.AECPlus.Tools
{
    public class ToolRectOnPlane : ToolMulti3D
    {
        public ToolRectOnPlane(Document doc, BFoil foil, string undoText,  Brivelin.CyCore.Cursors.Cursor cursor) :
            base(doc,foil,undoText,cursor,ExclusiveMode.Autoselect,ToolPolygon.PolyType.Closed)
        {
              // Points are not kept to the working plane, and the reference plane starts unset so
              // that the first TransferPoint call picks it.
              restrictToWorkingPlane=false;
              referencePlane = null;
        }
        protected override Result TransferPoint(Vector3 point)
        {
            // The base class handles the point first. The branches below only store corners or
            // change cursor flags, and every path returns GoOn.
            base.TransferPoint(point);
            if (Referenceplane == null)
            {
                bool result =  SetReferencePlane(point);
	            MultiCursor3D.cursorFlags =0;
	            MultiCursor3D.cursorFlags = CursorMulti3DFlags.crosswire ;
            }
            else if (Count == 1)
            {
                P1 = new Vector3(targetPoint);
                MultiCursor3D.cursorFlags = 0;
                MultiCursor3D.cursorFlags =  CursorMulti3DFlags.crosswire | CursorMulti3DFlags.rect;
            }
            else if (Count > 1)
            {
                P2 = new Vector3(targetPoint);
	            return Result.GoOn;
            }        
    	
            return Result.GoOn;
	       
        }
        public override void SetStatusbarText()
        {
            base.SetStatusbarText();

            // The base text is replaced by the first-point prompt only while no reference plane is
            // set.
            if (referencePlane == null)
            {
                Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("Select_first_point_in_the_reference_plane");
            }
        }

    }

}
