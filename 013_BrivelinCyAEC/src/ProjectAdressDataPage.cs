/*
 * WinForms page that edits a ProjectAdressData through a title combo box and six text boxes. The
 * constructor builds the controls and hides the office-line row. It then wires every editor's
 * TextChanged to the base OnDialogPageChanging and its LostFocus to OnDialogPageMayChanged.
 * UpdateDialogData transfers all seven values between the data and the controls in either
 * direction, guarded by the inherited updatingDialogData flag. VisibleOfficeLine lets a data class
 * show the office-line row.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;

namespace Brivelin.CyAEC
{
	/// <summary>
	/// Die Dialogseite zur Bearbeitung der Adresse eines Projektbeteiligten.
	/// </summary>
	public class ProjectAdressDataPage : Brivelin.CyGUI.Base.CyUserDialogPage
	{
		#region GUI Felder

		// GUI Felder
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox editName;
		private Brivelin.CyGUI.Controls.TitleComboBox comboTitle;
		private System.Windows.Forms.TextBox editStreet1;
		private System.Windows.Forms.TextBox editStreet2;
		private System.Windows.Forms.TextBox editTown;
		private System.Windows.Forms.TextBox editRemarks;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.TextBox editOfficeLine;
		private System.Windows.Forms.Label label7;
		/// <summary>
		/// Dispose checks this for null before disposing it.
		/// </summary>
		private System.ComponentModel.Container components = null;

		#endregion

		#region Konstruktion und Initialisierung

		/// <summary>
		/// Konstruiert ein neuen Objekt der Klasse <see cref="ProjectAdressDataPage"/>.
		/// </summary>
		public ProjectAdressDataPage()
		{
			// Initialisieren der interaktiven Komponenten
			InitializeComponent();

            // Per default ist die VisibleOfficeLine abgeschaltet
            VisibleOfficeLine = false;

			// Ereignisroutinen fuer die Editorfenster
			comboTitle.TextChanged	+= new EventHandler(base.OnDialogPageChanging);
			// The handlers are attached only after InitializeComponent has applied the resource
			// texts, so building the page raises no change notifications.
			editName.TextChanged	+= new EventHandler(base.OnDialogPageChanging);
			editStreet1.TextChanged	+= new EventHandler(base.OnDialogPageChanging);
			editStreet2.TextChanged	+= new EventHandler(base.OnDialogPageChanging);
			editTown.TextChanged	+= new EventHandler(base.OnDialogPageChanging);
			editRemarks.TextChanged	+= new EventHandler(base.OnDialogPageChanging);
			editOfficeLine.TextChanged	+= new EventHandler(base.OnDialogPageChanging);

			// Losing focus reports only a possible change.
			comboTitle.LostFocus	+= new EventHandler(base.OnDialogPageMayChanged);
			// Leaving a field reports a possible change, in addition to the per-keystroke
			// TextChanged notifications above.
			editName.LostFocus		+= new EventHandler(base.OnDialogPageMayChanged);
			editStreet1.LostFocus	+= new EventHandler(base.OnDialogPageMayChanged);
			editStreet2.LostFocus	+= new EventHandler(base.OnDialogPageMayChanged);
			editTown.LostFocus		+= new EventHandler(base.OnDialogPageMayChanged);
			editRemarks.LostFocus	+= new EventHandler(base.OnDialogPageMayChanged);
			editOfficeLine.LostFocus	+= new EventHandler(base.OnDialogPageMayChanged);
		}

        #region ProjectAdressDataPage - Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(
                typeof(ProjectAdressDataPage));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.editName = new System.Windows.Forms.TextBox();
            this.comboTitle = new Brivelin.CyGUI.Controls.TitleComboBox();
            this.editStreet1 = new System.Windows.Forms.TextBox();
            this.editStreet2 = new System.Windows.Forms.TextBox();
            this.editTown = new System.Windows.Forms.TextBox();
            this.editRemarks = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.editOfficeLine = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.comboTitle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // editName
            // 
            resources.ApplyResources(this.editName, "editName");
            this.editName.Name = "editName";
            // 
            // comboTitle
            // 
            this.comboTitle.FormattingEnabled = true;
            this.comboTitle.Items.AddRange(new object[] {
            resources.GetString("comboTitle.Items"),
            resources.GetString("comboTitle.Items1"),
            resources.GetString("comboTitle.Items2"),
            resources.GetString("comboTitle.Items3")});
            resources.ApplyResources(this.comboTitle, "comboTitle");
            this.comboTitle.Name = "comboTitle";
            // 
            // editStreet1
            // 
            resources.ApplyResources(this.editStreet1, "editStreet1");
            this.editStreet1.Name = "editStreet1";
            // 
            // editStreet2
            // 
            resources.ApplyResources(this.editStreet2, "editStreet2");
            this.editStreet2.Name = "editStreet2";
            // 
            // editTown
            // 
            resources.ApplyResources(this.editTown, "editTown");
            this.editTown.Name = "editTown";
            // 
            // editRemarks
            // 
            resources.ApplyResources(this.editRemarks, "editRemarks");
            this.editRemarks.Name = "editRemarks";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // editOfficeLine
            // 
            resources.ApplyResources(this.editOfficeLine, "editOfficeLine");
            this.editOfficeLine.Name = "editOfficeLine";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // ProjectAdressDataPage
            // 
            this.Controls.Add(this.editOfficeLine);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.editRemarks);
            this.Controls.Add(this.editTown);
            this.Controls.Add(this.editStreet2);
            this.Controls.Add(this.editStreet1);
            this.Controls.Add(this.comboTitle);
            this.Controls.Add(this.editName);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Name = "ProjectAdressDataPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.comboTitle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}

        #endregion

		/// <summary>
		/// Entsorgung der nicht mehr benoetigten Elemente.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if( disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Allgemeine Methoden

		// Funktion zum Transfer der Dialogdaten in die Page oder
		// aus der Page in die Objektdaten.
		protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Reentry guarding, if OnItemChanged is called from TransferProperiesToNode,
			// avoid a loop ...
			if (updatingDialogData)
				return CyGUI.Base.UpdateDialogDataResult.NoData;

			// Objektdaten auslesen.
			ProjectAdressData data = this.Data as ProjectAdressData;
			// Data that is null or of another type returns DataNotValid without touching the
			// controls.
			if (data == null)
				return CyGUI.Base.UpdateDialogDataResult.DataNotValid;

			// Start updating, avoid re-entry ...
			updatingDialogData = true;

			Brivelin.CyGUI.Base.UpdateDialogDataResult retResult;
			// Loading sets Text on each editor, which raises TextChanged. The flag set just above
			// makes any resulting call back into this method return NoData.
			if (updateDialogData == false) 
			{
				comboTitle.Text			= data.Title;

				editName.Text			= data.Name;

				editStreet1.Text		= data.Street1;
				editStreet2.Text		= data.Street2;
				editTown.Text			= data.Town;

				editRemarks.Text		= data.Remarks;

				editOfficeLine.Text		= data.OfficeLine;

				retResult = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataInitialized;
			}
			else 
			{
				data.Title				= comboTitle.Text;

				data.Name				= editName.Text;

				data.Street1			= editStreet1.Text;
				data.Street2			= editStreet2.Text;
				data.Town				= editTown.Text;

				data.Remarks			= editRemarks.Text;

				// The office line is written back even when its row is hidden. The hidden box
				// still holds the loaded value, so that value round-trips unchanged.
				data.OfficeLine			= editOfficeLine.Text;

				retResult = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataChanged;
			}

			updatingDialogData = false;
			return retResult;
		}

		/// <summary>
		/// Write-only property that switches the text box and its label together. The constructor
		/// sets it to false, so the row stays hidden unless a caller sets it to true after
		/// construction.
		/// </summary>
		public bool VisibleOfficeLine
		{
			set 
			{
				editOfficeLine.Visible	= value;
				label7.Visible			= value;		
			}
		}

		#endregion
	}
}
