/*
 * A clickable path box that picks a file through a CyOpenFileDialog, opened by a left click or the
 * first context menu entry; the second entry clears it. Assigning Path stores the value, refreshes
 * the shown text and tooltip, and raises PathChanged. With UseRelativePath on, both the shown text
 * and the Path getter pass through GetRelativePath. That method asks the file type category if one
 * is set, otherwise the IO registry entry for fileType, and falls back to the stored path. The
 * dialog's start folder is chosen in the same category-then-registry order.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Properties;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyGUI.Controls
{
  /// <summary>
  /// Represents a PathLabel based control lets select a file that was registered
  /// within the File Processes using the controls <see cref="CyOpenFileDialog">CyOpenFileDialog</see>.
  /// </summary>
  [ToolboxBitmap(typeof(FilePicker), "Brivelin.CyGUI.Controls.FilePicker.bmp")]
  [ToolboxItem(true)]
  public class FilePicker : PathLabel
  {
    #region Fields (7)

    /// <summary>
    /// Kept so the FileType setter can rewrite the caption of the first menu entry.
    /// </summary>
    private readonly MenuItem chooseMenuItem;
    private readonly ToolTip chooseFileTooltip = new ToolTip();
    private CyFileType fileType;
    private IFileTypeCategory fileTypeCategory;
    private string path = string.Empty;
    private bool useRelativePath = true;
    /// <summary>
    /// Backing delegate for PathChanged, combined and removed by the event accessors.
    /// </summary>
    private EventHandler pathChanged;
    #endregion Fields
    #region Initialization and Lifetime (2)
    /// <summary>
    /// Initializes a new instance of the <see cref="FilePicker"/> class.
    /// </summary>
    public FilePicker() : this(CyFileType.Custom)
    {
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="FilePicker"/> class indicating the associated
    /// <see cref="CyFileType"/> of the object.
    /// </summary>
    /// <param name="fileType">
    /// <see cref="CyFileType"/> of the item to choose.
    /// </param>
    public FilePicker(CyFileType fileType)
    {
      this.fileType = fileType;
      this.BackColor = SystemColors.Window;
      this.BorderStyle = BorderStyle.FixedSingle;
      this.Cursor = Cursors.Hand;
      this.MouseDown += new MouseEventHandler(FilePicker_MouseDown);

      ContextMenu = new ContextMenu();
      // The caption names the registered file type; with no registry entry for fileType it is
      // empty.
      chooseMenuItem = ContextMenu.MenuItems.Add(GetContextMenuItemCaption(), new EventHandler(ChooseMenuItem_Clicked));
      ContextMenu.MenuItems.Add(ResourceHelper.GetString("ControlsComboBoxContextMenu.Item[0].Text"), new EventHandler(ClearMenuItem_Clicked));
      chooseFileTooltip.InitialDelay = 300;
    }

    #endregion Initialization and Lifetime 

    #region EventHandling (6)
    /// <summary>
    /// Occurs when the property <b>Path</b> has changed.
    /// </summary>
    [Description("Occurs when the property 'Path' has changed.")]
    public event EventHandler PathChanged
    {
      add
      {
        pathChanged = (EventHandler)System.Delegate.Combine(pathChanged, value);
      }
      remove
      {
        pathChanged = (EventHandler)System.Delegate.Remove(pathChanged, value);
      }
    }
    /// <summary>
    /// The Path setter calls this with null, so handlers receive a null EventArgs.
    /// </summary>
    protected virtual void FirePathChanged(EventArgs e)
    {
      if (pathChanged != null)
      {
        pathChanged(this, e);
      }
    }
    private void FilePicker_MouseDown(object sender, MouseEventArgs e)
    {
      // Other buttons do nothing here, which leaves the right button to the context menu.
      if (e.Button == MouseButtons.Left)
      {
        OpenFileOpenDialog();
      }
    }

    private void ClearMenuItem_Clicked(object sender, EventArgs e)
    {
      // Going through the setter also refreshes the text and tooltip and raises PathChanged.
      Path = string.Empty;
    }

    private void ChooseMenuItem_Clicked(object sender, EventArgs e)
    {
      OpenFileOpenDialog();
    }
    
    #endregion EventHandling
    #region Methods (5) 
    void OpenFileOpenDialog()
    {
      CyOpenFileDialog d = GetCyOpenFileDialog();

      // Preset the initial dialog path depending on the current setting.
      if (path != null && path.Length > 0 && System.IO.File.Exists(path))
      {
        d.InitialFile = path;
      }
      else if (fileTypeCategory != null)
      {
        // Without an existing file, the category's default folder is used first and the registry
        // entry for fileType next; with neither, the dialog keeps its own start folder.
        d.InitialFolder = new FileSystemFolder(fileTypeCategory.DefaultPaths.GetDefaultPath());
      }
      else
      {
        IORegister reg = IOManager.IORegistry[fileType];
        if (reg != null)
        {
          d.InitialFolder = new FileSystemFolder(reg.DefaultPaths.GetDefaultPath());
        }
      }
 
      // Path changes only on OK; cancelling keeps the current value and raises no event.
      if (d.ShowDialog(this) == DialogResult.OK)
      {
        Path = d.ChosenFile;
      }
    }

    private string GetRelativePath(string path)
    {
      string result = null;

      if (fileTypeCategory != null)
      {
        result = fileTypeCategory.DefaultPaths.GetRelativePath(path);
      }
      else
      {
        IORegister reg = IOManager.IORegistry[fileType];
        if (reg != null)
        {
          result = reg.DefaultPaths.GetRelativePath(path);
        }
      }

      // A null or empty answer, or having neither a category nor a registry entry, gives back the
      // input unchanged.
      if (string.IsNullOrEmpty(result))
      {
        return path;
      }

      return result;
    }

    private void PrepareFilePicker()
    {
      if (useRelativePath)
      {
        Text = GetRelativePath(path);
      }
      else
      {
        Text = path;
      }
      chooseFileTooltip.SetToolTip(this, this.Text);
    }

    private string GetContextMenuItemCaption()
    {
      IORegister fileRegister = IOManager.IORegistry[fileType];
      if (fileRegister != null)
      {
        return string.Format(ResourceHelper.GetString("FilePickerContextMenu.Item[0].Text"), fileRegister.LocalizedFileTypeName);
      }
      else
      {
        return "";
      }
    }

    private CyOpenFileDialog GetCyOpenFileDialog()
    {
      return new CyOpenFileDialog(fileType) { FileTypeCategory = fileTypeCategory};
    }
    #endregion Methods 

    #region Properties (4)

    [Browsable(false)]
    [DefaultValue("")]
    public string Path
    {
      set
      {
        // The value is stored as given, with no check against the old one, so PathChanged fires
        // even when nothing changed.
        path = value;
        PrepareFilePicker();
        FirePathChanged(null);
      }
      get
      {
        // The stored value is converted on every read, so with UseRelativePath on, a read may not
        // return the string that was set.
        if (useRelativePath)
        {
          return GetRelativePath(path);
        }
        else
        {
          return path;
        }
      }
    }

    [Browsable(true)]
    [Category("FilePicker")]
    [DefaultValue(CyFileType.Custom)]
    [Description("The 'CyFileType' to choose by this control.")]
    public CyFileType FileType
    {
      set
      {
        fileType = value;
        if (chooseMenuItem != null)
        {
          chooseMenuItem.Text = GetContextMenuItemCaption();
        }
        // With relative display off, the text does not depend on fileType, so it is left as is.
        if (useRelativePath)
        {
          PrepareFilePicker();
        }
      }
      get
      {
        return fileType;
      }
    }

    [Browsable(false)]
    [DefaultValue(null)]
    public IFileTypeCategory FileTypeCategory
    {
      set
      {
        // Nothing is refreshed here; the new category takes effect at the next dialog, Path read
        // or text update.
        fileTypeCategory = value;
      }
      get
      {
        return fileTypeCategory;
      }
    }

    [Category("FilePicker")]
    [Browsable(true)]
    [DefaultValue(true)]
    [Description("Indicating whether to show and return a relative path if possible or not.")]
    public bool UseRelativePath
    {
      get
      {
        return useRelativePath;
      }
      set
      {
        // Text is not updated here; it follows the new setting at the next Path assignment, while
        // Path reads follow it at once.
        useRelativePath = value;
      }
    }

    #endregion Properties 
  }
}
