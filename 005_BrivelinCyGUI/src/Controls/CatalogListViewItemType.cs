namespace Brivelin.CyGUI.Controls
{
  /// <summary>
  /// What a catalog list entry stands for: a folder outside the file system (a root), a
  /// directory, or a file.
  /// </summary>
  public enum CatalogListViewItemType
  {
    Root,
    Dir,
    File
  }
}
