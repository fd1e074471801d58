/*
 * Lists one folder as a ListView: an entry for going up, the sub directories sorted by name, then
 * the files that Filter or FilterList let through. Setting RootPath, CurrentPath, Filter or
 * FilterList reloads the list through UpdateListView while AutoUpdate is set; CurrentPath raises
 * CurrenPathChanging before the change and CurrenPathChanged after the reload. Double click or
 * Enter on an item goes up, opens a directory, or raises ItemDoubleClick for a file. IsRoot
 * decides both whether the up entry is shown and whether going up is allowed. Image data per file
 * path is kept in a case-insensitive dictionary that other lists can fill and query.
 */
namespace Brivelin.CyGUI.Controls
{
  using System;
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Drawing;
  using System.IO;
  using System.Windows.Forms;
  using Brivelin.PrilaZo;
  using Brivelin.PrilaZo.IO;
  using Interop.Shell32;
  using ShellSpecialFolderType = Brivelin.PrilaZo.Win32.Shell32Api.ShellSpecialFolderType;

  /// <summary>
  /// List view over one folder of the catalog: an entry to go up (unless at the root), the
  /// sub directories, then the files the filter lets through. A double click on a directory
  /// opens it; on a file it raises <see cref="ItemDoubleClick"/>. With AutoUpdate on, setting
  /// the root or current path reloads the list.
  /// </summary>
  [ToolboxItem(true)]
  [Designer(typeof(Brivelin.CyGUI.Controls.Design.CatalogListViewDesigner))]
  public class CatalogListView : ListView, ISupportInitialize
  {
    #region Fields

    /// <summary>
    /// Indexes into both image lists; CreateImageList adds the folder symbol first and the file
    /// symbol second, so the order must match.
    /// </summary>
    private const int FolderImage = 0;
    private const int FileImage = 1;

    private string rootPath = string.Empty;
    private string currentPath = string.Empty;
    private bool autoUpdate = true;
    private bool showFileNameAsItemText;
    private IFileTypeDescription filter;
    private IFileTypeDescriptionList filterList;
    private CatalogViewType catalogView = CatalogViewType.LargeItems;
    /// <summary>
    /// Keys are file paths compared without case, so "C:\A.png" and "c:\a.png" share one entry.
    /// </summary>
    private readonly Dictionary<string, ImageData> imageData = new Dictionary<string, ImageData>(StringComparer.OrdinalIgnoreCase);

    #endregion Fields

    #region Events

    public event CatalogPathEventHandler CurrenPathChanging;
    public event CatalogPathEventHandler CurrenPathChanged;
    public event EventHandler ListViewUpdated;
    public event CatalogItemEventHandler ItemDoubleClick;

    #endregion Events

    #region Constructors

    public CatalogListView() : this(null)
    {
    }

    public CatalogListView(IContainer container)
    {
      if (container != null)
      {
        container.Add(this);
      }
      MultiSelect = false;
      HideSelection = false;
      SmallImageList = CreateImageList(16);
      LargeImageList = CreateImageList(32);
      // The view type is converted to View by its numeric value.
      View = (View)(int)catalogView;
    }

    #endregion Constructors

    #region Properties

    [Category("Behavior")]
    [DefaultValue(true)]
    public bool AutoUpdate
    {
      get { return autoUpdate; }
      set { autoUpdate = value; }
    }

    [Category("Paths")]
    [DefaultValue("")]
    public virtual string RootPath
    {
      get { return rootPath; }
      set
      {
        rootPath = value ?? string.Empty;
        if (autoUpdate)
        {
          // Going through CurrentPath raises the path events and reloads as well.
          CurrentPath = rootPath;
        }
      }
    }

    [Category("Paths")]
    [DefaultValue("")]
    public virtual string CurrentPath
    {
      get { return currentPath; }
      set
      {
        string path = value ?? string.Empty;
        FileSystemFolder folder = new FileSystemFolder(path);
        if (CurrenPathChanging != null)
        {
          // Handlers still see the old CurrentPath here; the new one comes in the event arguments.
          CurrenPathChanging(this, new CatalogPathEventArgs(folder));
        }
        currentPath = path;
        if (autoUpdate)
        {
          UpdateListView();
        }
        if (CurrenPathChanged != null)
        {
          CurrenPathChanged(this, new CatalogPathEventArgs(folder));
        }
      }
    }

    /// <summary>
    /// True at the root path, or where the current folder has no parent.
    /// </summary>
    [Browsable(false)]
    public bool IsRoot
    {
      get
      {
        if (currentPath.Length == 0)
        {
          return true;
        }
        // Both sides are normalized first, so root "C:\Data\" and current "c:\data" count as
        // equal.
        if (rootPath.Length > 0 && string.Compare(NormalizePath(rootPath), NormalizePath(currentPath), true) == 0)
        {
          return true;
        }
        // A drive root such as "C:\" has no parent and is treated as a root even without a
        // RootPath.
        return Directory.GetParent(NormalizePath(currentPath)) == null;
      }
    }

    /// <summary>
    /// The file type shown; null shows every type of the filter list.
    /// </summary>
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public IFileTypeDescription Filter
    {
      get { return filter; }
      set
      {
        filter = value;
        if (autoUpdate)
        {
          UpdateListView();
        }
      }
    }

    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public IFileTypeDescriptionList FilterList
    {
      get { return filterList; }
      set
      {
        filterList = value;
        // A single type chosen from the previous list is dropped so that it cannot hide the files
        // of the new list.
        filter = null;
        if (autoUpdate)
        {
          UpdateListView();
        }
      }
    }

    [Category("Appearance")]
    [DefaultValue(CatalogViewType.LargeItems)]
    public CatalogViewType CatalogView
    {
      get { return catalogView; }
      set
      {
        catalogView = value;
        // Both the field and View are set, keeping CatalogView and the list display in step.
        View = (View)(int)value;
      }
    }

    /// <summary>
    /// Files show their name with the extension when set, without it otherwise.
    /// </summary>
    [DefaultValue(false)]
    public bool ShowFileNameAsItemText
    {
      get { return showFileNameAsItemText; }
      set { showFileNameAsItemText = value; }
    }

    #endregion Properties

    #region Methods

    public void SetRootFolder(ShellSpecialFolderType folderType)
    {
      RootPath = new FileSystemFolder(folderType).Path;
    }

    public void SetCurrentFolder(ShellSpecialFolderType folderType)
    {
      CurrentPath = new FileSystemFolder(folderType).Path;
    }

    public void EnableDoubleBuffering()
    {
      DoubleBuffered = true;
    }

    /// <summary>
    /// Goes to the parent of the current folder; at the root nothing happens.
    /// </summary>
    public void InvokeDirUp()
    {
      if (IsRoot)
      {
        return;
      }
      DirectoryInfo parent = Directory.GetParent(NormalizePath(currentPath));
      if (parent != null)
      {
        // Setting the property, not the field, raises the path events and reloads the list.
        CurrentPath = parent.FullName;
      }
    }

    /// <summary>
    /// Selects and shows the entry of the given file, if the list holds it.
    /// </summary>
    public void SelectItem(string fileName)
    {
      foreach (ListViewItem lvi in Items)
      {
        CatalogListViewItem item = lvi as CatalogListViewItem;
        if (item != null && !item.IsDirUp && string.Compare(item.FileName, fileName, true) == 0)
        {
          // The previous selection is cleared before the match is selected, focused and scrolled
          // into view.
          SelectedItems.Clear();
          item.Selected = true;
          item.Focused = true;
          item.EnsureVisible();
          return;
        }
      }
    }

    /// <summary>
    /// Reads the current folder again and raises ListViewUpdated.
    /// </summary>
    public void UpdateListView()
    {
      // Begin and end of the update enclose the whole reload; EndUpdate sits in finally so drawing
      // resumes even when the folder cannot be read.
      BeginUpdate();
      try
      {
        foreach (ListViewItem lvi in Items)
        {
          IDisposable disposable = lvi as IDisposable;
          if (disposable != null)
          {
            // Items that implement IDisposable are disposed before they are removed, so their
            // resources are released.
            disposable.Dispose();
          }
        }
        Items.Clear();
        // An empty or missing current path leaves the list empty.
        if (currentPath.Length > 0 && Directory.Exists(currentPath))
        {
          if (!IsRoot)
          {
            CatalogListViewItem up = new CatalogListViewItem();
            up.ImageIndex = FolderImage;
            Items.Add(up);
          }
          string[] directories = Directory.GetDirectories(currentPath);
          // Sorting ignores case, so "b" comes after "A".
          Array.Sort(directories, StringComparer.OrdinalIgnoreCase);
          foreach (string directory in directories)
          {
            CatalogListViewItem item = new CatalogListViewItem(new FolderItem(directory));
            item.ImageIndex = FolderImage;
            Items.Add(item);
          }
          string[] files = Directory.GetFiles(currentPath);
          Array.Sort(files, StringComparer.OrdinalIgnoreCase);
          foreach (string file in files)
          {
            if (!IsShown(file))
            {
              continue;
            }
            CatalogListViewItem item = new CatalogListViewItem(new FolderItem(file));
            item.ImageIndex = FileImage;
            if (!showFileNameAsItemText)
            {
              // Without ShowFileNameAsItemText "Pump.xml" shows as "Pump"; PreviewName below never
              // has the extension.
              item.Text = Path.GetFileNameWithoutExtension(file);
            }
            item.PreviewName = Path.GetFileNameWithoutExtension(file);
            Items.Add(item);
          }
        }
      }
      catch (Exception ex)
      {
        // Errors are logged and the entries added up to that point stay; ListViewUpdated is raised
        // afterwards in either case.
        Logging.Log(this, "Read catalog folder", ex, LoggingType.ExceptionCaught);
      }
      finally
      {
        EndUpdate();
      }
      if (ListViewUpdated != null)
      {
        ListViewUpdated(this, EventArgs.Empty);
      }
    }

    /// <summary>
    /// The image data kept for a file of the given list, read from the file when none is kept.
    /// </summary>
    public ImageData GetCurrentImageData(ListView listView, string path)
    {
      ImageData data;
      if (path != null && imageData.TryGetValue(path, out data))
      {
        return data;
      }
      // A value read here is not kept; only OnImageDataAssign fills the dictionary.
      return ImageData.ReadImageData(path, true);
    }

    public void OnImageDataAssign(ListView listView, string path, ImageData data)
    {
      if (path == null)
      {
        // A null path is ignored because a dictionary cannot take a null key.
        return;
      }
      // Data stored earlier for the same path is replaced.
      imageData[path] = data;
    }

    /// <summary>
    /// Keeps the new image data of a file and redraws its entry in the given list.
    /// </summary>
    public void OnImageDataChanged(ListView listView, string path, ImageData data)
    {
      OnImageDataAssign(listView, path, data);
      if (listView == null)
      {
        return;
      }
      foreach (ListViewItem lvi in listView.Items)
      {
        CatalogListViewItem item = lvi as CatalogListViewItem;
        if (item != null && !item.IsDirUp && string.Compare(item.FileName, path, true) == 0)
        {
          // The list passed in can be another list view; each of its entries with a matching path,
          // case ignored, is redrawn.
          listView.RedrawItems(item.Index, item.Index, false);
        }
      }
    }

    private bool IsShown(string file)
    {
      string extension = Path.GetExtension(file);
      // Filter has priority over FilterList; with neither set every file is shown. The extension
      // is passed with its dot, e.g. ".xml".
      if (filter != null)
      {
        return filter.IncludesExtension(extension);
      }
      if (filterList != null)
      {
        return filterList.IncludesExtension(extension);
      }
      return true;
    }

    private static string NormalizePath(string path)
    {
      string full = Path.GetFullPath(path);
      string root = Path.GetPathRoot(full);
      // Trailing separators are removed except on a drive root, so "C:\Data\" becomes "C:\Data"
      // while "C:\" stays "C:\" rather than "C:", which names the drive's current directory.
      return (full.Length > root.Length) ? full.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) : full;
    }

    /// <summary>
    /// A folder and a file symbol, drawn at the given size.
    /// </summary>
    private static ImageList CreateImageList(int size)
    {
      ImageList list = new ImageList();
      list.ColorDepth = ColorDepth.Depth32Bit;
      list.ImageSize = new Size(size, size);

      Bitmap folder = new Bitmap(size, size);
      using (Graphics g = Graphics.FromImage(folder))
      {
        // For size 32: a tab at (1, 5) of 10 by 5, and a body at (1, 8) of 30 by 21.
        int tab = size / 3;
        g.FillRectangle(Brushes.Goldenrod, 1, size / 6, tab, size / 6);
        g.FillRectangle(Brushes.Gold, 1, size / 4, size - 2, size * 2 / 3);
        g.DrawRectangle(Pens.DarkGoldenrod, 1, size / 4, size - 3, size * 2 / 3);
      }
      list.Images.Add(folder);

      Bitmap file = new Bitmap(size, size);
      using (Graphics g = Graphics.FromImage(file))
      {
        // For size 32 the page is a 21 pixel wide rectangle starting at x = 5.
        g.FillRectangle(Brushes.White, size / 6, 1, size * 2 / 3, size - 2);
        g.DrawRectangle(Pens.Gray, size / 6, 1, size * 2 / 3, size - 3);
      }
      list.Images.Add(file);
      return list;
    }

    #endregion Methods

    #region Overrides

    protected override void OnSelectedIndexChanged(EventArgs e)
    {
      if (SelectedItems.Count > 0)
      {
        CatalogListViewItem item = SelectedItems[0] as CatalogListViewItem;
        // A preview is loaded only once, for a file without one; for files that are not images
        // PreviewImage stays null and loading is tried again at the next selection.
        if (item != null && !item.IsDirUp && !item.IsDir && item.PreviewImage == null)
        {
          try
          {
            using (Image image = Image.FromFile(item.FileName))
            {
              // The copy is made so that the image read from the file can be disposed at once,
              // which releases the lock GDI+ holds on the file.
              item.PreviewImage = new Bitmap(image);
            }
          }
          catch (Exception)
          {
            // Not an image file: the entry has no preview.
          }
        }
      }
      base.OnSelectedIndexChanged(e);
    }

    protected override void OnMouseDoubleClick(MouseEventArgs e)
    {
      base.OnMouseDoubleClick(e);
      ListViewItem hit = GetItemAt(e.X, e.Y);
      // A click on empty space gives no item, and OpenItem then does nothing.
      OpenItem(hit as CatalogListViewItem);
    }

    protected override void OnKeyDown(KeyEventArgs e)
    {
      base.OnKeyDown(e);
      if (e.Handled)
      {
        // Handlers of the KeyDown event can set Handled to stop the Enter and Backspace actions
        // below.
        return;
      }
      if (e.KeyCode == Keys.Enter && SelectedItems.Count > 0)
      {
        OpenItem(SelectedItems[0] as CatalogListViewItem);
      }
      else if (e.KeyCode == Keys.Back)
      {
        InvokeDirUp();
      }
    }

    private void OpenItem(CatalogListViewItem item)
    {
      if (item == null)
      {
        return;
      }
      // The up entry is tested first, then directories; only files reach ItemDoubleClick, both
      // from a double click and from Enter.
      if (item.IsDirUp)
      {
        InvokeDirUp();
      }
      else if (item.IsDir)
      {
        CurrentPath = item.FileName;
      }
      else if (ItemDoubleClick != null)
      {
        ItemDoubleClick(this, new CatalogItemEventArgs(item));
      }
    }

    #endregion Overrides

    #region ISupportInitialize

    void ISupportInitialize.BeginInit()
    {
    }

    void ISupportInitialize.EndInit()
    {
    }

    #endregion ISupportInitialize
  }
}
