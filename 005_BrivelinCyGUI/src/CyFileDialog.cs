/*
 * Implements a modal file open/save dialog built around a catalog list view, a left-hand bar of
 * shortcut folders, a file-name box with auto-complete and a preview pane. Before calling
 * ShowDialog, the caller sets InitialFolder, InitialFile or FileTypeCategory. ShowDialog positions
 * the list and shows the form; on OK it settles the loader, the final extension and the registry's
 * last used path, then disposes the form. While the user browses, list events keep the shared
 * chosenFile field, the file-name box, the preview and the auto-complete list in step.
 * OnFinishingDialog checks the typed name when the dialog closes with OK and can cancel the close.
 * The open and save variants are told apart by runtime type checks against CyOpenFileDialog and
 * CySaveFileDialog.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;

using Config = Brivelin.PrilaZo.GlobalConfig;
using IOManager = Brivelin.PrilaZo.IO.IOManager;
using FileFailureException = Brivelin.PrilaZo.IO.FileFailureException;
using FileSystemFolder = Brivelin.PrilaZo.IO.FileSystemFolder;
using CyFileType = Brivelin.PrilaZo.IO.CyFileType;
using IFileTypeCategory = Brivelin.PrilaZo.IO.IFileTypeCategory;
using IFileTypeDescription = Brivelin.PrilaZo.IO.IFileTypeDescription;
using IORegister = Brivelin.PrilaZo.IO.IORegister;
using ILoader = Brivelin.PrilaZo.IO.ILoader;
using IWriter = Brivelin.PrilaZo.IO.IWriter;
using CatalogViewType = Brivelin.CyGUI.Controls.CatalogViewType;
using ShellSpecialFolderType = Brivelin.PrilaZo.Win32.Shell32Api.ShellSpecialFolderType;

namespace Brivelin.CyGUI
{
    /// <summary>
    /// Brivelin file dialog for file selection or storage.
    /// </summary>
    public class CyFileDialog : Base.CyDialog
    {
        #region fields
        /// <summary>
        /// Absolute path of the selected file, shared by list selection, double-click, InitialFile,
        /// the finish checks and ShowDialog; the finish checks rebuild it from the typed name, so
        /// it holds the final result once the dialog closes with OK.
        /// </summary>
        private string chosenFile;
        private Controls.CatalogListView catalogList;
        private Base.CyListBarItem cyListBarItemDesktop;
        private Base.CyListBarItem cyListBarItemMyDocuments;
        private Base.CyListBarItem cyListBarItemReadonly;
        private Base.CyListBarItem cyListBarItemWritable;
        private Base.CyListBarItem cyListBarItemCatalogs;
        private Base.CyListBar cyListBarSelectionBar;
        private Label closeButton;
        private Controls.PathLabel pathLabel;
        private ColumnHeader columnHdr;
        private ComboBox fileTypeCombo;
        private Infragistics.Win.Misc.UltraGroupBox previewGroup;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor previewCheckBox;
        private Controls.AutoCompleteComboBox fileNameCombo;
        private Controls.PreviewPictureBox previewBox;
        private Label previewLabel;
        private Label previewNameLabel;
        private Label fileNameLabel;
        private Label fileTypeLabel;
        private System.Windows.Forms.Button linkButton;
        private System.Windows.Forms.Button upButton;
        private System.Windows.Forms.Button viewButton;
        private System.Windows.Forms.Button newFolderButton;
        private System.Windows.Forms.Button propButton;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Folder the list opens in when ShowDialog runs; stays null until set by InitialFolder or
        /// InitialFile, and ShowDialog then falls back to the Desktop.
        /// </summary>
        protected FileSystemFolder initialFolder;
        /// <summary>
        /// Together with initialFileTypeID, selects the IORegistry entry used for default paths and
        /// for recording the last used path.
        /// </summary>
        protected CyFileType initialFileType;
        /// <summary>
        /// When set, its default paths take priority over the registry entry for the two folder
        /// shortcut buttons.
        /// </summary>
        protected IFileTypeCategory fileTypeCategory;
        /// <summary>
        /// Loader and writer follow the file type combo; the loader may also be found later from
        /// the chosen file's extension.
        /// </summary>
        internal ILoader loader;
        internal IWriter writer;
        #endregion

        #region constructor
        /// <summary>
        /// Creates a new cy file dialog.
        /// </summary>
        public CyFileDialog() : this(CyFileType.Any, -1)
        {}
        /// <summary>
        /// Creates a new cy file dialog with the specified file types that are available.
        /// </summary>
        public CyFileDialog(CyFileType fileType, int fileTypeID)
            : this(fileType, fileTypeID, Base.DialogCreateFlags.HelpButton | Base.DialogCreateFlags.SizableArrow)
        {}

        /// <summary>
        /// -1 means no custom type ID; the registry is then indexed by initialFileType instead of
        /// by ID.
        /// </summary>
        protected int initialFileTypeID = -1;
        
        /// <summary>
        /// Creates a new cy file dialog with the specified file types that are available.
        /// </summary>
        public CyFileDialog(CyFileType fileType, int fileTypeID, Base.DialogCreateFlags dialogCreateFlags)
            : base(dialogCreateFlags)
        {
            // Required for Windows Form Designer support
            InitializeComponent();

            // Kept for ShowDialog and the folder buttons, which look up the registry entry only
            // when they run.
            initialFileType = fileType;
            initialFileTypeID = fileTypeID;

            // set button tooltips
            ToolTips.SetToolTip(this.linkButton, ResourceHelper.GetString("CyFileDialog.Button.Link.ToolTip"));
            // Tooltip texts come from string resources, so the wording is localised outside this
            // code.
            ToolTips.SetToolTip(this.upButton, ResourceHelper.GetString("CyFileDialog.Button.Up.ToolTip"));
            ToolTips.SetToolTip(this.viewButton, ResourceHelper.GetString("CyFileDialog.Button.View.ToolTip"));
            ToolTips.SetToolTip(this.propButton, ResourceHelper.GetString("CyFileDialog.Button.Prop.ToolTip"));


            // disable file description button
            propButton.Enabled = false;


            // initialize custom shown catalog list/tree
            catalogList.AutoUpdate = false;
            // The designer leaves RootPath empty; here the root is set to the Desktop with
            // AutoUpdate off, and automatic updates are switched on again afterwards.
            catalogList.SetRootFolder(ShellSpecialFolderType.Desktop);
            catalogList.AutoUpdate = true;
        }

        #endregion
        #region dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Standard dispose pattern: managed components are released only on an explicit
            // Dispose, never during finalisation.
            if(disposing)
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            // ShowDialog calls Dispose on itself, so this runs at the end of every showing as well
            // as on explicit disposal.
            base.Dispose(disposing);
        }
        #endregion


        /// <summary>
        /// Validates the user's entry when the dialog is closing; setting e.Cancel keeps the dialog
        /// open, and each failed check shows its own error message first.
        /// </summary>
        protected override void OnFinishingDialog(object sender, Base.CyFinishDialogEventArgs e)
        {
            // The base handler runs first; a close that is not OK, such as Cancel, skips every
            // check below.
            base.OnFinishingDialog(sender, e);
			
            if (e.Result != DialogResult.OK)
            {
                return;
            }
			
            // check if filename input is empty
            if(fileNameCombo.Text.Length == 0)
            {
                // An empty file name box is rejected whatever the dialog type.
                DialogResult res = MessageBox.Show(this,
                                                   ResourceHelper.GetString("CyGUI.FileDlg.Err.NoFile.Text"),
                                                   this.Text,
                                                   MessageBoxButtons.OK,
                                                   MessageBoxIcon.Error);
                e.Cancel = true;
                return;
            }

            // check if file has to be saved in a folder
            if(catalogList.CurrentPath.Length == 0 && this is CySaveFileDialog)
            {
                // A save needs a folder path; with CurrentPath empty the save is refused and the
                // dialog stays open.
                MessageBox.Show(this,
                                ResourceHelper.GetString("CyGUI.FileDlg.Err.NotAFolder.Text"),
                                this.Text,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
                e.Cancel = true;
                return;
            }

            // strip off any quotes
            string fileName = fileNameCombo.Text;
            // Only one quote is removed from each end, so the text "\"plan.abc\"" becomes
            // plan.abc.
            if(fileName.StartsWith(QUOTE))
            {
                fileName = fileName.Remove(0, QUOTE.Length);
            }
            if(fileName.EndsWith(QUOTE))
            {
                fileName = fileName.Remove(fileName.Length - QUOTE.Length, QUOTE.Length);
            }


            // setup chosenFile; if it is an absolute path, keep it,
            // otherwise make it absolute (relative to catalogList.CurrentPath)
            string workDir = Directory.GetCurrentDirectory();
            // File.Exists resolves a relative name against the process working directory. If the
            // name exists there and that directory is not the list's folder (compared ignoring
            // case), the name is kept as typed. Otherwise it is combined with CurrentPath, so
            // "plan.abc" in folder C:\d gives C:\d\plan.abc; an absolute typed path survives
            // Path.Combine unchanged.
            if(File.Exists(fileName))
            {
                if(String.Compare(workDir, catalogList.CurrentPath, true) != 0)
                {
                    // ok, that file exists; no change to the working
                    // directory was performed, so there was no path
                    // prefix in the filename
                    chosenFile = fileName;
                }
                else
                {
                    // prepend the catalog path as the given fileName is
                    // relative to currentPath
                    chosenFile = Path.Combine(catalogList.CurrentPath, fileName);
                }
            }
            else
            {
                // prepend the catalog path as the given fileName is
                // relative to currentPath
                chosenFile = Path.Combine(catalogList.CurrentPath, fileName);
            }

            // CyOpenFileDialog specific tests
            if(this is CyOpenFileDialog)
            {
                // Opening requires the resolved file to exist already.
                if(!File.Exists(chosenFile))
                {
                    MessageBox.Show(this,
                                    ResourceHelper.GetString("CyGUI.FileDlg.Err.NotExisting.Text"),
                                    this.Text,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                    e.Cancel = true;
                    return;
                }
            }

            // CySaveFileDialog specific tests
            if(this is CySaveFileDialog) 
            {
                // overwrite old file?
                if(File.Exists(chosenFile))
                {
                    // The warning shows the full resolved path below the resource text, separated
                    // by a blank line.
                    string message = ResourceHelper.GetString("CyGUI.FileDlg.Err.Exists.Text")
                                     + Environment.NewLine + Environment.NewLine
                                     + chosenFile;
                    // Button2, Cancel, is the default, so pressing Enter does not overwrite; any
                    // answer other than OK cancels the close.
                    if(MessageBox.Show(this,
                                       message,
                                       this.Text,
                                       MessageBoxButtons.OKCancel,
                                       MessageBoxIcon.Question,
                                       MessageBoxDefaultButton.Button2) != DialogResult.OK)
                    {
                        e.Cancel = true;
                        return;
                    }
                }
            }
        }
        
        #region properties
        /// <summary>
        /// Setter only. A null value is ignored; once a folder exists its values are copied into
        /// the same object rather than replacing the reference.
        /// </summary>
        [Browsable(false)]
        public FileSystemFolder InitialFolder {
            set {
                if(value == null)
                {
                    return;
                }
                if(this.initialFolder == null)
                {
                    this.initialFolder = value;
                }
                else
                {
                    this.initialFolder.CopyValuesFrom(value);
                }
            }
        }

        /// <summary>
        /// Ignored when null or when the file does not exist; otherwise its directory becomes the
        /// initial folder and ShowDialog preselects the file in the list.
        /// </summary>
        [Browsable(false)]
        public string InitialFile {
            set {
                if(value == null)
                    return;
                if(!File.Exists(value))
                    return;
                if(initialFolder == null)
                {
                    initialFolder = new FileSystemFolder(Path.GetDirectoryName(value));
                }
                else
                {
                    initialFolder.Path = Path.GetDirectoryName(value);
                }
                chosenFile = value;
            }
        }	
		
        /// <summary>
        /// Read by the caller after ShowDialog returns OK; it stays readable after the form is
        /// disposed because it is a plain field.
        /// </summary>
        [Browsable(false)]
        public string ChosenFile {
            get {
                return chosenFile;
            }
        }
		
        /// <summary>
        /// The filter currently applied to the list, taken from the file type combo selection.
        /// </summary>
        [Browsable(false)]
        public IFileTypeDescription ChosenFilter {
            get {
                return catalogList.Filter;
            }
        }
		
        /// <summary>
        /// Optional category whose default paths override the registry entry for the folder
        /// shortcut buttons.
        /// </summary>
        [Browsable(false)]
        public IFileTypeCategory FileTypeCategory {
            get {
                return fileTypeCategory;
            }
            set {
                fileTypeCategory = value;
            }
        }
        /// <summary>
        /// Internal access for derived dialogs to the list and the file type combo.
        /// </summary>
        internal Controls.CatalogListView CatalogList {
            get {
                return catalogList;
            }
        }

        internal ComboBox ComboBoxFileType {
            get {
                return fileTypeCombo;
            }
        }

        /// <summary>
        /// Enables and checks the preview box together, or clears both; the preview shows only when
        /// both are true.
        /// </summary>
        internal bool PreviewState {
            set {
                this.previewCheckBox.Enabled = value;
                this.previewCheckBox.Checked = value;
            }
        }
        #endregion


        /// <summary>
        /// Show the file-dialog without parent window.
        /// </summary>
        /// <returns>Returns System.Windows.Forms.DialogResult</returns>
        public new DialogResult ShowDialog()
        {
            // Forwards to the owner overload with no parent window, so every showing goes through
            // the same setup.
            return ShowDialog((IWin32Window)null);
        }

        /// <summary>
        /// Dialog objects are not supported by the file dialog.
        /// </summary>
        /// <param name="dialogObject"></param>
        /// <returns>Nothing.</returns>
        public new DialogResult ShowDialog(Base.ICyDialogObject dialogObject)
        {
            // Always throws; this dialog cannot be shown with a dialog object.
            throw new Brivelin.PrilaZo.BaseException("CyFileDialog does not support dialog objects.");
        }

        /// <summary>
        /// Show the file-dialog with parent window.
        /// </summary>
        /// <param name="owner">Specifies the parent window to the current dialog.</param>
        /// <returns>Returns System.Windows.Forms.DialogResult</returns>
        public new DialogResult ShowDialog(IWin32Window owner)
        {
            // Without an initial folder the dialog opens on the Desktop.
            if(initialFolder == null)
            {
                initialFolder = new FileSystemFolder(ShellSpecialFolderType.Desktop);
            }
            // Virtual shell folders have no plain path, so they are selected by special folder
            // type instead of by CurrentPath.
            if(initialFolder.IsVirtual)
            {
                catalogList.SetCurrentFolder(initialFolder.SpecialFolderType);
            }
            else
            {
                catalogList.CurrentPath = initialFolder.Path;
            }

            // Starts each showing as Cancel; OnCatalogDoubleClick switches it to OK when a file is
            // double-clicked.
            finishDialogEventArgs = new Base.CyFinishDialogEventArgs(DialogResult.Cancel);

            catalogList.EnableDoubleBuffering();
            // A preselected file is selected in the list, and that selection refreshes the
            // preview; with no preselection the preview state is applied directly.
            if(chosenFile != null && chosenFile.Length > 0)
            {
                catalogList.SelectItem(chosenFile);
            }
            else
            {
                PreviewStateChanged();
            }

            // Blocks until the form closes; OnFinishingDialog has already resolved chosenFile to
            // an absolute path for an OK result.
            DialogResult res = base.ShowDialog(owner, (Base.CyDialogData)null);

            if(res == DialogResult.OK)
            {
                // A loader already set from the file type combo is kept; otherwise one is looked
                // up from the chosen file's extension.
                if(this is CyOpenFileDialog && this.loader == null)
                {
                    loader = IOManager.FindLoaderByExtension(chosenFile);
                }
                // Saving makes the extension match the selected type. No extension gets the
                // default one appended, so C:\d\plan becomes C:\d\plan.ext; an extension the
                // current filter excludes is kept and the default is appended after it, so
                // plan.txt becomes plan.txt.ext.
                if(this is CySaveFileDialog)
                {
                    string ext = Path.GetExtension(chosenFile);
                    if(ext.Length == 0)
                    {
                        this.chosenFile = AdjustExtension(chosenFile);
                    }
                    else
                    {
                        IFileTypeDescription currFilter = catalogList.Filter;
                        if(currFilter != null)
                        {
                            if(!currFilter.IncludesExtension(ext))
                            {
                                chosenFile = AdjustExtension(chosenFile);
                            }
                        }	
                    }
                }

                
                // The folder of the result is stored as the registry entry's last used path, found
                // by custom ID when one was given and by file type otherwise.
                if(initialFileType == CyFileType.Custom && initialFileTypeID >= 0)
                {
                    IOManager.IORegistry[initialFileTypeID].DefaultPaths.LastUsedPath = Path.GetDirectoryName(chosenFile);
                }
                else
                {
                    IOManager.IORegistry[initialFileType].DefaultPaths.LastUsedPath = Path.GetDirectoryName(chosenFile);
                }

            }
            // The form is disposed before returning, even on Cancel.
            this.Dispose();
            return res;
        }		
		
		
        /// <summary>
        /// Fires when the dialog is activated and gives the focus to the list view
        /// or the filename combobox.
        /// </summary>
        private void OnActivated(object sender, EventArgs e)
        {
            // Open dialogs focus the list so the user can browse; save dialogs focus the name box
            // so the user can type. The Focus result is not used.
            if(this is CyOpenFileDialog)
            {
                bool res = catalogList.Focus();  // set focus to the listview
            }
            else if(this is CySaveFileDialog)
            {
                bool res = fileNameCombo.Focus();  // set focus to the combobox
            }
        }


        /// <summary>
        /// Fires when the dialog was resized.
        /// </summary>
        private void OnFileDialogLayoutChanged(object sender, LayoutEventArgs e)
        {
            // Only a ClientSize change of the dialog itself triggers the relayout; layout passes
            // for child controls are ignored.
            if(e != null)
            {
                if((e.AffectedControl is CyFileDialog) && (e.AffectedProperty == "ClientSize"))
                {
                    // Layout is suspended while every control is moved so the form lays out once
                    // at ResumeLayout.
                    SuspendLayout();
                    // catch all width
                    int totalClientWidth = previewCheckBox.Right - catalogList.Left;
                    // adjust catalog size.
                    catalogList.Height = cyListBarSelectionBar.Height;
                    // The list and the preview group each take half of the width less a 4 pixel
                    // gap: with totalClientWidth 604 both are (int)(0.5 * 600) = 300 wide, and the
                    // preview starts 4 pixels right of the list.
                    catalogList.Width = ((int)(0.50f * (totalClientWidth - 4)));

                    // move preview window
                    previewGroup.Left = catalogList.Right + 4;
                    // adjust preview window size.
                    previewGroup.Height = cyListBarSelectionBar.Height - fileTypeCombo.Height - 4 - fileNameCombo.Height - 4;
                    // Preview height leaves room for the two combos and two 4 pixel gaps, so with
                    // a bar 400 high and combos 21 high the group is 400 - 21 - 4 - 21 - 4 = 350
                    // and the type combo ends level with the bar.
                    previewGroup.Width = ((int)(0.50f * (totalClientWidth - 4)));

                    // locate path-strip near position of the catalog size.
                    pathLabel.Width = catalogList.Width;
                    // locate hte buttons on the path-strip
                    linkButton.Left = pathLabel.Left + pathLabel.Width + 4;
                    // The path-strip buttons are chained left to right, each 4 pixels after the
                    // previous one.
                    upButton.Left = linkButton.Left + linkButton.Width + 4;
                    viewButton.Left = upButton.Left + upButton.Width + 4;
                    propButton.Left = viewButton.Left + viewButton.Width + 4;

                    fileNameCombo.Left = previewGroup.Left;
                    fileNameCombo.Top = previewGroup.Bottom + 4;
                    fileNameCombo.Width = previewGroup.Width;
                    fileTypeCombo.Left = previewGroup.Left;
                    fileTypeCombo.Top = fileNameCombo.Bottom + 4;
                    fileTypeCombo.Width = previewGroup.Width;

                    // set width of the preview label
                    fileTypeLabel.Width = previewGroup.Width - 16;
                    // The labels are stacked upwards from the group bottom, 48 pixels above it,
                    // each 4 pixels above the next, and the preview image fills the rest above
                    // them.
                    fileTypeLabel.Top = previewGroup.Bottom - 48 - fileTypeLabel.Height;
                    // position lablel and file combobox
                    fileNameLabel.Top = fileTypeLabel.Top - 4 - fileNameLabel.Height + 3; // calibration offset
                    // position lablel and file combobox
                    previewNameLabel.Top = fileNameLabel.Top - 4 - previewNameLabel.Height;
                    // The +3 offsets shift a label and its caption closer together.
                    previewLabel.Top = previewNameLabel.Top - 4 - previewLabel.Height + 3; // calibration offset
                    // resize preview image based on the currently set widths
                    previewBox.Height = previewLabel.Top - 8 - previewBox.Top;
                    // The preview image is as wide as the labels, 16 pixels narrower than the
                    // group.
                    previewBox.Width = fileTypeLabel.Width;

                    // Applies all the size and position changes above in one layout pass.
                    ResumeLayout();
                }
            }
        }

        /// <summary>
        /// Fires when the path of the list control has changed
        /// and updates the path-strip.
        /// </summary>
        private void OnPathChanged(object sender, Controls.CatalogPathEventArgs e)
        {
            // Events without a folder change nothing.
            if(e.Folder == null)
            {
                return;
            }
            if(e.Folder.IsVirtual)
            {
                // Virtual folders show their display name from the special folder table instead of
                // a path; the full text is also set as the tooltip because the strip may truncate
                // it.
                pathLabel.Text = (string)FileSystemFolder.specialFolderNames[e.Folder.SpecialFolderType];
            }
            else
            {
                pathLabel.Text = e.Folder.Path;
            }
            ToolTips.SetToolTip(pathLabel, pathLabel.Text);

            // At the list's root there is no parent, so the button wired to OnUpButtonClick is
            // disabled there.
            if(catalogList.IsRoot)
            {
                linkButton.Enabled = false;
                return;
            }
            linkButton.Enabled = true;
        }
        /// <summary>
        /// Fires when the selection in the list control has been changed
        /// and updates the filename box, the preview picture box or
        /// the preview label caption.
        /// </summary>
        private void OnCatalogIndexChanged(object sender, EventArgs e)
        {
            // The description button is disabled on every selection change and re-enabled only for
            // a file with a description beside it.
            propButton.Enabled = false;
            if(catalogList.SelectedItems.Count > 0)
            {
                // With multiple selection only the first selected item counts.
                Controls.CatalogListViewItem item = (Controls.CatalogListViewItem)catalogList.SelectedItems[0];
                if(!item.IsDir)
                {
                    // Selecting a file updates chosenFile at once, so the description button and
                    // the finish checks see it.
                    chosenFile = item.FileName;

                    previewBox.PreviewDescription = item.PreviewDescription;
                    previewBox.PreviewName = item.PreviewName;
                    if(item.PreviewImage != null)
                    {
                        // The preview gets its own copy of the item image rather than sharing the
                        // item's bitmap.
                        previewBox.PreviewImage = new Bitmap(item.PreviewImage);
                    }
                    else
                    {
                        previewBox.PreviewImage = null;
                    }

                    // enable the catalog description button
                    if(File.Exists(Path.ChangeExtension(chosenFile, ".desc.xml")))
                    {
                        // The description file sits beside the selected file: C:\d\plan.abc checks
                        // for C:\d\plan.desc.xml.
                        propButton.Enabled = true;
                    }

                    // Only the bare file name goes into the box; OnFinishingDialog later resolves
                    // it against the current folder.
                    fileNameCombo.Text = Path.GetFileName(chosenFile);
                }
                else
                {
                    // A selected directory clears the preview and the file name but leaves
                    // chosenFile unchanged.
                    previewBox.PreviewDescription = string.Empty;
                    previewBox.PreviewName = string.Empty;
                    previewBox.PreviewImage = null;
                    fileNameCombo.Text = string.Empty;
                }
                // Pushes the new preview name and description into the labels if the preview is
                // on.
                PreviewStateChanged();
                return;
            }
            // With nothing selected only the name box is cleared; the preview keeps its last
            // content.
            fileNameCombo.Text = string.Empty;
        }

        /// <summary>
        /// Fires when the files of the currently displayed folder
        /// have been updated into the file name list of the auto
        /// complete list.
        /// </summary>
        private void OnCatalogListViewUpdated(object sender, EventArgs e)
        {
            // clear the Hidden List of the auto complete combo box
            fileNameCombo.HiddenList.Clear();

            // update the Hidden List for the auto complete text box
            foreach(Controls.CatalogListViewItem item in catalogList.Items)
            {
                // The auto-complete list is rebuilt from scratch after each list update and holds
                // only the titles of files, never directories.
                if(!item.IsDir)
                {
                    fileNameCombo.HiddenList.Add(item.FileTitle);
                }
            }
        }

        /// <summary>
        /// Fires when an item on the list has been double-clicked
        /// and closes the dialog if it is a file. Directories will
        /// be handled by the catalog list.
        /// </summary>
        private void OnCatalogDoubleClick(object sender, Controls.CatalogItemEventArgs e)
        {
            // Double-clicking a directory is left to the catalog list, which handles its own
            // navigation.
            if(!e.Item.IsDir)
            {
                // Sets the result to the item's full path and marks the finish arguments as OK
                // before closing, so ShowDialog sees an OK result.
                SetChosenFile(e.Item.FileName);

                finishDialogEventArgs.Cancel = false;
                finishDialogEventArgs.Result = DialogResult.OK;

                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }


        /// <summary>
        /// Fires when one of the special folder buttons on the left
        /// has been pressed and refreshes the catalog list appropriately.
        /// </summary>
        private void OnDesktopButtonClick(object sender, EventArgs e)
        {
            // The shortcut bar buttons switch the list to a shell special folder or to the
            // configured catalog path.
            catalogList.SetCurrentFolder(ShellSpecialFolderType.Desktop);
        }

        private void OnMyDocsButtonClick(object sender, EventArgs e)
        {
            catalogList.SetCurrentFolder(ShellSpecialFolderType.MyDocuments);
        }

        private void OnCatalogsButtonClick(object sender, EventArgs e)
        {
            catalogList.CurrentPath = Config.CatalogPath;
        }

        private void OnReadonlyFolderButtonClick(object sender, EventArgs e)
        {
            // The registry entry is chosen the same way as in ShowDialog: by custom ID when one
            // was given, otherwise by file type.
            IORegister register;
            if(this.initialFileType == CyFileType.Custom && this.initialFileTypeID >= 0)
            {
                register = IOManager.IORegistry[initialFileTypeID];
            }
            else
            {
                register = IOManager.IORegistry[initialFileType];
            }
			
            // A set FileTypeCategory wins over the registry entry; if both are null the click does
            // nothing. This button uses the default path, the next one the user path.
            if(this.fileTypeCategory != null)
            {
                catalogList.CurrentPath = fileTypeCategory.DefaultPaths.GetDefaultPath();
            }
            else if (register != null)
            {	
                catalogList.CurrentPath = register.DefaultPaths.GetDefaultPath();
            }
        }

        private void OnWritableFolderButtonClick(object sender, EventArgs e)
        {
            IORegister register;
            if(this.initialFileType == CyFileType.Custom && this.initialFileTypeID >= 0)
            {
                register = IOManager.IORegistry[initialFileTypeID];
            }
            else
            {
                register = IOManager.IORegistry[initialFileType];
            }
			
            // Same lookup as the button above, but it navigates to the user path instead of the
            // default path.
            if(this.fileTypeCategory != null)
            {
                catalogList.CurrentPath = fileTypeCategory.DefaultPaths.GetUserPath();
            }
            else if (register != null)
            {	
                catalogList.CurrentPath = register.DefaultPaths.GetUserPath();
            }
        }

        
        /// <summary>
        /// Fires when one of the buttons on the path-strip
        /// has been pressed and refreshes the catalog list appropriately.
        /// </summary>
        private void OnUpButtonClick(object sender, EventArgs e)
        {
            // Moves the list to the parent of the current folder.
            catalogList.InvokeDirUp();
        }


        private void OnViewButtonClick(object sender, EventArgs e)
        {

            // Toggles between small and large items; any view other than SmallItems switches to
            // SmallItems. Double buffering is enabled again after each view change.
            if(catalogList.CatalogView == CatalogViewType.SmallItems)
            {
                catalogList.CatalogView = CatalogViewType.LargeItems;
                catalogList.EnableDoubleBuffering();
            }
            else
            {
                catalogList.CatalogView = CatalogViewType.SmallItems;
                catalogList.EnableDoubleBuffering();
            }
        }

        private void OnNewFolderButtonClick(object sender, EventArgs e)
        {
            // Asks for a name, starting from a resource default text.
            EditTextDialog newFolderDlg = new EditTextDialog(ResourceHelper.GetString("CyGUI.FileDlg.NewFolder.NewFolderString"));
            newFolderDlg.Title = ResourceHelper.GetString("CyFileDialog.Button.NewFolder.ToolTip");

            if(newFolderDlg.ShowDialog() == DialogResult.OK)
            {
                string folderName = newFolderDlg.CurrentValue;

                // strip not allowed chars from folder name
                char[] invChars = Path.GetInvalidFileNameChars();
                // Each invalid file name character is replaced by an underscore, so "a|b" becomes
                // "a_b".
                for(int i = 0; i < invChars.Length; i++)
                {
                    // Uses the platform's invalid file name characters, so separators such as '\'
                    // are replaced as well.
                    if(folderName.IndexOf(invChars[i]) >= 0)
                    {
                        folderName = folderName.Replace(invChars[i], '_');
                    }
                }
				
                // check if current folder is invalid (i.e. no valid folder)
                if(String.IsNullOrEmpty(catalogList.CurrentPath))
                {
                    // A folder can only be created inside a real folder path, not while the list
                    // shows a virtual folder.
                    MessageBox.Show(this,
                                    ResourceHelper.GetString("CyGUI.FileDlg.NewFolder.NotValidString"),
                                    ResourceHelper.GetString("CyFileDialog.Button.NewFolder.ToolTip"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                    return;
                }
				
                try
                {
                    // Directory.CreateDirectory also succeeds when the folder already exists, so a
                    // duplicate name is not reported.
                    DirectoryInfo newFolder = Directory.CreateDirectory(Path.Combine(catalogList.CurrentPath, folderName));
                }
                catch(System.Exception ex)
                {
                    // log exception description
                    CyUtil.Logging.Log(this,
                                       "Cannot create folder",
                                       ex.Message,
                                       CyUtil.LoggingType.Error);
                    // The raw exception message is shown to the user after it has been logged.
                    MessageBox.Show(this,
                                    ex.Message,
                                    ResourceHelper.GetString("CyFileDialog.Button.NewFolder.ToolTip"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                    // A failed creation is logged and reported, and the list is not refreshed.
                    return;
                }
				
                // update the list view
                catalogList.UpdateListView();
            }
        }

        /// <summary>
        /// Fires when pressing the catalog description button and
        /// displays the catalog description.
        /// </summary>
        private void OnCatalogDescriptionButtonClick(object sender, EventArgs e)
        {
            // Opens the description file next to chosenFile with the program the shell associates
            // with it; nothing happens if the file has gone.
            string catalogPathFileName = Path.ChangeExtension(chosenFile, ".desc.xml");
            if(File.Exists(catalogPathFileName))
            {
                Process proc = Process.Start(catalogPathFileName);
            }
        }

        /// <summary>
        /// Fires when the 'FileType Selection' has been changed.
        /// </summary>
        private void OnFileTypeSelectionChange(object sender, EventArgs e)
        {
            // Assumes the selected combo item is a FileFilterComboItem; its file type becomes the
            // list filter.
            catalogList.Filter = ((FileFilterComboItem)fileTypeCombo.SelectedItem).FileType;

            if(this is CyOpenFileDialog)
            {
                // update current loader
                loader = ((FileFilterComboItem)fileTypeCombo.SelectedItem).Loader;
            }

            if(this is CySaveFileDialog)
            {
                // update current writer
                writer = ((FileFilterComboItem)fileTypeCombo.SelectedItem).Writer;
                // Save dialogs that offer options refresh their options grid whenever the writer
                // changes.
                if(this is Base.ICyDialogOptionsProvider)
                {
                    ((Base.ICyDialogOptionsProvider)this).UpdateGrid();
                }
            }
        }

        /// <summary>
        /// Fires when the preview checkbox state has been changed.
        /// </summary>
        private void OnPreviewStateChange(object sender, EventArgs e)
        {
            // Re-applies the preview settings whenever the checkbox changes.
            PreviewStateChanged();
        }


        #region public methods
        #endregion
        #region protected methods
        /// <summary>
        /// Lets derived dialogs set the result path directly, without the finish checks that
        /// resolve typed names.
        /// </summary>
        protected void SetChosenFile(string path)
        {
            chosenFile = path;
        }

        /// <summary>
        /// Puts a suggested name into the name box, dropping any folder part. Without an extension
        /// the first extension of the selected type is appended, so C:\d\plan becomes plan.ext.
        /// Path errors are swallowed and leave the box unchanged.
        /// </summary>
        protected void SetSuggestedFile(string suggestedPath)
        {
            if(!String.IsNullOrEmpty(suggestedPath))
            {
                try
                {
                    string dirname = Path.GetDirectoryName(suggestedPath);
                    string filename = suggestedPath;
                    if(!String.IsNullOrEmpty(dirname))
                    {
                        filename = Path.GetFileName(suggestedPath);
                    }
                    if(String.IsNullOrEmpty(Path.GetExtension(suggestedPath)))
                    {
                        // file has no extension --> add default ext
                        if(this.fileTypeCombo.SelectedItem != null)
                        {
                            FileFilterComboItem fileFilterCombo = this.fileTypeCombo.SelectedItem as FileFilterComboItem;
                            if(fileFilterCombo != null)
                            {
                                filename = filename + fileFilterCombo.FileType.Extensions[0];
                            }
                        }
                    }
                    this.fileNameCombo.Text = filename;
                }
                catch
                {}
            }
        }
        #endregion
        #region private methods
        /// <summary>
        /// Appends the default extension of the selected type without removing any existing one;
        /// expects a FileFilterComboItem to be selected. A null file type returns the name
        /// unchanged.
        /// </summary>
        private string AdjustExtension(string fileName)
        {
            IFileTypeDescription fileFilterObj = ((FileFilterComboItem)fileTypeCombo.SelectedItem).FileType;
            if(fileFilterObj != null)
            {
                return fileName + fileFilterObj.DefaultExtension;
            }
            return fileName;
        }

        /// <summary>
        /// The preview is on only when the checkbox is both enabled and checked; the labels then
        /// copy the name and description held by the preview box, and otherwise they are emptied.
        /// </summary>
        private void PreviewStateChanged()
        {
            if(previewCheckBox.Enabled && previewCheckBox.Checked)
            {
                previewGroup.Enabled = true;
                previewBox.Enabled = true;
                previewLabel.Enabled = true;
                previewNameLabel.Enabled = true;
                fileNameLabel.Enabled = true;
                fileTypeLabel.Enabled = true;
                previewBox.ShowPreview = true;
                previewNameLabel.Text = previewBox.PreviewName;
                fileTypeLabel.Text = previewBox.PreviewDescription;
            }
            else
            {
                previewGroup.Enabled = false;
                previewBox.Enabled = false;
                previewLabel.Enabled = false;
                previewNameLabel.Enabled = false;
                fileNameLabel.Enabled = false;
                fileTypeLabel.Enabled = false;
                previewBox.ShowPreview = false;
                previewNameLabel.Text = string.Empty;
                fileTypeLabel.Text = string.Empty;
            }
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CyFileDialog));
            this.catalogList = new Brivelin.CyGUI.Controls.CatalogListView(this.components);
            this.columnHdr = new System.Windows.Forms.ColumnHeader();
            this.cyListBarSelectionBar = new Brivelin.CyGUI.Base.CyListBar();
            this.cyListBarItemDesktop = new Brivelin.CyGUI.Base.CyListBarItem();
            this.cyListBarItemMyDocuments = new Brivelin.CyGUI.Base.CyListBarItem();
            this.cyListBarItemCatalogs = new Brivelin.CyGUI.Base.CyListBarItem();
            this.cyListBarItemReadonly = new Brivelin.CyGUI.Base.CyListBarItem();
            this.cyListBarItemWritable = new Brivelin.CyGUI.Base.CyListBarItem();
            this.closeButton = new System.Windows.Forms.Label();
            this.pathLabel = new Brivelin.CyGUI.Controls.PathLabel();
            this.previewGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.previewNameLabel = new System.Windows.Forms.Label();
            this.previewLabel = new System.Windows.Forms.Label();
            this.previewBox = new Brivelin.CyGUI.Controls.PreviewPictureBox();
            this.fileTypeLabel = new System.Windows.Forms.Label();
            this.fileNameLabel = new System.Windows.Forms.Label();
            this.fileTypeCombo = new System.Windows.Forms.ComboBox();
            this.previewCheckBox = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.fileNameCombo = new Brivelin.CyGUI.Controls.AutoCompleteComboBox();
            this.propButton = new System.Windows.Forms.Button();
            this.linkButton = new System.Windows.Forms.Button();
            this.upButton = new System.Windows.Forms.Button();
            this.viewButton = new System.Windows.Forms.Button();
            this.newFolderButton = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.catalogList)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cyListBarSelectionBar)).BeginInit();
            this.cyListBarSelectionBar.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.previewGroup)).BeginInit();
            this.previewGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.previewBox)).BeginInit();
            this.SuspendLayout();
            // 
            // catalogList
            // 
            this.catalogList.AllowDrop = true;
            this.catalogList.AutoUpdate = true;
            this.catalogList.CatalogView = Brivelin.CyGUI.Controls.CatalogViewType.LargeItems;
            this.catalogList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHdr});
            this.catalogList.CurrentPath = "";
            this.catalogList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            resources.ApplyResources(this.catalogList, "catalogList");
            this.catalogList.Name = "catalogList";
            this.catalogList.RootPath = "";
            this.catalogList.ShowFileNameAsItemText = true;
            this.catalogList.CurrenPathChanged += new Brivelin.CyGUI.Controls.CatalogPathEventHandler(this.OnPathChanged);
            this.catalogList.SelectedIndexChanged += new System.EventHandler(this.OnCatalogIndexChanged);
            this.catalogList.ListViewUpdated += new System.EventHandler(this.OnCatalogListViewUpdated);
            this.catalogList.ItemDoubleClick += new Brivelin.CyGUI.Controls.CatalogItemEventHandler(this.OnCatalogDoubleClick);
            // 
            // columnHdr
            // 
            resources.ApplyResources(this.columnHdr, "columnHdr");
            // 
            // cyListBarSelectionBar
            // 
            resources.ApplyResources(this.cyListBarSelectionBar, "cyListBarSelectionBar");
            this.cyListBarSelectionBar.ImageList = null;
            this.cyListBarSelectionBar.Items.AddRange(new Brivelin.CyGUI.Base.CyListBarItem[] {
            this.cyListBarItemDesktop,
            this.cyListBarItemMyDocuments,
            this.cyListBarItemCatalogs,
            this.cyListBarItemReadonly,
            this.cyListBarItemWritable});
            this.cyListBarSelectionBar.Name = "cyListBarSelectionBar";
            // 
            // cyListBarItemDesktop
            // 
            this.cyListBarItemDesktop.Images.Focus = -1;
            this.cyListBarItemDesktop.Images.FocusImage = null;
            this.cyListBarItemDesktop.Images.Normal = -1;
            this.cyListBarItemDesktop.Images.NormalImage = ((System.Drawing.Image)(resources.GetObject("cyListBarItemDesktop.Images.NormalImage")));
            this.cyListBarItemDesktop.Images.Selected = -1;
            this.cyListBarItemDesktop.Images.SelectedImage = null;
            resources.ApplyResources(this.cyListBarItemDesktop, "cyListBarItemDesktop");
            this.cyListBarItemDesktop.Name = "cyListBarItemDesktop";
            this.cyListBarItemDesktop.Click += new System.EventHandler(this.OnDesktopButtonClick);
            // 
            // cyListBarItemMyDocuments
            // 
            this.cyListBarItemMyDocuments.Images.Focus = -1;
            this.cyListBarItemMyDocuments.Images.FocusImage = null;
            this.cyListBarItemMyDocuments.Images.Normal = -1;
            this.cyListBarItemMyDocuments.Images.NormalImage = ((System.Drawing.Image)(resources.GetObject("cyListBarItemMyDocuments.Images.NormalImage")));
            this.cyListBarItemMyDocuments.Images.Selected = -1;
            this.cyListBarItemMyDocuments.Images.SelectedImage = null;
            resources.ApplyResources(this.cyListBarItemMyDocuments, "cyListBarItemMyDocuments");
            this.cyListBarItemMyDocuments.Name = "cyListBarItemMyDocuments";
            this.cyListBarItemMyDocuments.Click += new System.EventHandler(this.OnMyDocsButtonClick);
            // 
            // cyListBarItemCatalogs
            // 
            this.cyListBarItemCatalogs.Images.Focus = -1;
            this.cyListBarItemCatalogs.Images.FocusImage = null;
            this.cyListBarItemCatalogs.Images.Normal = -1;
            this.cyListBarItemCatalogs.Images.NormalImage = ((System.Drawing.Image)(resources.GetObject("cyListBarItemCatalogs.Images.NormalImage")));
            this.cyListBarItemCatalogs.Images.Selected = -1;
            this.cyListBarItemCatalogs.Images.SelectedImage = null;
            resources.ApplyResources(this.cyListBarItemCatalogs, "cyListBarItemCatalogs");
            this.cyListBarItemCatalogs.Name = "cyListBarItemCatalogs";
            this.cyListBarItemCatalogs.Click += new System.EventHandler(this.OnCatalogsButtonClick);
            // 
            // cyListBarItemReadonly
            // 
            this.cyListBarItemReadonly.Images.Focus = -1;
            this.cyListBarItemReadonly.Images.FocusImage = null;
            this.cyListBarItemReadonly.Images.Normal = -1;
            this.cyListBarItemReadonly.Images.NormalImage = ((System.Drawing.Image)(resources.GetObject("cyListBarItemReadonly.Images.NormalImage")));
            this.cyListBarItemReadonly.Images.Selected = -1;
            this.cyListBarItemReadonly.Images.SelectedImage = null;
            resources.ApplyResources(this.cyListBarItemReadonly, "cyListBarItemReadonly");
            this.cyListBarItemReadonly.Name = "cyListBarItemReadonly";
            this.cyListBarItemReadonly.Click += new System.EventHandler(this.OnReadonlyFolderButtonClick);
            // 
            // cyListBarItemWritable
            // 
            this.cyListBarItemWritable.Images.Focus = -1;
            this.cyListBarItemWritable.Images.FocusImage = null;
            this.cyListBarItemWritable.Images.Normal = -1;
            this.cyListBarItemWritable.Images.NormalImage = ((System.Drawing.Image)(resources.GetObject("cyListBarItemWritable.Images.NormalImage")));
            this.cyListBarItemWritable.Images.Selected = -1;
            this.cyListBarItemWritable.Images.SelectedImage = null;
            resources.ApplyResources(this.cyListBarItemWritable, "cyListBarItemWritable");
            this.cyListBarItemWritable.Name = "cyListBarItemWritable";
            this.cyListBarItemWritable.Click += new System.EventHandler(this.OnWritableFolderButtonClick);
            // 
            // closeButton
            // 
            resources.ApplyResources(this.closeButton, "closeButton");
            this.closeButton.Name = "closeButton";
            // 
            // pathLabel
            // 
            this.pathLabel.BackColor = System.Drawing.Color.White;
            this.pathLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.pathLabel, "pathLabel");
            this.pathLabel.Name = "pathLabel";
            // 
            // previewGroup
            // 
            this.previewGroup.Controls.Add(this.previewNameLabel);
            this.previewGroup.Controls.Add(this.previewLabel);
            this.previewGroup.Controls.Add(this.previewBox);
            this.previewGroup.Controls.Add(this.fileTypeLabel);
            this.previewGroup.Controls.Add(this.fileNameLabel);
            resources.ApplyResources(this.previewGroup, "previewGroup");
            this.previewGroup.Name = "previewGroup";
            // 
            // previewNameLabel
            // 
            resources.ApplyResources(this.previewNameLabel, "previewNameLabel");
            this.previewNameLabel.Name = "previewNameLabel";
            // 
            // previewLabel
            // 
            resources.ApplyResources(this.previewLabel, "previewLabel");
            this.previewLabel.Name = "previewLabel";
            // 
            // previewBox
            // 
            this.previewBox.BorderShadowColor = System.Drawing.Color.Empty;
            this.previewBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.previewBox.DefaultImage = ((System.Drawing.Image)(resources.GetObject("previewBox.DefaultImage")));
            this.previewBox.ImageTransparentColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.previewBox, "previewBox");
            this.previewBox.Name = "previewBox";
            this.previewBox.PreviewDescription = "";
            this.previewBox.PreviewImage = null;
            this.previewBox.PreviewName = "";
            this.previewBox.ShowPreview = true;
            // 
            // fileTypeLabel
            // 
            resources.ApplyResources(this.fileTypeLabel, "fileTypeLabel");
            this.fileTypeLabel.Name = "fileTypeLabel";
            // 
            // fileNameLabel
            // 
            resources.ApplyResources(this.fileNameLabel, "fileNameLabel");
            this.fileNameLabel.Name = "fileNameLabel";
            // 
            // fileTypeCombo
            // 
            this.fileTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.fileTypeCombo, "fileTypeCombo");
            this.fileTypeCombo.Name = "fileTypeCombo";
            this.fileTypeCombo.SelectedIndexChanged += new System.EventHandler(this.OnFileTypeSelectionChange);
            // 
            // previewCheckBox
            // 
            resources.ApplyResources(this.previewCheckBox, "previewCheckBox");
            this.previewCheckBox.Name = "previewCheckBox";
            this.previewCheckBox.CheckedChanged += new System.EventHandler(this.OnPreviewStateChange);
            // 
            // fileNameCombo
            // 
            resources.ApplyResources(this.fileNameCombo, "fileNameCombo");
            this.fileNameCombo.Name = "fileNameCombo";
            // 
            // propButton
            // 
            this.propButton.FlatAppearance.BorderSize = 0;
            resources.ApplyResources(this.propButton, "propButton");
            this.propButton.Name = "propButton";
            this.propButton.TabStop = false;
            this.propButton.UseVisualStyleBackColor = true;
            this.propButton.Click += new System.EventHandler(this.OnCatalogDescriptionButtonClick);
            // 
            // linkButton
            // 
            this.linkButton.FlatAppearance.BorderSize = 0;
            resources.ApplyResources(this.linkButton, "linkButton");
            this.linkButton.Name = "linkButton";
            this.linkButton.TabStop = false;
            this.linkButton.Click += new System.EventHandler(this.OnUpButtonClick);
            // 
            // upButton
            // 
            this.upButton.FlatAppearance.BorderSize = 0;
            resources.ApplyResources(this.upButton, "upButton");
            this.upButton.Name = "upButton";
            this.upButton.TabStop = false;
            this.upButton.Click += new System.EventHandler(this.OnViewButtonClick);
            // 
            // viewButton
            // 
            this.viewButton.FlatAppearance.BorderSize = 0;
            resources.ApplyResources(this.viewButton, "viewButton");
            this.viewButton.Name = "viewButton";
            this.viewButton.TabStop = false;
            this.viewButton.UseVisualStyleBackColor = true;
            this.viewButton.Click += new System.EventHandler(this.OnNewFolderButtonClick);
            // 
            // newFolderButton
            // 
            this.newFolderButton.FlatAppearance.BorderSize = 0;
            resources.ApplyResources(this.newFolderButton, "newFolderButton");
            this.newFolderButton.Name = "newFolderButton";
            this.newFolderButton.TabStop = false;
            this.newFolderButton.UseVisualStyleBackColor = true;
            // 
            // CyFileDialog
            // 
            resources.ApplyResources(this, "$this");
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.newFolderButton);
            this.Controls.Add(this.viewButton);
            this.Controls.Add(this.upButton);
            this.Controls.Add(this.linkButton);
            this.Controls.Add(this.propButton);
            this.Controls.Add(this.fileNameCombo);
            this.Controls.Add(this.previewCheckBox);
            this.Controls.Add(this.fileTypeCombo);
            this.Controls.Add(this.previewGroup);
            this.Controls.Add(this.pathLabel);
            this.Controls.Add(this.closeButton);
            this.Controls.Add(this.cyListBarSelectionBar);
            this.Controls.Add(this.catalogList);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.Name = "CyFileDialog";
            this.Activated += new System.EventHandler(this.OnActivated);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.OnFileDialogLayoutChanged);
            this.Controls.SetChildIndex(this.catalogList, 0);
            this.Controls.SetChildIndex(this.cyListBarSelectionBar, 0);
            this.Controls.SetChildIndex(this.closeButton, 0);
            this.Controls.SetChildIndex(this.pathLabel, 0);
            this.Controls.SetChildIndex(this.previewGroup, 0);
            this.Controls.SetChildIndex(this.fileTypeCombo, 0);
            this.Controls.SetChildIndex(this.previewCheckBox, 0);
            this.Controls.SetChildIndex(this.fileNameCombo, 0);
            this.Controls.SetChildIndex(this.propButton, 0);
            this.Controls.SetChildIndex(this.linkButton, 0);
            this.Controls.SetChildIndex(this.upButton, 0);
            this.Controls.SetChildIndex(this.viewButton, 0);
            this.Controls.SetChildIndex(this.newFolderButton, 0);
            ((System.ComponentModel.ISupportInitialize)(this.catalogList)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cyListBarSelectionBar)).EndInit();
            this.cyListBarSelectionBar.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.previewGroup)).EndInit();
            this.previewGroup.ResumeLayout(false);
            this.previewGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.previewBox)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        #region constants
        /// <summary>
        /// One double-quote character; OnFinishingDialog strips a single one from each end of the
        /// typed name.
        /// </summary>
        private const string QUOTE = "\"";
        #endregion
        #region file ops
        #endregion
    }
}
