using System.Drawing;

namespace A
{
  /// <summary>
  /// The planner logo of the printout: whether the product version carries one (L), whether its
  /// picture could be loaded (M) and the picture (P).
  /// </summary>
  internal class PlannerLogo
  {
    public bool L;
    public bool M;
    public Bitmap P;
  }
}
