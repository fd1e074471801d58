namespace Brivelin.CyCore.Export
{
  /// <summary>
  /// Summary description for ExportError.
  /// </summary>
  public enum ExportError
  {
    /// <summary>
    /// Value 0, meaning no error; any other value means the export did not finish cleanly.
    /// </summary>
    None,
    NoData,
    PrintErrorUnKnown,
    PrintErrorExportFile,
    AppError,
    /// <summary>
    /// Lets callers tell a user cancel apart from a failure.
    /// </summary>
    UserAborted
  }
}
