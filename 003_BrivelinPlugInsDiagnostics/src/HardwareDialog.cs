/*
 * Queries OpenGL capabilities for this dialog's window and shows the report in a read-only text
 * box. The user can then copy the report or mail it as an attached text file, and both use
 * whatever the box currently holds.
 */
using System;
using System.Drawing;
using Brivelin.MeltaBex.Renderer;
using System.Windows.Forms;

namespace Brivelin.PlugIns.Diagnostics
{
	/// <summary>
	/// Summary description for HardwareDialog.
	/// </summary>
	public class HardwareDialog : Brivelin.CyGUI.Base.CyDialog
	{
		private System.Windows.Forms.GroupBox grpOpenGLCapabilities;
		private System.Windows.Forms.TextBox txtOpenGLCapabilites;
		private System.Windows.Forms.Button btnDetect;
		private System.Windows.Forms.Button btnCopyToClipboard;
		private System.Windows.Forms.Button btnSendReport;

		public HardwareDialog()
		{
			InitializeComponent();
		}

		private void btnDetect_Click(object sender, System.EventArgs e)
		{
			OpenGLProperties openGLProperties = new OpenGLProperties(true);
			// Handle is the dialog's own window handle; reading it creates the window if it does
			// not exist yet.
			openGLProperties.AquireProperties(Handle);
			txtOpenGLCapabilites.Text = openGLProperties.Report;

			// Detection is offered once per dialog instance; afterwards only copying and sending
			// stay enabled.
			btnDetect.Enabled = false;
			btnCopyToClipboard.Enabled = true;
			btnSendReport.Enabled = true;
		}

		private void btnCopyToClipboard_Click(object sender, System.EventArgs e)
		{
			Clipboard.SetText(txtOpenGLCapabilites.Text);
		}

		private void btnSendReport_Click(object sender, System.EventArgs e)
		{
			//Save as text file
			string	logFilename = System.IO.Path.GetTempPath()+@"\HardwareInformation.txt";
			// Overwrites any earlier file of the same name, so the attachment always holds the
			// current text.
			System.IO.File.WriteAllText(logFilename, txtOpenGLCapabilites.Text);

			//Create Mail client
			Brivelin.PrilaZo.Win32.MAPI mapiMail = new Brivelin.PrilaZo.Win32.MAPI();
			mapiMail.AddAttachment(logFilename);
			mapiMail.AddRecipientTo(ResourceHelper.GetString("SupportEmail"));

			//Send Mail
			int res = mapiMail.SendMailPopup(ResourceHelper.GetString("System information"),"");
		}

		#region Dialog layout
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HardwareDialog));
			grpOpenGLCapabilities = new System.Windows.Forms.GroupBox();
			txtOpenGLCapabilites = new System.Windows.Forms.TextBox();
			btnDetect = new System.Windows.Forms.Button();
			btnCopyToClipboard = new System.Windows.Forms.Button();
			btnSendReport = new System.Windows.Forms.Button();
			grpOpenGLCapabilities.SuspendLayout();
			SuspendLayout();
			// 
			// grpOpenGLCapabilities
			// 
			resources.ApplyResources(grpOpenGLCapabilities, "grpOpenGLCapabilities");
			grpOpenGLCapabilities.Controls.Add(txtOpenGLCapabilites);
			grpOpenGLCapabilities.Name = "grpOpenGLCapabilities";
			grpOpenGLCapabilities.TabStop = false;
			// 
			// txtOpenGLCapabilites
			// 
			resources.ApplyResources(txtOpenGLCapabilites, "txtOpenGLCapabilites");
			txtOpenGLCapabilites.BackColor = System.Drawing.SystemColors.Window;
			txtOpenGLCapabilites.Name = "txtOpenGLCapabilites";
			txtOpenGLCapabilites.ReadOnly = true;
			// 
			// btnDetect
			// 
			resources.ApplyResources(btnDetect, "btnDetect");
			btnDetect.Name = "btnDetect";
			btnDetect.UseVisualStyleBackColor = true;
			btnDetect.Click += new System.EventHandler(btnDetect_Click);
			// 
			// btnCopyToClipboard
			// 
			resources.ApplyResources(btnCopyToClipboard, "btnCopyToClipboard");
			btnCopyToClipboard.Name = "btnCopyToClipboard";
			btnCopyToClipboard.UseVisualStyleBackColor = true;
			btnCopyToClipboard.Click += new System.EventHandler(btnCopyToClipboard_Click);
			// 
			// btnSendReport
			// 
			resources.ApplyResources(btnSendReport, "btnSendReport");
			btnSendReport.Name = "btnSendReport";
			btnSendReport.UseVisualStyleBackColor = true;
			btnSendReport.Click += new System.EventHandler(btnSendReport_Click);
			// 
			// HardwareDialog
			// 
			resources.ApplyResources(this, "$this");
			Controls.Add(btnSendReport);
			Controls.Add(btnCopyToClipboard);
			Controls.Add(grpOpenGLCapabilities);
			Controls.Add(btnDetect);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			Name = "HardwareDialog";
			Controls.SetChildIndex(btnDetect, 0);
			Controls.SetChildIndex(grpOpenGLCapabilities, 0);
			Controls.SetChildIndex(btnCopyToClipboard, 0);
			Controls.SetChildIndex(btnSendReport, 0);
			grpOpenGLCapabilities.ResumeLayout(false);
			grpOpenGLCapabilities.PerformLayout();
			ResumeLayout(false);

		}
		#endregion
	}
}
