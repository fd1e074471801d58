using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.Cursors.PointConstruction;

namespace Brivelin.CyCore.Cursors.PointConstruction
{
   public class CursorPerpendicularLinePoint : CursorStandard
   {
      public CursorPerpendicularLinePoint( Tools.Tool tool, CursorStandard.CursorType cursorType )
         : base( tool, cursorType )
      {
         cursorCrossWireAlways = true;
      }

      public override void Draw( Graphics graphics, IViewMapGeo viewMap, Vector3 point )
      {
         base.Draw( graphics, viewMap, point );
         Tools.PointConstruction.ToolPerpendicularLinePoint tool = this.tool as Tools.PointConstruction.ToolPerpendicularLinePoint;
         if ( tool == null )
            return;

         if ( tool.SnapLine != null || tool.ConstraintLine != null )
         {
            ViewMap2D viewMap2D = viewMap as ViewMap2D;
            if ( viewMap2D == null || viewMap2D.ViewForm == null )
               return;

            Rectangle viewFormRectangle = viewMap2D.ViewForm.ClientRectangle;
            Vector2 topLeft = viewMap2D.DCtoViewManC(new Point( viewFormRectangle.Left, viewFormRectangle.Top ));
            Vector2 bottomRight = viewMap2D.DCtoViewManC(new Point( viewFormRectangle.Right, viewFormRectangle.Bottom ));
            double maxViewDistance = topLeft.GetDistanceTo(bottomRight);

            if (tool.SnapLine != null)
            {
               if(viewMap == tool.StartViewMap)
               {
                  Vector2 vp1 = viewMap2D.WorldCtoViewManC(tool.SnapLine.p1);
                  Vector2 vp2 = viewMap2D.WorldCtoViewManC(tool.SnapLine.p2).SubtractNormalized(vp1);

                  Vector2 p1 = vp1.AddedToPoint(maxViewDistance, vp2);
                  Vector2 p2 = vp1.AddedToPoint(maxViewDistance, vp2.Inverted() );

                  Point dc1 = viewMap2D.ViewManCtoDC(p1);
                  Point dc2 = viewMap2D.ViewManCtoDC(p2);

                  using (Cursor.GdiXorDrawing gdiXorDrawing = new Cursor.GdiXorDrawing(graphics, 1, Cursor.GdiXorDrawing.RGB( 255, 0, 0 )))
                  {
                     gdiXorDrawing.DrawLine(dc1, dc2);
                  }
               }
            }
            if (tool.ConstraintLine != null)
            {
               if(viewMap == tool.StartViewMap)
               {
                  Vector2 vp1 = viewMap2D.WorldCtoViewManC(tool.ConstraintLine.p1);
                  Vector2 vp2 = viewMap2D.WorldCtoViewManC(tool.ConstraintLine.p2).SubtractNormalized(vp1);

                  Vector2 p1 = vp1.AddedToPoint(maxViewDistance, vp2);
                  Vector2 p2 = vp1.AddedToPoint(maxViewDistance, vp2.Inverted() );
                  
                  Point dc1 = viewMap2D.ViewManCtoDC(p1);
                  Point dc2 = viewMap2D.ViewManCtoDC(p2);

                  using (Cursor.GdiXorDrawing gdiXorDrawing = new Cursor.GdiXorDrawing(graphics, 1, Cursor.GdiXorDrawing.RGB( 0, 255, 0 )))
                  {
                     gdiXorDrawing.DrawLine(dc1, dc2);
                  }
               }
               if (tool.Count == 2)
               {
                  tool.ParentTool.Cursor.Draw(graphics, viewMap, point);
               }
            }
         }
      }

      public override void Draw3D( IViewMapGeo viewMap, Vector3 point )
      {
         base.Draw3D( viewMap, point );
      }

      public override void Clear3D( IViewMapGeo viewMap )
      {
         base.Clear3D( viewMap );
      }

   }

}
