namespace GarmeZo
{
  /// <summary>
  /// Art eines Zugpunkts (GarmeZoDragPoint); the drag point keeps it in its Tag.
  /// </summary>
  public enum eGarmeZoDragPointType
  {
    Ausschnitt
  }
}
