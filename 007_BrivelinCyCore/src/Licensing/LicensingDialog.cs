using System;
using System.IO;
using System.Text;
using System.Xml;
using Brivelin.CyGUI.Base;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyCore.PlugIn;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyCore.Licensing
{
    /// <summary>public class LicensingDialog</summary>
    /// <remarks>Derived from <c>CyDialog</c>.</remarks>
    public class LicensingDialog : CyDialog
    {
        //
        //	priavate membervariables
        //
        private LicenseComponentListBox licenseComponentListBox;
        private System.Windows.Forms.Button cmdCheckUpdateFile;
        private System.Windows.Forms.Button cmdOK;
        private System.ComponentModel.Container components;

        //
        //	ctor
        //
        // Initializes a new instance of the <see cref="LicensingDialog" /> class.
        public LicensingDialog() : base(DialogCreateFlags.None) {
            // this call is required by the Windows Form Designer.
            this.InitializeComponent();
            // check supported licensing systems
            if (SevLockApi.WithLicenceVELVATIX) {
                // add the licensing system to the button description
                this.cmdCheckUpdateFile.Text = " (SSM-LP/SSM-Color)" + this.cmdCheckUpdateFile.Text;
            }
            // The import button exists only when at least one of the two licensing systems is
            // present.
            bool buttonEnabled = SevLockApi.WithLicenceVW || SevLockApi.WithLicenceVELVATIX;
            this.cmdCheckUpdateFile.Visible = buttonEnabled;
            this.cmdCheckUpdateFile.Enabled = buttonEnabled;
            // The fingerprint button is enabled only for the VW licensing system. With VELVATIX alone
            // it stays visible but disabled.
            this.cmdOK.Enabled = SevLockApi.WithLicenceVW;
            // InitializeWindow
            this.initiallyFocusedControl = this.licenseComponentListBox;
        }

        //
        //	methods
        //
        ///	<summary>Clean up any resources being used.</summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                if (this.components != null) {
                    this.components.Dispose();
                }
            }

            // The base class is disposed on both the disposing and the finalizer path.
            base.Dispose(disposing);
        }

        /// <summary>Virtual function call when a Cycore plugin initiates the dialog.</summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">A <see cref="Brivelin.CyGUI.Base.CyInitDialogEventArgs"/> that contains the event data.</param>
        protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
        {
            // call overloaded initializer
            base.OnInitDialog(sender, e);

            // remove all items
            this.licenseComponentListBox.Items.Clear();
            // check application data
            if (Application.ApplicationInformation != null){
                // add an item to the listbox
                int index = this.licenseComponentListBox.Items.Add(new LicenseComponentListBoxItem(Application.ApplicationInformation));
            }

            // add all license components
            foreach (PlugInData plugIn in DalraVelHost.PlugIns) {
                // check if plugin is a license component
                if (plugIn.PlugIn is ILicenseComponent) {
                    // add items to the list box
                    this.licenseComponentListBox.Items.Add(new LicenseComponentListBoxItem(plugIn));
                }
            }
        }

        //
        //	event handlers
        //
        /// <summary>Handles clicks on the <see cref="cmdCheckUpdateFile"/> button  of the dialog.
        /// Check in new file for fixed updates.</summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void cmdCheckUpdateFile_Click(object sender, EventArgs e)
        {
            // Exceptions that escape the inner handlers are only logged with their stack trace.
            // The user sees no message for them.
            try {
                // check licensing system
                if (SevLockApi.WithLicenceVELVATIX) {
                    // additional error information
                    string errorDetails = string.Empty;
                    // ask for the license file
                    System.Windows.Forms.OpenFileDialog fileDialog = new System.Windows.Forms.OpenFileDialog();
                    fileDialog.Filter = ResourceHelper.GetString("LicenseFileFilter");
                    fileDialog.Title = this.cmdCheckUpdateFile.Text;
                    if (fileDialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK) {
                        // error code
                        int errorCode = 0;
                        try {
                            // get target location
                            string companyFolder = CryptoHelper.DecryptString("ENCRYPTED_COMPANY_FOLDER");
                            string licenseFolderName = CryptoHelper.DecryptString("ENCRYPTED_LICENSE_FOLDER");
                            string settingsFileName = CryptoHelper.DecryptString("ENCRYPTED_SETTINGS_FILE");
                            // Target folder: CommonApplicationData, then the decrypted company
                            // folder, then the licence folder. It is shared by all users of the
                            // machine.
                            string licenseFolder = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), companyFolder), licenseFolderName);
                            // create folder
                            if (!Directory.Exists(licenseFolder)) {
                                Directory.CreateDirectory(licenseFolder);
                            }
                            // remove old settings file
                            string settingsFile = Path.Combine(licenseFolder, settingsFileName);
                            // The old settings file is deleted before the new one is written. If
                            // any later step throws, no settings file remains.
                            if (File.Exists(settingsFile)) {
                                File.Delete(settingsFile);
                            }
                            // get selected license file
                            string licenseFile = fileDialog.FileName;
                            // Only files whose name contains the marker are copied into the
                            // licence folder. For any other file, the settings point at the file
                            // where the user picked it.
                            if (fileDialog.FileName.IndexOf("LICENSE_FILE_NAME", 0, StringComparison.OrdinalIgnoreCase) >= 0) {
                                // copy the license file into the license folder
                                string localLicenseFile = Path.Combine(licenseFolder, "LICENSE_FILE_NAME");
                                licenseFile = localLicenseFile;
                                if (File.Exists(localLicenseFile)) {
                                    File.Delete(localLicenseFile);
                                }
                                // The target was just deleted, so the overwrite flag only matters
                                // if it reappears in between.
                                File.Copy(fileDialog.FileName, localLicenseFile, true);
                            }
                            // write settings file
                            XmlDocument xdoc = new XmlDocument();
                            // The settings file is a single licence element under the root, whose
                            // path attribute names the licence file to use.
                            XmlNode nodeDec = xdoc.CreateXmlDeclaration("1.0", "ENCODING", null);
                            xdoc.AppendChild(nodeDec);
                            XmlNode rootNode = xdoc.CreateElement("ROOT_ELEMENT");
                            xdoc.AppendChild(rootNode);
                            XmlNode licenseNode = xdoc.CreateElement("LICENSE_ELEMENT");
                            rootNode.AppendChild(licenseNode);
                            XmlAttribute pathAttribute = xdoc.CreateAttribute("PATH_ATTRIBUTE");
                            pathAttribute.Value = licenseFile;
                            licenseNode.Attributes.Append(pathAttribute);
                            xdoc.Save(settingsFile);
                            // report success
                            if (errorCode == 0) {
                                // errorCode is still 0 here in every case, because only the catch
                                // below changes it.
                                string title = ResourceHelper.GetString("LicenseUpdateTitle");
                                string message = ResourceHelper.GetString("LicenseUpdateSucceeded");
                                System.Windows.Forms.MessageBox.Show(Application.MDIForm, message, title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                            }
                        } catch (Exception ex) {
                            // Any failure in the steps above, including the success message box,
                            // reports code 2 together with the exception text.
                            errorCode = 2;
                            errorDetails = ": " + ex.Message;
                        }
                        // report error
                        if (errorCode != 0) {
                            string message = ResourceHelper.GetString("LicenseUpdateFailed") + ": " + ResourceHelper.GetString("ErrorCode") + ": " + errorCode.ToString();
                            if (errorDetails != string.Empty) {
                                message += errorDetails;
                            }
                            System.Windows.Forms.MessageBox.Show(message, fileDialog.Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        }
                    }
                } else {
                    // ask for the update file
                    System.Windows.Forms.OpenFileDialog fileDialog = new System.Windows.Forms.OpenFileDialog();
                    fileDialog.Filter = ResourceHelper.GetString("LicenseUpdateFileFilter");
                    fileDialog.Title = this.cmdCheckUpdateFile.Text;
                    if (fileDialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK) {
                        // error code
                        int errorCode = 0;
                        try {
                            // get target location
                            string companyFolder = CryptoHelper.DecryptString("ENCRYPTED_COMPANY_FOLDER");
                            string updateFolderName = CryptoHelper.DecryptString("ENCRYPTED_UPDATE_FOLDER");
                            string updateFolder = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), companyFolder), updateFolderName);
                            // create folder
                            if (!Directory.Exists(updateFolder)) {
                                Directory.CreateDirectory(updateFolder);
                            }
                            // replace update file
                            string updateFile = Path.Combine(updateFolder, "UPDATE_FILE_NAME");
                            // The update file always lands under the fixed name, replacing any
                            // earlier one.
                            if (File.Exists(updateFile)) {
                                File.Delete(updateFile);
                            }
                            File.Copy(fileDialog.FileName, updateFile, true);
                            // check dongle
                            if (!SevLockHelper.IsDongleExist) {
                                // The file stays copied even without a dongle. The helper's error
                                // code is then reported instead of success.
                                errorCode = SevLockHelper.SpecialVWLicenceErrorCode;
                            }
                            // report success
                            if (errorCode == 0) {
                                string title = ResourceHelper.GetString("LicenseUpdateTitle");
                                string message = ResourceHelper.GetString("LicenseUpdateSucceeded");
                                System.Windows.Forms.MessageBox.Show(Application.MDIForm, message, title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                            }
                        } catch {
                            // Unlike the VELVATIX branch, failures here are reported as code 2 without
                            // the exception text.
                            errorCode = 2;
                        }
                        // report error
                        if (errorCode != 0) {
                            System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString("LicenseUpdateFailed") + ": " + ResourceHelper.GetString("ErrorCode") + ": " + errorCode.ToString(), fileDialog.Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        }
                    }
                }
            } catch (Exception exc) {
                // log Exception
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>Handles clicks on the <see cref="cmdOK"/> button of the dialog.
        /// Shows the machine fingerprint.</summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void cmdOK_Click(object sender, EventArgs e) {
            // The fingerprint dialog is shown modally with no owner.
            new MachineFingerPrint().ShowDialog();
        }

        /// <summary>Handles the SelectedIndexChanged event of the licenseComponentListBox control.</summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void licenseComponentListBox_SelectedIndexChanged(object sender, EventArgs e) {
            try {
                // get selected item
                object item = this.licenseComponentListBox.SelectedItem;

                 // Any selection change makes the import button visible again, even when the
                 // constructor hid it because neither licensing system is present.
                 this.cmdCheckUpdateFile.Visible = true;

            } catch (Exception exc) {
                // log Exception
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>eventcall for no file license available</summary>
        /// <param name="title">The title of the message box.</param>
        private static void NoFileAvailable(string title) {
            System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString(112), title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
        }

        //
        //	windows generated code
        //
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LicensingDialog));
            this.cmdCheckUpdateFile = new System.Windows.Forms.Button();
            this.cmdOK = new System.Windows.Forms.Button();
            this.licenseComponentListBox = new LicenseComponentListBox();
            this.SuspendLayout();
            // cmdCheckUpdateFile
            resources.ApplyResources(this.cmdCheckUpdateFile, "cmdCheckUpdateFile");
            this.cmdCheckUpdateFile.Name = "cmdCheckUpdateFile";
            this.cmdCheckUpdateFile.UseVisualStyleBackColor = true;
            this.cmdCheckUpdateFile.Click += new System.EventHandler(this.cmdCheckUpdateFile_Click);
            // cmdOK
            resources.ApplyResources(this.cmdOK, "cmdOK");
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // licenseComponentListBox
            this.licenseComponentListBox.DrawMode = DrawMode.OwnerDrawFixed;
            this.licenseComponentListBox.FormattingEnabled = true;
            resources.ApplyResources(this.licenseComponentListBox, "licenseComponentListBox");
            this.licenseComponentListBox.Name = "licenseComponentListBox";
            this.licenseComponentListBox.SelectedIndexChanged += new System.EventHandler(this.licenseComponentListBox_SelectedIndexChanged);
            // LicensingDialog
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.cmdCheckUpdateFile);
            this.Controls.Add(this.licenseComponentListBox);
            this.Name = "LicensingDialog";
            this.Controls.SetChildIndex(this.licenseComponentListBox, 0);
            this.Controls.SetChildIndex(this.cmdCheckUpdateFile, 0);
            this.Controls.SetChildIndex(this.cmdOK, 0);
            this.ResumeLayout(false);

        }
    }
}
