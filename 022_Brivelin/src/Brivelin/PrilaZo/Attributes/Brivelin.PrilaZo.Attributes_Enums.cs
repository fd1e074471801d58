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
    AssignableDataValue,
    Simple,
    LabelText,
    ReadOnly,
    Edit,
    DoubleType,
    Composite,
    Normal,
    LookAndFeel,
    Static,
    ConvertibleObject,
    Public,
    PropGroup,
    PageDialog,
    DirectCast,
    Dimension,
    Copyable,
    Container,
    Color,
    Any,
    ReadWrite,
    Editable,
    UiVisible
  }

  #endregion
}
