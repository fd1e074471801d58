/*
 * Shows the log file named by LogFileWriter in a read-only text box and lets the user copy it,
 * mail it as an attachment, or delete it after confirming. Reload is the one place that reads the
 * file and sets the delete button, and it runs when the dialog initialises and again after every
 * delete attempt.
 */
using System;
using System.IO;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;
using System.Windows.Forms;

namespace Brivelin.PlugIns.Diagnostics
{
	public class LogfileDialog : Brivelin.CyGUI.Base.CyDialog
	{
		private System.Windows.Forms.Button btnDeleteOld;
		private System.Windows.Forms.Button btnCopyToClipboard;
		private System.Windows.Forms.TextBox txtLogfile;
		private System.Windows.Forms.Button btnSendReport;

		public LogfileDialog()
		{
			InitializeComponent();
		}

		protected override void OnInitDialog(object sender, Brivelin.CyGUI.Base.CyInitDialogEventArgs e)
		{
			base.OnInitDialog(sender, e);

			Reload();

			string title = Text.Replace("<CaesarII> ", ""); 
		}

		#region Clipboard
		private void btnCopyText_Click(object sender, System.EventArgs e)
		{
			Clipboard.SetText(txtLogfile.Text);
		}
		#endregion Clipboard

		#region Send mail
		private void btnSendReport_Click(object sender, System.EventArgs e)
		{
			//Save as text file
			string	logFilename = System.IO.Path.GetTempPath()+@"\LogDump.log";
			// Mails the text as shown, not a fresh read of the log, so changes made since the last
			// Reload are not included.
			System.IO.File.WriteAllText(logFilename, txtLogfile.Text);

			//Create Mail client
			Brivelin.PrilaZo.Win32.MAPI mapiMail = new Brivelin.PrilaZo.Win32.MAPI();
			mapiMail.AddAttachment(logFilename);
			bool resOk = mapiMail.AddRecipientTo(ResourceHelper.GetString("SupportEmail"));
			
			//Send Mail
			int res = mapiMail.SendMailPopup(ResourceHelper.GetString("Caesar II logfile"),"");
		}
		#endregion Send mail

		#region Delete old logfile
		private void btnDeleteOld_Click(object sender, System.EventArgs e)
		{
			// Button2 makes No the default, so pressing Enter does not delete.
			if(MessageBox.Show(ResourceHelper.GetString("DeleteOldLogfile"),
				btnDeleteOld.Text, MessageBoxButtons.YesNo,
				MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)==DialogResult.Yes)
			{
				try
				{
					File.Delete(LogFileWriter.GetLogFileName());
				}
				catch(System.Exception exc)
				{
					//Never pass up an exceptions here.
					//Caller must be able to deal with a missing logfile.
					Logging.Log(this, "LogfileDialog.DeleteIt: exc1=", exc, LoggingType.Error);
					MessageBox.Show(ResourceHelper.GetString("ErrorDeleteLogfile"),
						btnDeleteOld.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				// Runs after success or failure alike, so the text box and the delete button match
				// what is now on disk.
				Reload();
			}
		}
		#endregion

		/// <summary>
		/// A null or empty name and a file that does not exist both end at the NoLogfile text with
		/// delete disabled; only an existing file enables it.
		/// </summary>
		private void Reload()
		{
			string logFilename = LogFileWriter.GetLogFileName();
			if( (logFilename!=null)&&(logFilename!="") )
			{
				if(File.Exists(logFilename))
				{
					txtLogfile.Text = File.ReadAllText(logFilename);
					btnDeleteOld.Enabled = true;
					return;
				}
			}

			//Failed
			txtLogfile.Text = ResourceHelper.GetString("NoLogfile");
			btnDeleteOld.Enabled = false;
		}

		#region Dialog layout
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LogfileDialog));
			btnCopyToClipboard = new System.Windows.Forms.Button();
			btnSendReport = new System.Windows.Forms.Button();
			txtLogfile = new System.Windows.Forms.TextBox();
			btnDeleteOld = new System.Windows.Forms.Button();
			SuspendLayout();
			// 
			// btnCopyToClipboard
			// 
			resources.ApplyResources(btnCopyToClipboard, "btnCopyToClipboard");
			btnCopyToClipboard.Name = "btnCopyToClipboard";
			btnCopyToClipboard.UseVisualStyleBackColor = true;
			btnCopyToClipboard.Click += new System.EventHandler(btnCopyText_Click);
			// 
			// btnSendReport
			// 
			resources.ApplyResources(btnSendReport, "btnSendReport");
			btnSendReport.Name = "btnSendReport";
			btnSendReport.UseVisualStyleBackColor = true;
			btnSendReport.Click += new System.EventHandler(btnSendReport_Click);
			// 
			// txtLogfile
			// 
			resources.ApplyResources(txtLogfile, "txtLogfile");
			txtLogfile.BackColor = System.Drawing.SystemColors.Window;
			txtLogfile.Name = "txtLogfile";
			txtLogfile.ReadOnly = true;
			// 
			// btnDeleteOld
			// 
			resources.ApplyResources(btnDeleteOld, "btnDeleteOld");
			btnDeleteOld.Name = "btnDeleteOld";
			btnDeleteOld.UseVisualStyleBackColor = true;
			btnDeleteOld.Click += new System.EventHandler(btnDeleteOld_Click);
			// 
			// LogfileDialog
			// 
			resources.ApplyResources(this, "$this");
			Controls.Add(btnDeleteOld);
			Controls.Add(txtLogfile);
			Controls.Add(btnSendReport);
			Controls.Add(btnCopyToClipboard);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			Name = "LogfileDialog";
			Controls.SetChildIndex(btnCopyToClipboard, 0);
			Controls.SetChildIndex(btnSendReport, 0);
			Controls.SetChildIndex(txtLogfile, 0);
			Controls.SetChildIndex(btnDeleteOld, 0);
			ResumeLayout(false);
			PerformLayout();

		}
		#endregion
	}
}
