/*
 * A list view entry for a catalogue browser. It either wraps a shell FolderItem or, when built
 * without one, stands for the go-up entry whose text is the lookup-path resource string. The
 * wrapped item sets the entry's kind, which IsDir reads, and supplies FileName and FileTitle.
 * Preview image, name and description are set from outside. The item disposes the image when a
 * different one is assigned or when Dispose is called.
 */
namespace Brivelin.CyGUI.Controls
{
  using System;
  using System.Drawing;
  using System.Windows.Forms;
  using Brivelin.CyGUI.Properties;
  using Interop.Shell32;
  using Brivelin.PrilaZo.IO;

  public class CatalogListViewItem : ListViewItem, IDisposable
  {
    #region Fields (6) 

    private CatalogListViewItemType type;
    private FolderItem folerItem;
    private Image previewImage;
    private string previewName = string.Empty;
    private string previewDescription = string.Empty;
    private bool disposed;

    #endregion Fields 

    #region Constructors (2) 

    /// <summary>
    /// IsDirUp recognises this entry only by its Text matching the same resource string.
    /// </summary>
    public CatalogListViewItem()
    {
      Text = Resources.GuiDialogLookupPath;
      type = CatalogListViewItemType.Dir;
    }

    public CatalogListViewItem(FolderItem folderItem)
    {
      this.folerItem = folderItem;

      // Folders outside the file system become Root, file-system folders become Dir, and anything
      // that is not a folder becomes File.
      if (folderItem.IsFolder)
      {
        if (!folderItem.IsFileSystem)
        {
          type = CatalogListViewItemType.Root;
        }
        else
        {
          type = CatalogListViewItemType.Dir;
        }
      }
      else
      {
        type = CatalogListViewItemType.File;
      }

      Text = folderItem.Name;
    }


    #endregion Constructors 

    #region Methods (2) 

    /// <summary>
    /// The flag is set on every call, so once the image has been released, later calls do nothing
    /// more.
    /// </summary>
    void Dispose(bool disposing)
    {
      if (disposed == false)
      {
        if (disposing == true)
        {
          if (previewImage != null)
          {
            previewImage.Dispose();
            previewImage = null; 
          }
        }
      }

      disposed = true;
    }

    public void Dispose()
    {
      Dispose(true);
    }

    #endregion Methods 

    #region Properties (8) 

    public FolderItem ShellFolderItem
    {
      get { return folerItem; }
    }
     
    public string FileName
    {
      get { return folerItem.Path; }
    }

    public string FileTitle
    {
      get { return folerItem.Name; }
    }

    public bool IsDir
    {
      get { return type == CatalogListViewItemType.Dir || type == CatalogListViewItemType.Root; }
    }

    public bool IsDirUp
    {
      get { return Text == Resources.GuiDialogLookupPath; }
    }

    public Image PreviewImage
    {
      get { return previewImage; }
      set
      {
        // Skipping the same reference keeps an image from being disposed while it is being
        // assigned again.
        if (previewImage != null && !ReferenceEquals(previewImage, value))
        {
          previewImage.Dispose();
        }
        previewImage = value;
      }
    }

    public string PreviewName
    {
      get { return previewName; }
      set { previewName = value; }
    }

    public string PreviewDescription
    {
      get { return previewDescription; }
      set { previewDescription = value; }
    }

    #endregion Properties

    #region Overrides (1) 

    public override object Clone()
    {
      // Only the folder item and the kind are copied here; the preview fields are not set on the
      // clone.
      CatalogListViewItem ret = (CatalogListViewItem)base.Clone();

      ret.folerItem = folerItem;
      ret.type = type;
      return ret;
    }

    #endregion Overrides 
  }
}
