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
  public class CursorMidPoint : CursorStandard
  {
    public CursorMidPoint( Tools.Tool tool, CursorStandard.CursorType cursorType ) 
      : base( tool, cursorType )
    {
      cursorCrossWireAlways = true;
    }

    public override void Draw( Graphics graphics, IViewMapGeo viewMap, Vector3 point )
    {
      base.Draw( graphics, viewMap, point );
      Tools.PointConstruction.ToolMidPoint tool = this.tool as Tools.PointConstruction.ToolMidPoint;
      if ( tool != null )
      {
        if( tool.Count > 0 )
        {
          Vector3 midPoint = tool.StartPoint.MidPoint( point );
          tool.ParentTool.Cursor.Draw(graphics, viewMap, midPoint);
        }
      }
    }

    public override void Draw3D( IViewMapGeo viewMap, Vector3 point )
    {
      Tools.PointConstruction.ToolMidPoint tool = this.tool as Tools.PointConstruction.ToolMidPoint;
      if (tool != null)
      {
        if(tool.Count > 0)
        {
          Vector3 midPoint = tool.StartPoint.MidPoint( point );
          tool.ParentTool.Cursor.Draw3D(viewMap, midPoint);
        } else
        {
          tool.ParentTool.Cursor.Draw3D(viewMap, point);
        }
      }
    }

    public override void Clear3D( IViewMapGeo viewMap )
    {
      Tools.PointConstruction.ToolMidPoint tool = this.tool as Tools.PointConstruction.ToolMidPoint;
      if(tool != null)
      {
        tool.ParentTool.Cursor.Clear3D(viewMap);
      }
    }

  }

}
