/*
 * Holds eight string constants for PSI-Therm3D text-variable placeholders in the [$PSI-Therm3D.…]
 * form, covering position, PSI, FRSI, a description and four remarks; the class has no other
 * behaviour.
 */
namespace Brivelin.PlugIns.PsiTherm3D.V2D
{
  public class PsiTherm3DTextVariableKey
  {
    public const string POSITION = "[$PSI-Therm3D.Pos]";
    public const string PSIVALUE = "[$PSI-Therm3D.PSI]";
    public const string FRSIVALUE = "[$PSI-Therm3D.FRSI]";
    public const string DESCRIPT = "[$PSI-Therm3D.Bezeichnung]";
    public const string REMARK1 = "[$PSI-Therm3D.Bemerkung.1]";
    public const string REMARK2 = "[$PSI-Therm3D.Bemerkung.2]";
    public const string REMARK3 = "[$PSI-Therm3D.Bemerkung.3]";
    public const string REMARK4 = "[$PSI-Therm3D.Bemerkung.4]";

    public PsiTherm3DTextVariableKey()
    {
    }
  }
}
