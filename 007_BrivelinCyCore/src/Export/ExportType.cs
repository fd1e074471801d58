namespace Brivelin.CyCore.Export
{
  /// <summary>
  /// Summary description for ExportType.
  /// </summary>
  public enum ExportType
  {
    /// <summary>
    /// Output formats for report export, in this order.
    /// </summary>
    HTML,
    PDF,
    RTF,
    XLS,
    XML
  }
}
