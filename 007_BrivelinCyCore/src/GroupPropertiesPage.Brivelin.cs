/*
 * Dialog page that edits a GroupProperties object with a text box for its ObjectName and a numeric
 * editor for its Level. UpdateDialogData moves values in one direction or the other depending on
 * its flag. The shared updatingDialogData flag makes any call that arrives while an update is
 * running return without doing anything.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Infragistics.Win.Misc;

namespace Brivelin.CyCore
{
	public class GroupPropertiesPage : CyUserDialogPage
	{
		#region Fields (5) 

		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label label1;

		/// <summary>
		/// Level editor. InitializeComponent limits it to -10000..10000 and starts it at 1.
		/// </summary>
		private NumericEditor levelEditor;

		private System.Windows.Forms.Label label2;

		private Infragistics.Win.UltraWinEditors.UltraTextEditor textBoxName;

		#endregion Fields 

		#region Methods (3) 

        // Protected Methods (2) 

		public GroupPropertiesPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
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

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
			{
				return UpdateDialogDataResult.NoOperation;
			}

			// Data must be a GroupProperties. Anything else, including null, returns DataInvalid
			// before the flag is raised, so the flag stays clear on that path.
			GroupProperties groupProperties = Data as GroupProperties;

			if (groupProperties == null)
			{
				return UpdateDialogDataResult.DataInvalid;
			}

			// The flag is raised only after both early returns. A nested call made while the
			// controls or the data are being changed then sees it and returns NoOperation.
			updatingDialogData = true;

			UpdateDialogDataResult result;

			if (updateDialogData)
			{
				groupProperties.ObjectName = textBoxName.Text;
				groupProperties.Level = levelEditor.Value;

				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				result = UpdateDialogDataResult.DialogUpdated;

				textBoxName.Text = groupProperties.ObjectName;
				levelEditor.Value = groupProperties.Level;
			}

			updatingDialogData = false;
			return result;
		}

		// Private Methods (1) 

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GroupPropertiesPage));
			this.label1 = new System.Windows.Forms.Label();
			this.levelEditor = new NumericEditor();
			this.label2 = new System.Windows.Forms.Label();
			this.textBoxName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			((System.ComponentModel.ISupportInitialize)(this.levelEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textBoxName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, L1cr.L(28817));
			this.label1.Name = L1cr.L(28817);
			// 
			// levelEditor
			// 
			this.levelEditor.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.levelEditor, L1cr.L(28806));
			this.levelEditor.MaxValue = 10000;
			this.levelEditor.MinValue = -10000;
			this.levelEditor.Name = L1cr.L(28806);
			this.levelEditor.Value = 1;
			this.levelEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, L1cr.L(28853));
			this.label2.Name = L1cr.L(28853);
			// 
			// textBoxName
			// 
			resources.ApplyResources(this.textBoxName, L1cr.L(28232));
			this.textBoxName.Name = L1cr.L(28232);
			// 
			// GroupPropertiesPage
			// 
			this.Controls.Add(this.label1);
			this.Controls.Add(this.levelEditor);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.textBoxName);
			this.Name = L1cr.L(28840);
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.levelEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textBoxName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion Methods 
	}
}
