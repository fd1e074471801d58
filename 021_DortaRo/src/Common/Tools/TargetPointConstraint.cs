/*
 * A tool constraint that, for a CadTool3dUniversal whose current view map is a ViewMapGeo, updates
 * the tool's target point from that view and reports success; the point argument is never changed.
 */
namespace DortaRo.Common.Tools
{
  using System.Windows.Forms;
  using Brivelin.CyCore;
  using Brivelin.CyCore.Tools;
  using Brivelin.CyCore.Cursors;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Collections;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.PrilaZo;

  internal class TargetPointConstraint : ToolConstraint
  {
    public TargetPointConstraint()
    {
    }

    public override bool ConstrainPoint(Tool tool, ref Vector3 point)
    {
      try
      {
        CadTool3dUniversal rc = tool as CadTool3dUniversal;
        if (rc != null)
        {
          var viewManMap = tool.CurrentViewMap as ViewMapGeo; /// CurrentViewMap liefert ViewMap der globalen ViewMan!! auch waehrend Ausfuehrung Print
          if (viewManMap == null) { return false; };
          rc.SetTargetPoint(viewManMap);
          return true;
        }
        return false;
      }
      catch
      {
        // Any exception counts as not constrained.
        return false;
      }
    }
  }

}
