using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace GarmeZo
{
  public partial class GarmeZoCreaseBase
  {
    /// <summary>
    /// Vorheriger Ruecken im Querschnitt; null fuer den ersten oder ohne Querschnitt.
    /// </summary>
    public GarmeZoCreaseBase CreasePrevious
    {
      get
      {
        if (this.mParentSection == null)
          return (null);
        int index = this.mParentSection.RoofCreases.IndexOf(this);
        return ((index > 0) ? this.mParentSection.GetCrease(index - 1) : null);
      }
    }

    /// <summary>
    /// Sparrenlinie im Querschnitt (x: Abstand zur Traufe-Wandlinie, y: Hoehe): from the eaves
    /// point (position less overhang, eaves height) over the crease width at the pitch.
    /// </summary>
    public Line2 GetRafterLine()
    {
      Line2 line = new Line2();
      line.p1.x = this.mPos.x - this.m_dOverhang;
      line.p1.y = this.EavesHeight;
      line.p2.x = line.p1.x + this.m_dWidth * Util.Cos(this.m_dPitch);
      line.p2.y = line.p1.y + this.m_dWidth * Util.Sin(this.m_dPitch);
      return (line);
    }

    /// <summary>
    /// Lage der Dachebene: local x along the section's base line, local y up the slope (inwards,
    /// to the left of the base line), local z the surface normal; the origin lies on the crease
    /// position. Without a section the frame starts at the world origin.
    /// </summary>
    public Matrix34 ComputeMatrix()
    {
      Matrix34 m = Matrix34.RotationX(Util.Cos(this.m_dPitch), -Util.Sin(this.m_dPitch))
        * Matrix34.Translation(0.0, this.mPos.x, this.mPos.y);
      if ((this.mParentSection != null) && (this.mParentSection.BaseLine != null))
      {
        Line2 baseLine = this.mParentSection.BaseLine;
        m = m * Matrix34.FromTwoPoints(baseLine.p1, baseLine.p2);
      }
      return (m);
    }

    /// <summary>
    /// Removes the surface from this crease; false if it was not one of its surfaces.
    /// </summary>
    public bool RemoveSurface(GarmeZoSurface surface)
    {
      if ((surface == null) || !this.mRoofSurfaces.Contains(surface))
        return (false);
      this.mRoofSurfaces.Remove(surface);
      surface.Crease = null;
      return (true);
    }
  }
}
