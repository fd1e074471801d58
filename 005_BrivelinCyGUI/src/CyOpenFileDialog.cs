#region Using directives

using System;

using Brivelin.PrilaZo.IO;

#endregion

namespace Brivelin.CyGUI
{
	/// <summary>
	/// Creates a windows open file dialog supporting filters based on Brivelin.CyUtil.IO.
	/// </summary>
	public class CyOpenFileDialog : CyFileDialog
	{
		private System.ComponentModel.IContainer components;

		#region Constructors

		#region Working on file type
		/// <summary>
		/// Standard constructor
		/// </summary>
		public CyOpenFileDialog()
			:this(CyFileType.Any, -1, null, null) { }

		/// <summary>
		/// Constructor that takes the filetype as parameter.
		/// </summary>
		/// <param name="fileType">filetype being worked on</param>
		public CyOpenFileDialog(CyFileType fileType)
			: this(fileType, -1, null, IOManager.IORegistry[fileType].Loaders) { }

		/// <summary>
		/// Constructor supporting filetype contained in a loader
		/// </summary>
		public CyOpenFileDialog(CyFileType fileType, ILoader loader)
			: this(fileType, -1, loader, null) { }

		/// <summary>
		/// Constructor supporting filetype contained in a list loaders
		/// </summary>
		public CyOpenFileDialog(CyFileType fileType, LoaderList loaderList)
			: this(fileType, -1, null, loaderList) { }

		/// <summary>
		/// Constructor supporting filetype contained in a list loaders
		/// </summary>
		public CyOpenFileDialog(int fileTypeID, LoaderList loaderList)
			:this(CyFileType.Custom, fileTypeID, null, loaderList) { }
		#endregion

        /// <param name="loader">
		/// If not null, the loader from which to get the filetype descriptions.
        /// </param>
        /// <param name="loaderList">
		/// If not null, the loaders from which to get the filetype descriptions.
        /// </param>
		private CyOpenFileDialog(CyFileType fileType, int fileTypeID, ILoader loader, LoaderList loaderList)
			: base(fileType, fileTypeID)
		{
			#region Initialize the form
			// Initialize runs first, before the base-class controls are filled, and it sets
			// this.Text, so the title assigned below is the one that stays.
			Initialize();

			// Turn of auto update since we will add filters fast
			this.ComboBoxFileType.BeginUpdate();

			// The resource string is a format pattern whose placeholder receives the localized
			// file type name.
			string Text = ResourceHelper.GetString("CyFileDialog.Open.Title");
			// A Custom type with a non-negative ID is looked up by its ID; every other case,
			// including Custom with -1, is looked up by the enum value.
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
			// loaders
			if (loaderList != null)
			{
				// A loader list takes precedence over a single loader; a loader is only used when
				// no list is given.
				foreach (ILoader ldr in loaderList)
				{
					foreach (IFileTypeDescription fileDesc in ldr.SupportedFileTypes)
					{
						this.ComboBoxFileType.Items.Add(new FileFilterComboItem(fileDesc, ldr));
					}
				}
			}
			else if (loader != null)
			{
				foreach (IFileTypeDescription fileDesc in loader.SupportedFileTypes)
				{
					this.ComboBoxFileType.Items.Add(new FileFilterComboItem(fileDesc, loader));
				}
			}

			// Add all supported files last
			this.ComboBoxFileType.Items.Add(new FileFilterComboItem());

			// Select the first filter
			this.ComboBoxFileType.SelectedIndex = 0;
			#endregion

            #region Initialize the listview

            IORegister tmpregister = null;
            // The register is only resolved here for a Custom ID; otherwise it stays null and the
            // enum lookup is repeated below.
            if (fileType == CyFileType.Custom && fileTypeID >= 0)
            {// Use fileTypeID as fileType
                tmpregister = IOManager.IORegistry[fileTypeID];
            }

            string initDir;
            if (tmpregister != null)
			{
                initDir = tmpregister.DefaultPaths.LastUsedPath;
			}
			else
			{
				initDir = IOManager.IORegistry[fileType].DefaultPaths.LastUsedPath;
			}
			// If no folder was last used, fall back to the default path of the same register.
			if (string.IsNullOrEmpty(initDir))
			{// No default dir
                if (tmpregister != null)
				{
                    initDir = tmpregister.DefaultPaths.GetDefaultPath();
				}
				else
				{
					initDir = IOManager.IORegistry[fileType].DefaultPaths.GetDefaultPath();
				}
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
		/// The selected loader that loads the file
		/// </summary>
		public ILoader ChosenLoader
		{
			// This returns the base-class loader field, which holds the loader of whichever filter
			// is chosen.
			get { return this.loader; }
		}
		#endregion

		/// <summary>
		/// Applies the localized form resources
		/// </summary>
		private void Initialize()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CyOpenFileDialog));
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
			this.Name = "CyOpenFileDialog";
			this.RightToLeft = (System.Windows.Forms.RightToLeft)resources.GetObject("$this.RightToLeft");
			this.StartPosition = (System.Windows.Forms.FormStartPosition)resources.GetObject("$this.StartPosition");
			this.Text = resources.GetString("$this.Text");
		}
	}
}
