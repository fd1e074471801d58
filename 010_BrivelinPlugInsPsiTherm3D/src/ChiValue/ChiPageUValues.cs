/*
 * Shows the U values of the attached calculation in an editable table, with a label giving their
 * sum rounded to three places. A layout pass looks up the ChiValueData for this control and copies
 * its UValues into the table's list when that object differs by reference from the one copied
 * before. It then refreshes the table. Current-item changes in the table's binding source
 * recompute the label, while UpdateDialogData(true) writes the table's list back into UValues.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
	public partial class ChiPageUValues : UserControl
	{
		bool m_InDialogDataCatching = false;
		string m_sPageCaption = "";
		/// <summary>
		/// Identity of the data object last copied into the table. A different object is copied
		/// again, even if its content is equal.
		/// </summary>
		ChiValueData m_CopiedFromData = null;

		#region Desinger items

		private IContainer components;
		private Infragistics.Win.Misc.UltraGroupBox uiGroup_UValues;
		private Infragistics.Win.Misc.UltraLabel uiLinksum_U_Caption;
		private ChiUValueTableCrtl chiUValueTableCtrl1;

		#endregion Designer items

		#region Constructors and re-layout

		public ChiPageUValues()
		{
			InitializeComponent();

			chiUValueTableCtrl1.BindingSourceOfTable.CurrentItemChanged += new EventHandler(ChiPageUValues_CurrentItemChanged);
			// Kept without a sum so the label can be rebuilt from it on each refresh.
			m_sPageCaption = uiLinksum_U_Caption.Text;
		}// public ChiPageUValues()

		private void ChiPageUValues_CurrentItemChanged(object sender, EventArgs e)
		{
			UpdateDialogData(false);
		}

		private void OnGroupBox_Layout(object sender, LayoutEventArgs e)
		{
			ChiValueData hll = ChiValueData.GetFromControl(this);

			if (hll != null)
			{
				// Entries are copied in only once per calculation, e.g. when the table is still empty.
				if (!Object.ReferenceEquals(hll, m_CopiedFromData))
				{
					chiUValueTableCtrl1.UList.CopyValuesFrom(hll.UValues);
					m_CopiedFromData = hll;
				}

				chiUValueTableCtrl1.UpdateContent();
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

				// Set only after the null check, so an early return never leaves the page blocked
				// for later calls.
				m_InDialogDataCatching = true;

				if (!updateDialogData)
				{
					double dU = chiUValueTableCtrl1.UList.Sum;

					string sLinsum = String.Format(L[0], Math.Round(dU, 3));
					uiLinksum_U_Caption.Text = m_sPageCaption + sLinsum;
				}
				else
				{
					hll.UValues.CopyValuesFrom(chiUValueTableCtrl1.UList);
				}

				m_InDialogDataCatching = false;
			}
			catch (Exception exc)
			{
				Logging.Log(this, exc.StackTrace, LoggingType.Error);
				// Reset after a failure too. Otherwise every later call to UpdateDialogData would
				// return at once.
				m_InDialogDataCatching = false;
			}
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
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			this.uiGroup_UValues = new Infragistics.Win.Misc.UltraGroupBox();
			this.chiUValueTableCtrl1 = new ChiUValueTableCrtl();
			this.uiLinksum_U_Caption = new Infragistics.Win.Misc.UltraLabel();
			((System.ComponentModel.ISupportInitialize)(this.uiGroup_UValues)).BeginInit();
			this.uiGroup_UValues.SuspendLayout();
			this.SuspendLayout();
			// 
			// uiGroup_UValues
			// 
			this.uiGroup_UValues.CaptionAlignment = Infragistics.Win.Misc.GroupBoxCaptionAlignment.Near;
			this.uiGroup_UValues.Controls.Add(this.chiUValueTableCtrl1);
			this.uiGroup_UValues.Controls.Add(this.uiLinksum_U_Caption);
			this.uiGroup_UValues.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiGroup_UValues.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.uiGroup_UValues.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder;
			this.uiGroup_UValues.Location = new System.Drawing.Point(0, 0);
			this.uiGroup_UValues.Name = "uiGroup_UValues";
			this.uiGroup_UValues.Size = new System.Drawing.Size(560, 257);
			this.uiGroup_UValues.TabIndex = 3;
			this.uiGroup_UValues.Text = "Wärmedurchlasswiderstände";
			this.uiGroup_UValues.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
			// 
			// chiUValueTableCtrl1
			// 
			this.chiUValueTableCtrl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.chiUValueTableCtrl1.BackColor = System.Drawing.Color.Transparent;
			this.chiUValueTableCtrl1.Location = new System.Drawing.Point(1, 21);
			this.chiUValueTableCtrl1.Name = "chiUValueTableCtrl1";
			this.chiUValueTableCtrl1.Size = new System.Drawing.Size(558, 203);
			this.chiUValueTableCtrl1.TabIndex = 12;
			// 
			// uiLinksum_U_Caption
			// 
			this.uiLinksum_U_Caption.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			appearance2.TextVAlignAsString = "Middle";
			this.uiLinksum_U_Caption.Appearance = appearance2;
			this.uiLinksum_U_Caption.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.uiLinksum_U_Caption.Location = new System.Drawing.Point(341, 230);
			this.uiLinksum_U_Caption.Name = "uiLinksum_U_Caption";
			this.uiLinksum_U_Caption.Size = new System.Drawing.Size(213, 21);
			this.uiLinksum_U_Caption.TabIndex = 11;
			this.uiLinksum_U_Caption.Text = "Summe:";
			// 
			// ChiPageUValues
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.uiGroup_UValues);
			this.Name = "ChiPageUValues";
			this.Size = new System.Drawing.Size(560, 257);
			this.Layout += new System.Windows.Forms.LayoutEventHandler(this.OnGroupBox_Layout);
			((System.ComponentModel.ISupportInitialize)(this.uiGroup_UValues)).EndInit();
			this.uiGroup_UValues.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion
	}//public partial class ChiPageUValues: UserControl
}// end namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
