namespace Brivelin.PrilaZo.Attributes
{
  #region Brivelin.PrilaZo.Attributes Namespace Enums

  /// <summary>
  /// Kinds of property that can take part in assignment.
  /// </summary>
  public enum AssignablePropertyType
  {
    BrowsableDataObject,
    AssignableDataObject,
    AssignableObject,
    AssignableDataValue
  }

  #endregion
}
