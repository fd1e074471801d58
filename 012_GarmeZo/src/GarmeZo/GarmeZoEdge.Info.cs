namespace GarmeZo
{
  public partial class GarmeZoEdge
  {
    private GarmeZoEdgeInfo info;

    /// <summary>
    /// Zusatzdaten der Kante (Typ, Nachbarflaeche, Querverweis); null until set.
    /// </summary>
    public GarmeZoEdgeInfo Info
    {
      get { return (this.info); }
      set { this.info = value; }
    }
  }
}
