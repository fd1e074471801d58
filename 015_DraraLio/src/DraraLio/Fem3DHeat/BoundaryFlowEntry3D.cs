/*
 * Holds one boundary section's flow result: section and type codes, flow q, area, temperature and
 * resistance, plus a minimum face temperature and its node.
 */
namespace DraraLio.Fem3DHeat
{
  public class BoundaryFlowEntry3D
  {
    public BoundaryFlowEntry3D(int sec, int typ, double q, double area,
      double t, double rs)
    {
      this.sec = sec;
      this.typ = typ;
      this.q = q;
      this.area = area;
      this.tem = t;
      this.rs = rs;
    }


/// <summary>
/// Type names come from the 2D entry's static lookup.
/// </summary>
public string GetTypName()
    {
      return Fem2DHeat.BoundaryFlowEntry.GetTypName(typ);
    }

    public double q;
    public double area;
    public double tem;
    public double rs;




    public int sec = -1;
    public int typ = -1;

    /// <summary>
    /// Starts at 1e300 so any real temperature compares lower; node −1 means none recorded.
    /// </summary>
    public double minFaceTemp = 1e300;
    public int minFaceTempNode = -1;

  }

}
