namespace GarmeZo.C01
{
  /// <summary>
  /// Die beiden Dachkanten, zwischen denen ein Verbindungsstueck liegt (eine davon kann fehlen).
  /// </summary>
  public class JointEdgePair
  {
    private GarmeZoEdge startEdge;
    private GarmeZoEdge endEdge;

    public JointEdgePair(GarmeZoEdge startEdge, GarmeZoEdge endEdge)
    {
      this.startEdge = startEdge;
      this.endEdge = endEdge;
    }

    public GarmeZoEdge StartEdge
    {
      get { return (this.startEdge); }
    }

    public GarmeZoEdge EndEdge
    {
      get { return (this.endEdge); }
    }
  }
}
