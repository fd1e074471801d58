namespace Brivelin.CyCore.Graphics3D
{
  /// <summary>
  /// PropertyPage for the ViewPointProperties of BViewPoint
  /// </summary>
  public partial class ViewPointPropertiesPage
  {
  }
}
