/*
 * Contract for building and driving a PsiTherm detail from outside. It sets position lettering and
 * creates heat areas, optionally as holes or windows. It creates heat boundaries with psi and f
 * temperatures and surface resistances, a printout area, and U-value sections with or without a
 * given U value. It also sets climate data and zooms to everything. It exposes the detail's view,
 * document and foil, its calculation type, and the last object created.
 */
using System.Drawing;

using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Materials;

namespace Brivelin.PlugIns.PsiTherm
{
  public interface IPsiDetailElement
  {
    void SetPostionLettering(string posNum, string posName);
    bool CreateHeatArea(Poly2 poly, IAECMaterial material, bool asHole, eMeshDensity typ, bool asWindow);
    bool CreateHeatBoundary(BoundaryType type, Poly2 poly, Color color, string text, double psiTemp, double psiRs, double fTemp, double fRs);
    bool CreatePrintoutArea(double minX, double minY, double maxX, double maxY);
    bool CreateUValueSection(Vector2 p1, Vector2 p2, string text, double lenght, double FxValue);
    bool CreateUValueSection(Vector2 p1, Vector2 p2, string text, double lenght, double FxValue, double uValue);
    void ZoomAll();
    void SetClimateData(eTypeOfClimateData typ, double t_outside, double t_inside);

    IView ParentView { get; }
    Document ParentDocument { get; }
    BFoil ParentFoil { get; }
    eCalculationType CalculationType { get; set; }
    BaseObject LastObject { get; }
  }
}
