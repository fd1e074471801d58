/*
 * Shows and edits two ReportData values, the template file and the launch flag, and can open the
 * report designer on the values being edited. ReportSettings binds the object. The click and check
 * handlers then write changes straight into it, and they do nothing before a binding exists.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Infragistics.Win.Misc;

namespace Brivelin.CyCore.Export
{
	public class ReportDataControl : System.Windows.Forms.UserControl
	{
		#region Members
		private ReportData rptData;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.CheckBox checkBoxLaunch;
		private System.Windows.Forms.Label label1;
		private PathLabel pathLabelTemplate;
		private UltraGroupBox ugbDesign;
		private UltraButton btnDesigner;
		#endregion

		public ReportDataControl()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Write-only: stores the reference and pushes its values into the controls. Setting the
		/// check box raises LaunchCheckedChanged, which writes the same value back.
		/// </summary>
		public ReportData ReportSettings 
		{
			set
			{
				rptData = value;
				checkBoxLaunch.Checked = rptData.LaunchApp;
				pathLabelTemplate.Text = rptData.TemplateFile;
			}
		}

		private void TemplateFileSearchClicked(object sender, System.EventArgs e)
		{
			if (rptData == null)
				return;
			CyOpenFileDialog fileDlg = new CyOpenFileDialog(CyFileType.ReportTemplate, IOManager.IORegistry[CyFileType.ReportTemplate].Loaders);
			// The dialog starts in the first default template folder. When the current template
			// exists, it starts in that file's folder with the file preselected instead.
			string rootPath = IOManager.IORegistry[CyFileType.ReportTemplate].DefaultPaths[0].Path;
			fileDlg.InitialFolder = new FileSystemFolder(rootPath);
			if (System.IO.File.Exists(rptData.TemplateFile))
			{
				fileDlg.InitialFolder = new FileSystemFolder(System.IO.Path.GetDirectoryName(rptData.TemplateFile));
				fileDlg.InitialFile = rptData.TemplateFile;
			}
			// Cancelling leaves both the data and the label untouched.
			if (fileDlg.ShowDialog(this) == DialogResult.OK)
			{
				rptData.TemplateFile = fileDlg.ChosenFile;
				pathLabelTemplate.Text = fileDlg.ChosenFile;
			}
		}

		private void LaunchCheckedChanged(object sender, System.EventArgs e)
		{
			if (rptData == null)
				return;
			rptData.LaunchApp = checkBoxLaunch.Checked;
		}

		/// <summary>
		/// Works only when the bound data's Parent is a ReportWriter. The writer's own settings are
		/// cloned, replaced by the edited ones for the designer run, then restored. The designer
		/// thus sees the dialog's unsaved values, and the writer does not keep them.
		/// </summary>
		private void btnDesigner_Click(object sender, EventArgs e)
		{
			ReportWriter rw = rptData.Parent as ReportWriter;
			if (rw != null)
			{
				object clone = rw.Props.Clone();
				rw.Props = rptData;
				ExportError eErr = rw.Write(ExportMode.Designer);
				rw.Props = clone as ReportData;				
			}
		}

		#region Dispose
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportDataControl));
			this.ugbDesign = new Infragistics.Win.Misc.UltraGroupBox();
			this.btnDesigner = new Infragistics.Win.Misc.UltraButton();
			this.checkBoxLaunch = new System.Windows.Forms.CheckBox();
			this.label1 = new System.Windows.Forms.Label();
			this.pathLabelTemplate = new Brivelin.CyGUI.Controls.PathLabel();
			((System.ComponentModel.ISupportInitialize)(this.ugbDesign)).BeginInit();
			this.ugbDesign.SuspendLayout();
			this.SuspendLayout();
			// 
			// ugbDesign
			// 
			this.ugbDesign.Controls.Add(this.btnDesigner);
			this.ugbDesign.Controls.Add(this.checkBoxLaunch);
			this.ugbDesign.Controls.Add(this.label1);
			this.ugbDesign.Controls.Add(this.pathLabelTemplate);
			resources.ApplyResources(this.ugbDesign, "ugbDesign");
			this.ugbDesign.Name = "ugbDesign";
			// 
			// btnDesigner
			// 
			this.btnDesigner.ButtonStyle = Infragistics.Win.UIElementButtonStyle.VisualStudio2005StandardToolbar;
			resources.ApplyResources(this.btnDesigner, "btnDesigner");
			this.btnDesigner.Name = "btnDesigner";
			this.btnDesigner.Click += new System.EventHandler(this.btnDesigner_Click);
			// 
			// checkBoxLaunch
			// 
			resources.ApplyResources(this.checkBoxLaunch, "checkBoxLaunch");
			this.checkBoxLaunch.Name = "checkBoxLaunch";
			this.checkBoxLaunch.CheckedChanged += new System.EventHandler(this.LaunchCheckedChanged);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// pathLabelTemplate
			// 
			this.pathLabelTemplate.BackColor = System.Drawing.SystemColors.Window;
			this.pathLabelTemplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pathLabelTemplate.Cursor = System.Windows.Forms.Cursors.Hand;
			resources.ApplyResources(this.pathLabelTemplate, "pathLabelTemplate");
			this.pathLabelTemplate.Name = "pathLabelTemplate";
			this.pathLabelTemplate.Click += new System.EventHandler(this.TemplateFileSearchClicked);
			// 
			// ReportDataControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ugbDesign);
			this.MinimumSize = new System.Drawing.Size(272, 121);
			this.Name = "ReportDataControl";
			((System.ComponentModel.ISupportInitialize)(this.ugbDesign)).EndInit();
			this.ugbDesign.ResumeLayout(false);
			this.ugbDesign.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
