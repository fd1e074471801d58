namespace GarmeZo.Parameteric.Partitions
{
  /// <summary>
  /// Flaechenart einer Dachflaechenberechnung: brutto, netto (ohne Oeffnungen), ideell.
  /// </summary>
  public enum eAreaType
  {
    bruto,
    net,
    ideal
  }
}
