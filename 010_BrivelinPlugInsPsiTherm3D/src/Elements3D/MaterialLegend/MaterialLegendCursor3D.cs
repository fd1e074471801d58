/*
 * Draws the placement preview for the material legend tool in 2D views only: the tool's legend
 * outline is moved to the cursor position and drawn as lines, while Draw3D draws nothing.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.MaterialLegend
{
    public class MaterialLegendCursor3D : Cursor
    {
        public MaterialLegendCursor3D( Tool tool )
            : base( tool )
        {
        }

        #region Cursor Members

        public override void Draw( Graphics graphics, IViewMapGeo viewMap, Vector3 point )
        {
            if( !( viewMap is ViewMap2D ) ) return;

            Point pointDC = viewMap.WCtoDC( point );
            
            // update lines3d
            Lines3DClear();

            ToolMaterialLegend tml = Tool as ToolMaterialLegend;
            if( tml != null )
            {
                // Rect is already in the 2D view's coordinates, so translating it by the cursor
                // point places the outline, and base.Draw gets the zero vector so the lines are
                // not shifted twice.
                Poly3 poly = new Poly3( tml.Rect );
                poly.Translate( point.x, point.y , point.z );
                Lines3DAddPoly( poly );
            }
            
            // draw lines (for 2D viewer)
            base.Draw( graphics, viewMap, Vector3.zeroVector );

            
        }

        public override void Draw3D( IViewMapGeo viewMap, Vector3 point )
        {
            return;
        }

        #endregion
    }
}
