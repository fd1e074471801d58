namespace GarmeZo.C01
{
  /// <summary>
  /// Zusatzdaten einer Verbindungsachse: die Dachkanten, an denen sie endet (null bis gesetzt).
  /// </summary>
  public class JointData
  {
    public JointEdgePair wJointList2Rays;
  }
}
