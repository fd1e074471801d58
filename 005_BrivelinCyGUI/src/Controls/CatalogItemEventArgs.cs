using Brivelin.PrilaZo.IO;

namespace Brivelin.CyGUI.Controls
{
  using System;
  
  /// <summary>
  /// Represents a Catalogue item and provides data for the item-related events.
  /// </summary>
  public class CatalogItemEventArgs : EventArgs
  {
    /// <summary>
    /// Null when created with the parameterless constructor, so handlers must check Item before
    /// use.
    /// </summary>
    private CatalogListViewItem item;

    /// <summary>
    /// Initializes a new instance of the <see cref="CatalogItemEventArgs"/> class. 
    /// </summary>
    public CatalogItemEventArgs()
    {
      item = null;
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="CatalogItemEventArgs"/> class
    /// with a specified item.
    /// </summary>
    /// <param name="item">
    /// The item to pose for the event arguments.
    /// </param>
    public CatalogItemEventArgs(CatalogListViewItem item)
    {
      this.item = item;
    }

    /// <summary>
    /// Gets the Catalogue item posed for the event arguments.
    /// </summary>
    public CatalogListViewItem Item
    {
      get
      {
        return this.item;
      }
    }
  }

  /// <summary>
  /// Provides the catalogue folder for path-related events. The parameterless constructor leaves
  /// Folder null.
  /// </summary>
  public class CatalogPathEventArgs : EventArgs
  {
    private FileSystemFolder folder;

    /// <summary>
    /// Initializes a new instance of the <see cref="CatalogPathEventArgs"/> class. 
    /// </summary>
    public CatalogPathEventArgs()
    {
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="CatalogPathEventArgs"/> class
    /// with a specified folder.
    /// </summary>
    /// <param name="folder">
    /// The folder to pose for the event arguments.
    /// </param>
    public CatalogPathEventArgs(FileSystemFolder folder)
    {
      this.folder = folder;
    }

    /// <summary>
    /// Gets the Catalogue folder posed for the event arguments.
    /// </summary>
    public FileSystemFolder Folder
    {
      get
      {
        return folder;
      }
    }
  }
}
