#region Using directives

using System;

using Brivelin.PrilaZo.IO;

#endregion

namespace Brivelin.CyGUI
{
    /// <summary>
    /// Creates a windows save file dialog supporting filters based on Brivelin.CyUtil.IO.
    /// </summary>
    public class CySaveFileDialog : CyFileDialog, Base.ICyDialogOptionsProvider
    {
        private System.ComponentModel.IContainer components;

        #region Constructors

        #region Working on file type
        /// <summary>
        /// Standard constructor
        /// </summary>
        public CySaveFileDialog()
            : this(CyFileType.Any, -1, null, null, null) { }

        /// <summary>
        /// Constructor that takes the filetype as parameter.
        /// </summary>
        /// <param name="fileType">filetype being worked on</param>
        public CySaveFileDialog(CyFileType fileType)
            : this(fileType, -1, null, IOManager.IORegistry[fileType].Writers, null) { }

        /// <summary>
        /// Constructor supporting filetype contained in a writer
        /// </summary>
        public CySaveFileDialog(CyFileType fileType, IWriter writer)
            : this(fileType, -1, writer, null, null) { }

        /// <summary>
        /// Constructor supporting filetype contained in a list of writers
        /// </summary>
        public CySaveFileDialog(CyFileType fileType, WriterList writerList, string suggestedFileName)
            : this(fileType, -1, null, writerList, null)
        {
            // A null or empty suggestion leaves the file name unset.
            if (!string.IsNullOrEmpty(suggestedFileName))
            {
                this.SetSuggestedFile(suggestedFileName);
            }
        }

        /// <summary>
        /// Constructor supporting filetype contained in a list of writers
        /// </summary>
        public CySaveFileDialog(CyFileType fileType, WriterList writerList)
            : this(fileType, -1, null, writerList, null) { }

        /// <summary>
        /// Constructor supporting filetype contained in a list of writers
        /// </summary>
        public CySaveFileDialog(int fileTypeID, WriterList writerList)
            : this(CyFileType.Custom, fileTypeID, null, writerList, null) { }

		/// <summary>
		/// Constructor that gets the file type description from a writer.
		/// </summary>
		public CySaveFileDialog(CyFileType fileType, IWriter writer, IFileTypeDescription fileDesc)
			: this(fileType, -1, writer, null, fileDesc) { }
        #endregion

		/// <param name="writer">If not null, the writer from which to take the filedescription.</param>
		/// <param name="writerList">If not null, the writer from which to take the filedescription.</param>
		/// <param name="fileDesc">
		/// If not null, the fileDesc and writer are used for the filter and both can't
		/// be null.
		/// </param>
		private CySaveFileDialog(CyFileType fileType, int fileTypeID, IWriter writer, WriterList writerList,
			IFileTypeDescription fileDesc)
			: base(fileType, fileTypeID, Base.DialogCreateFlags.OptionsButton
			| Base.DialogCreateFlags.HelpButton | Base.DialogCreateFlags.SizableArrow)
		{
			#region Initialize the form
			Initialize();

			// Turn of auto update since we will add filters fast
			this.ComboBoxFileType.BeginUpdate();

			// The resource string is a format pattern whose placeholder receives the localized
			// file type name.
			string Text = ResourceHelper.GetString("CyFileDialog.Save.Title");
			// A Custom type with a non-negative ID is looked up by its ID; every other case is
			// looked up by the enum value.
			if (fileType == CyFileType.Custom && fileTypeID >= 0)
			{// Use fileTypeID as fileType
				this.Text = string.Format(Text, IOManager.IORegistry[fileTypeID].LocalizedFileTypeName);
			}
			else
			{
				this.Text = string.Format(Text, IOManager.IORegistry[fileType].LocalizedFileTypeName);
			}

			// Clear any existing items from the design editor
			this.ComboBoxFileType.Items.Clear();

			#region Stating filters
			// Add filefilter entries for each filetype and their associated
			// writers
			if (fileDesc != null && writer != null)
			{
				this.ComboBoxFileType.Items.Add(new FileFilterComboItem(fileDesc, writer));
			}
			else
			{
				// A writer list takes precedence over a single writer.
				if (writerList != null)
				{
					foreach (IWriter wtr in writerList)
					{
						foreach (IFileTypeDescription desc in wtr.SupportedFileTypes)
						{
							this.ComboBoxFileType.Items.Add(new FileFilterComboItem(desc, wtr));
						}
					}
				}
				else if (writer != null)
				{
					foreach (IFileTypeDescription desc in writer.SupportedFileTypes)
					{
						this.ComboBoxFileType.Items.Add(new FileFilterComboItem(desc, writer));
					}
				}
			}

			// Unlike the open dialog, the catch-all entry is added only when nothing else was
			// added, so the combo is never empty when index 0 is selected below.
			if (this.ComboBoxFileType.Items.Count == 0)
			{// No items have been created, so make a default one
				this.ComboBoxFileType.Items.Add(new FileFilterComboItem());
			}

			// Select the first filter
			this.ComboBoxFileType.SelectedIndex = 0;
			#endregion

			#region Initialize the listview
			IORegister tmpregister;
			if (fileType == CyFileType.Custom && fileTypeID >= 0)
			{// Use fileTypeID as fileType
				// Here the register is always resolved, so the fallback below uses that same
				// register.
				tmpregister = IOManager.IORegistry[fileTypeID];
			}
			else
			{
				tmpregister = IOManager.IORegistry[fileType];
			}

			string initDir = tmpregister.DefaultPaths.LastUsedPath;
			if (string.IsNullOrEmpty(initDir))
			{// No default dir
				// The save dialog falls back to the user path, while the open dialog falls back to
				// the default path.
				initDir = tmpregister.DefaultPaths.GetUserPath();
			}

			base.initialFolder = new FileSystemFolder(initDir);
			#endregion

			// Update the filter combo box
			ComboBoxFileType.EndUpdate();
			ComboBoxFileType.Update();

			// The open dialog sets DirectUpdate to true and the save dialog sets it to false.
			// (this CyFileDialog has no DirectUpdate switch: its list always fills the file name box)
			#endregion
		}
        #endregion

        #region IDisposable Members
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Public properties
        /// <summary>
        /// The selected writer that saves the file
        /// </summary>
        public IWriter ChosenWriter
        {
            get { return this.writer; }
        }

		/// <summary>
		/// Gets the dialogs options
		/// </summary>
		public CyUtil.Windows.Forms.PropertyContainer Options
		{
			get
			{
				// Null when no writer is chosen; UpdateGrid then gives the grid a null object.
				if (this.writer != null)
				{
					return this.writer.WriterOptions;
				}
				else
				{
					return null;
				}
			}
		}
        #endregion

        /// <summary>
        /// Call this after changes to the writer options to update the options grid
        /// </summary>
        public void UpdateGrid()
        {
            // Does nothing until the options window exists.
            if (this.optionsWindow != null)
            {
                this.optionsWindow.PropertyGrid.SelectedObject = this.Options;
                this.optionsWindow.PropertyGrid.Refresh();
            }
        }

		/// <summary>
		/// Applies the localized form resources
		/// </summary>
		private void Initialize()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CySaveFileDialog));
			this.btnHelp.Name = "btnHelp";
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScaleBaseSize = (System.Drawing.Size)resources.GetObject("$this.AutoScaleBaseSize");
			this.AutoScroll = (bool)resources.GetObject("$this.AutoScroll");
			this.AutoScrollMargin = (System.Drawing.Size)resources.GetObject("$this.AutoScrollMargin");
			this.AutoScrollMinSize = (System.Drawing.Size)resources.GetObject("$this.AutoScrollMinSize");
			this.BackgroundImage = (System.Drawing.Image)resources.GetObject("$this.BackgroundImage");
			this.ClientSize = (System.Drawing.Size)resources.GetObject("$this.ClientSize");
			this.Enabled = (bool)resources.GetObject("$this.Enabled");
			this.Font = (System.Drawing.Font)resources.GetObject("$this.Font");
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.ImeMode = (System.Windows.Forms.ImeMode)resources.GetObject("$this.ImeMode");
			this.Location = (System.Drawing.Point)resources.GetObject("$this.Location");
			this.MaximumSize = (System.Drawing.Size)resources.GetObject("$this.MaximumSize");
			this.MinimumSize = (System.Drawing.Size)resources.GetObject("$this.MinimumSize");
			this.Name = "CySaveFileDialog";
			this.RightToLeft = (System.Windows.Forms.RightToLeft)resources.GetObject("$this.RightToLeft");
			this.StartPosition = (System.Windows.Forms.FormStartPosition)resources.GetObject("$this.StartPosition");
			this.Text = resources.GetString("$this.Text");
		}
    }
}
