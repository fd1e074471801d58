/*
 * Shows a chosen folder path as the text of a clickable label. A left click or the context menu's
 * select entry opens a folder browser, and the other menu entry clears the path. Every change goes
 * through the Path setter, which updates the text and tooltip and raises PathChanged only when the
 * value actually differs. The browser opens at the current path, or at GlobalConfig.CatalogPath
 * when that path is empty or no longer exists.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Windows.Forms;


namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// Renders a path using a Label derivative and gives the name
    /// FolderPicker to be consistant with the TypeName of the 
    /// other controls in this assembly.
    /// </summary>
    [ToolboxItem(true)]
    public class FolderPicker : PathLabel
    {
        #region Properties
        string path = string.Empty;
        /// <summary>
        /// Path property.
        /// </summary>
        [DefaultValue("")]
        [Browsable(false)]
        public string Path
        {
            get
            {
                return this.path;
            }
            set
            {
                // Only a differing value updates the text and tooltip and raises PathChanged;
                // handlers receive null event arguments.
                if (this.path != value)
                {
                    this.path = value;
                    this.Text = this.path;
                    this.toolTip.SetToolTip(this, this.Text);
                    FirePathChanged(null);
                }
            }
        }
        #endregion
        #region Ivars
        FolderBrowserDialog dialog;
        EventHandler eventPathChanged;
        private readonly ToolTip toolTip = new ToolTip();
        #endregion

        #region Events

        /// <summary>
        /// Occurs when the property 'Path' has changed.
        /// </summary>
        [Description("Occurs when the property 'Path' has changed.")]
        public event EventHandler PathChanged
        {
            // Handlers live in one multicast delegate. Adding the same handler twice calls it
            // twice, and each remove takes off one occurrence.
            add { this.eventPathChanged = (EventHandler) Delegate.Combine(this.eventPathChanged, value); }
            remove { this.eventPathChanged = (EventHandler) Delegate.Remove(this.eventPathChanged, value); }
        }

        #endregion

        public FolderPicker()
        {
            // Creates the dialog that showFolderSelector uses, so it must run before any click can
            // reach it.
            this.InitializeComponent();

            this.BackColor = System.Drawing.SystemColors.Window;
            this.BorderStyle = BorderStyle.FixedSingle;
            this.Cursor = Cursors.Hand;
            this.MouseDown += new MouseEventHandler(this.FolderPicker_MouseDown);
            // The menu texts come from resources. The menu's entries call the same handler as a
            // left click, and the clear handler.
            ContextMenu = new ContextMenu();
            ContextMenu.MenuItems.Add(ResourceHelper.GetString("FolderPicker.SelectFolder"), new EventHandler(this.showFolderBrowserDialog_Handler));
            ContextMenu.MenuItems.Add(ResourceHelper.GetString("FolderPicker.ClearFolderSelection"), new EventHandler(this.clearFolderSelection_Handler));
            // The tooltip appears after a 300 ms hover; its text is reset from the path on every
            // change.
            this.toolTip.InitialDelay = 300;
        }

        protected virtual void FirePathChanged(EventArgs e)
        {
            if (this.eventPathChanged != null)
            {
                // Invokes the delegates:
                this.eventPathChanged(this, e);
            }
        }

        private void FolderPicker_MouseDown(object sender, MouseEventArgs e)
        {
            // Only the left button opens the dialog; the right button is left to the context menu.
            if (e.Button == MouseButtons.Left)
            {
                this.showFolderBrowserDialog_Handler(null, null);
            }
        }

        private void showFolderBrowserDialog_Handler(object sender, EventArgs e)
        {
            this.showFolderSelector();

        }
        private void clearFolderSelection_Handler(object sender, EventArgs e)
        {
            // Goes through the setter, so clearing a non-empty path raises PathChanged, and
            // clearing an already empty one does nothing.
            this.Path = string.Empty;
        }

        /// <summary>
        /// Displays the folder browser dialog and takes over the selected folder.
        /// </summary>
        private void showFolderSelector()
        {
            string selectedPath = this.path;
            // An empty or vanished path falls back to the catalog path as the dialog's starting
            // folder.
            if (string.IsNullOrEmpty(selectedPath) || !System.IO.Directory.Exists(selectedPath))
            {
                selectedPath = GlobalConfig.CatalogPath;
            }

            dialog.SelectedPath = selectedPath;
            // Cancelling leaves Path unchanged. Pressing OK on the same folder raises nothing,
            // because the setter compares first.
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                this.Path = dialog.SelectedPath;
            }
        }


        private void InitializeComponent()
        {
            this.dialog = new System.Windows.Forms.FolderBrowserDialog();

            this.SuspendLayout();
            // 
            // FolderPicker
            // 
            this.Name = "FolderPicker";
            this.ResumeLayout(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The tooltip and dialog aren't held in a components container, so both are
                // disposed explicitly here.
                this.toolTip.Dispose();
                if (this.dialog != null)
                {
                    this.dialog.Dispose();
                }
            }
            base.Dispose(disposing);
        }
    }
}
