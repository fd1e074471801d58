/*
 * Shows the psi values of the calculation attached to this control in an editable table, with
 * their rounded sum in a label below it. Each layout pass fetches the data object with
 * ChiValueData.GetFromControl, copies it into the table's list when it is a new object, and then
 * refreshes the table. Every current-item change in the table's binding source recomputes the sum
 * label. UpdateDialogData(true) copies the table back into the data object, and a flag blocks
 * nested calls of that method.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
	public partial class ChiPagePsiValues : UserControl
	{
		/// <summary>
		/// Set while UpdateDialogData is working, so a nested call returns at once instead of
		/// running again.
		/// </summary>
		bool m_InDialogDataCatching = false;
		string m_sPageCaption = "";
		ChiValueData m_LoadedData = null;

		#region Desinger items

		private IContainer components;
		private Infragistics.Win.Misc.UltraGroupBox uiGroup_PsiValues;
		private Infragistics.Win.Misc.UltraLabel uiLinksum_Psi_Caption;
		private ChiPsiValueTableCrtl chiPsiValueTableCtrl1;

		#endregion Designer items

		#region Constructors and re-layout

		public ChiPagePsiValues()
		{
			InitializeComponent();

			chiPsiValueTableCtrl1.BindingSourceOfTable.CurrentItemChanged += new EventHandler(ChiPagePsiValues_CurrentItemChanged);
			// Saved before any sum is appended, so each refresh rebuilds the label from the plain
			// caption instead of adding a second sum.
			m_sPageCaption = uiLinksum_Psi_Caption.Text;
		}// public ChiPagePsiValues()

		private void ChiPagePsiValues_CurrentItemChanged(object sender, EventArgs e)
		{
			UpdateDialogData(false);
		}

		private void OnGroupBox_Layout(object sender, LayoutEventArgs e)
		{
			ChiValueData hll = ChiValueData.GetFromControl(this);

			if (hll != null)
			{
				// Only load from the calculation once per calculation, so later layout passes
				// keep rows the user is editing or has deleted.
				if (hll != m_LoadedData)
				{
					chiPsiValueTableCtrl1.PsiList.CopyValuesFrom(hll.PsiValues);
					m_LoadedData = hll;
				}

				chiPsiValueTableCtrl1.UpdateContent();
			}
		}

		public void UpdateDialogData(bool updateDialogData)
		{
			try
			{
				if (m_InDialogDataCatching)
				{
					return;
				}

				ChiValueData hll = ChiValueData.GetFromControl(this);

				if (hll == null)
				{
					return;
				}

				m_InDialogDataCatching = true;

				if (!updateDialogData)
				{
					// Example: a sum of 1.23456 is rounded to 1.235 and shown after the saved
					// caption, replacing any earlier sum.
					double dPsi = chiPsiValueTableCtrl1.PsiList.Sum;

					string sLinsum = String.Format(L[0], Math.Round(dPsi, 3));
					uiLinksum_Psi_Caption.Text = m_sPageCaption + sLinsum;
				}
				else
				{
					hll.PsiValues.CopyValuesFrom(chiPsiValueTableCtrl1.PsiList);
				}

				m_InDialogDataCatching = false;
			}
			catch (Exception exc)
			{
				Logging.Log(this, exc.StackTrace, LoggingType.Error);
				// Cleared on failure too, so one failed call does not leave every later call
				// blocked.
				m_InDialogDataCatching = false;
			}
		}

		private void OnLeave(object sender, EventArgs e)
		{
		}

		#endregion Constructors and re-layout

		#region Dispose settings

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion Dispose settings

		#region Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			this.uiGroup_PsiValues = new Infragistics.Win.Misc.UltraGroupBox();
			this.chiPsiValueTableCtrl1 = new ChiPsiValueTableCrtl();
			this.uiLinksum_Psi_Caption = new Infragistics.Win.Misc.UltraLabel();
			((System.ComponentModel.ISupportInitialize)(this.uiGroup_PsiValues)).BeginInit();
			this.uiGroup_PsiValues.SuspendLayout();
			this.SuspendLayout();
			// 
			// uiGroup_PsiValues
			// 
			this.uiGroup_PsiValues.Controls.Add(this.chiPsiValueTableCtrl1);
			this.uiGroup_PsiValues.Controls.Add(this.uiLinksum_Psi_Caption);
			this.uiGroup_PsiValues.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiGroup_PsiValues.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.uiGroup_PsiValues.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder;
			this.uiGroup_PsiValues.Location = new System.Drawing.Point(0, 0);
			this.uiGroup_PsiValues.Name = "uiGroup_PsiValues";
			this.uiGroup_PsiValues.Size = new System.Drawing.Size(526, 292);
			this.uiGroup_PsiValues.TabIndex = 4;
			this.uiGroup_PsiValues.Text = "Linienkorrektur";
			this.uiGroup_PsiValues.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
			// 
			// chiPsiValueTableCtrl1
			// 
			this.chiPsiValueTableCtrl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.chiPsiValueTableCtrl1.Location = new System.Drawing.Point(3, 21);
			this.chiPsiValueTableCtrl1.Name = "chiPsiValueTableCtrl1";
			this.chiPsiValueTableCtrl1.Size = new System.Drawing.Size(520, 237);
			this.chiPsiValueTableCtrl1.TabIndex = 12;
			// 
			// uiLinksum_Psi_Caption
			// 
			this.uiLinksum_Psi_Caption.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			appearance1.TextVAlignAsString = "Middle";
			this.uiLinksum_Psi_Caption.Appearance = appearance1;
			this.uiLinksum_Psi_Caption.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.uiLinksum_Psi_Caption.Location = new System.Drawing.Point(307, 264);
			this.uiLinksum_Psi_Caption.Name = "uiLinksum_Psi_Caption";
			this.uiLinksum_Psi_Caption.Size = new System.Drawing.Size(213, 21);
			this.uiLinksum_Psi_Caption.TabIndex = 11;
			this.uiLinksum_Psi_Caption.Text = "Summe:";
			// 
			// ChiPagePsiValues
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.uiGroup_PsiValues);
			this.Name = "ChiPagePsiValues";
			this.Size = new System.Drawing.Size(526, 292);
			this.Layout += new System.Windows.Forms.LayoutEventHandler(this.OnGroupBox_Layout);
			this.Leave += new System.EventHandler(this.OnLeave);
			((System.ComponentModel.ISupportInitialize)(this.uiGroup_PsiValues)).EndInit();
			this.uiGroup_PsiValues.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion
	}// public partial class ChiPagePsiValues: UserControl
}// namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
