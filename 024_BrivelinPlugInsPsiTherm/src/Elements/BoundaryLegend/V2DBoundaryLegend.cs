using System.Windows.Forms;

using Brivelin.CyCore;

using Brivelin.CyMath;
using Survey = Brivelin.CyMath.Geo3D.Survey3;

using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics;
using Brivelin.CyCore.Application;

using Brivelin.CyGUI;
using Brivelin.CyCore.GUIControls;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Groups;
using Brivelin.CyAEC.Materials;
using Brivelin.DalraVel;

namespace Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend
{
  public class V2DBoundaryLegend
  {
    public V2DBoundaryLegend()
    {

    }
  }
}
