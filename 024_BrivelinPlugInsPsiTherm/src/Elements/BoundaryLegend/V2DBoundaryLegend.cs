/*
 * Declares an empty boundary legend class with no state; its only member is a constructor that
 * does nothing.
 */
using System.Windows.Forms;

using Brivelin.CyCore;

using Brivelin.CyMath;

using Brivelin.CyCore.Graphics2D;

using Brivelin.CyGUI;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyAEC;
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
