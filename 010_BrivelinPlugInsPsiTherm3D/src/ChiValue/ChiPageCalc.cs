/*
 * A Windows Forms panel that shows 3D calculation results for the ChiValueData found through this
 * control. UpdateDialogData reads the heat flow results and the summed Psi and U values, derives a
 * residual value, and writes formatted numbers, or a not-available message, into labels. A flag
 * blocks nested updates, and the visibility handler drives the refresh. InitializeComponent builds
 * the three docked group boxes and their labels.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Infragistics.Win.Misc;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
	public class ChiPageCalc : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Set while UpdateDialogData writes labels, so a nested call returns at once; it is
        /// cleared on both the normal and the exception path.
        /// </summary>
        bool m_boolUpdating = false;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
        private UltraGroupBox grbGridSize;
        private UltraLabel ultraLabel2;
        private UltraLabel ultraLabel3;
        private UltraLabel ultraLabel4;
        private UltraLabel ultraLabel7;
        private UltraLabel ultraLabel8;
        private UltraLabel lb_MeshedPsiHInside;
        private UltraLabel lb_MeshedPsiHDeltaT;
        private UltraLabel lb_MeshedPsiHInsideWm2K;
        private UltraGroupBox ultraGroupBox2;
        private UltraLabel ultraLabel15;
        private UltraLabel ultraLabel16;
        private UltraLabel ultraLabel17;
        private UltraLabel lb_DrawsPsiLInside;
        private UltraLabel ultraLabel18;
        private UltraLabel lb_DrawsPsiHInside;
        private UltraLabel lb_DrawsPsiHDeltaT;
        private UltraLabel lb_DrawsPsiHInsideWm2K;
        private UltraLabel lb_DrawsPsiKInside;
        private UltraLabel lb_DrawsPsiTotal;
        private UltraLabel lb_MeshedPsiTotal;
        private UltraLabel ultraLabel6;
        private UltraLabel lb_PsiDefined;
        private UltraGroupBox ultraGroupBox1;
		

		public ChiPageCalc()
		{
            // This call is required by the Windows.Forms Designer.
			InitializeComponent();		
		}

        private string NumToString(double value)
        {
            // Rounds to four decimals before applying the localized format, e.g. 0.123456 becomes
            // 0.1235.
            return string.Format(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_PsiCalc_Result_Format, Math.Round(value, 4));
        }

        public void UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // A call made during an update is dropped rather than queued.
                if (m_boolUpdating) return;
                ChiValueData chi = ChiValueData.GetFromControl(this);

                // A missing ChiValueData leaves every label unchanged, and the flag is never set.
                if (chi == null)
                {
                    return;
                }

                m_boolUpdating = true;

                // Only the false argument writes labels; with true, the flag is just set and
                // cleared again.
                if (updateDialogData == false)
                {
                    // Missing results, or a maximum temperature difference at or below 0.00001,
                    // count as no calculation, which also keeps the division below away from zero
                    // and negative divisors.
                    if (chi.Detail.ResultsPsiCalc == null || chi.Detail.ResultsPsiCalc.MaxDeltaTemperature <= 0.00001)
                    {
                        string txtPsiHeatNumber = Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_PsiCalc_CalcNotAvailable;
                        lb_MeshedPsiHInsideWm2K.Text = txtPsiHeatNumber;
                        lb_MeshedPsiHInside.Text = txtPsiHeatNumber;
                        lb_MeshedPsiHDeltaT.Text = txtPsiHeatNumber;
                        lb_MeshedPsiTotal.Text = txtPsiHeatNumber;

                        lb_DrawsPsiHInsideWm2K.Text = txtPsiHeatNumber;
                        lb_DrawsPsiHInside.Text = txtPsiHeatNumber;
                        lb_DrawsPsiLInside.Text = txtPsiHeatNumber;
                    }
                    else
                    {
                        PsiDetail3DProperties detailProps = chi.Detail.DetailProps;
                        double meshedPsiHInside = chi.Detail.ResultsPsiCalc.TotalHeatFlowFromInside;
                        double maxDeltaT = chi.Detail.ResultsPsiCalc.MaxDeltaTemperature;
                        // Example: a heat flow of 12.0 over a maximum difference of 20 gives 0.6;
                        // with Psi sum 0.1 and U sum 0.35, psi is 0.6 - 0.1 - 0.35 = 0.15.
                        double meshedPsiH = meshedPsiHInside / maxDeltaT;
                        double sumL = chi.PsiValues.Sum;
                        double sumH = chi.UValues.Sum;
                        double psi = meshedPsiH - sumL - sumH;

                        lb_MeshedPsiHInsideWm2K.Text = NumToString(meshedPsiHInside / maxDeltaT);
                        lb_MeshedPsiHInside.Text = NumToString(meshedPsiHInside);
                        lb_MeshedPsiHDeltaT.Text = NumToString(maxDeltaT);
                        lb_MeshedPsiTotal.Text = NumToString(psi);

                        lb_DrawsPsiHInsideWm2K.Text = NumToString(meshedPsiH);
                        // The U sum goes to the label named HInside and the Psi sum to the one
                        // named LInside.
                        lb_DrawsPsiHInside.Text = NumToString(sumH);
                        lb_DrawsPsiLInside.Text = NumToString(sumL);
                    }
                }

                m_boolUpdating = false;
            }
            catch (Exception e)
            {
                // Only the stack trace is logged; clearing the flag keeps later updates from being
                // blocked.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                m_boolUpdating = false;
            }
        }

        void ultraLabel1_Click(object sender, EventArgs e)
        {

        }

        void ChiPageCalc_VisibleChanged(object sender, EventArgs e)
        {
            // The true call writes nothing, so the false call alone refreshes the labels.
            this.UpdateDialogData(true);
            this.UpdateDialogData(false);
        }

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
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

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            this.grbGridSize = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.lb_DrawsPsiHDeltaT = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.lb_MeshedPsiHInsideWm2K = new Infragistics.Win.Misc.UltraLabel();
            this.lb_MeshedPsiHDeltaT = new Infragistics.Win.Misc.UltraLabel();
            this.lb_MeshedPsiHInside = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.lb_PsiDefined = new Infragistics.Win.Misc.UltraLabel();
            this.lb_DrawsPsiKInside = new Infragistics.Win.Misc.UltraLabel();
            this.lb_DrawsPsiLInside = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.lb_DrawsPsiTotal = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel17 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel16 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.lb_MeshedPsiTotal = new Infragistics.Win.Misc.UltraLabel();
            this.lb_DrawsPsiHInside = new Infragistics.Win.Misc.UltraLabel();
            this.lb_DrawsPsiHInsideWm2K = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.grbGridSize)).BeginInit();
            this.grbGridSize.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // grbGridSize
            // 
            this.grbGridSize.AllowDrop = true;
            this.grbGridSize.CaptionAlignment = Infragistics.Win.Misc.GroupBoxCaptionAlignment.Near;
            this.grbGridSize.Controls.Add(this.ultraLabel2);
            this.grbGridSize.Controls.Add(this.lb_DrawsPsiHDeltaT);
            this.grbGridSize.Controls.Add(this.ultraLabel3);
            this.grbGridSize.Controls.Add(this.ultraLabel4);
            this.grbGridSize.Controls.Add(this.ultraLabel7);
            this.grbGridSize.Controls.Add(this.lb_MeshedPsiHInsideWm2K);
            this.grbGridSize.Controls.Add(this.lb_MeshedPsiHDeltaT);
            this.grbGridSize.Controls.Add(this.lb_MeshedPsiHInside);
            this.grbGridSize.Controls.Add(this.ultraLabel8);
            this.grbGridSize.Dock = System.Windows.Forms.DockStyle.Top;
            this.grbGridSize.Font = new System.Drawing.Font(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_DefaultFontType, 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.grbGridSize.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.grbGridSize.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
            this.grbGridSize.Location = new System.Drawing.Point(0, 30);
            this.grbGridSize.Name = "grbGridSize";
            this.grbGridSize.Size = new System.Drawing.Size(502, 110);
            this.grbGridSize.TabIndex = 2;
            this.grbGridSize.Text = "Spannungs- und Dehnungsanteil nach Heizleistung";
            this.grbGridSize.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // ultraLabel2
            // 
            appearance5.BackColor = System.Drawing.Color.Transparent;
            appearance5.TextHAlignAsString = "Center";
            appearance5.TextVAlignAsString = "Top";
            this.ultraLabel2.Appearance = appearance5;
            this.ultraLabel2.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ultraLabel2.Location = new System.Drawing.Point(255, 37);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(74, 23);
            this.ultraLabel2.TabIndex = 16;
            this.ultraLabel2.Text = "Disjoint<0,25W>";
            // 
            // lb_DrawsPsiHDeltaT
            // 
            appearance2.BackColor = System.Drawing.Color.Transparent;
            appearance2.TextHAlignAsString = "Center";
            appearance2.TextVAlignAsString = "Top";
            this.lb_DrawsPsiHDeltaT.Appearance = appearance2;
            this.lb_DrawsPsiHDeltaT.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_DrawsPsiHDeltaT.Location = new System.Drawing.Point(154, 37);
            this.lb_DrawsPsiHDeltaT.Name = "lb_DrawsPsiHDeltaT";
            this.lb_DrawsPsiHDeltaT.Size = new System.Drawing.Size(75, 23);
            this.lb_DrawsPsiHDeltaT.TabIndex = 15;
            this.lb_DrawsPsiHDeltaT.Text = "100";
            // 
            // ultraLabel3
            // 
            appearance9.BackColor = System.Drawing.Color.Transparent;
            appearance9.TextHAlignAsString = "Center";
            appearance9.TextVAlignAsString = "Top";
            this.ultraLabel3.Appearance = appearance9;
            this.ultraLabel3.Location = new System.Drawing.Point(336, 64);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(15, 23);
            this.ultraLabel3.TabIndex = 14;
            this.ultraLabel3.Text = "=";
            this.ultraLabel3.Click += new System.EventHandler(this.ultraLabel1_Click);
            // 
            // ultraLabel4
            // 
            appearance6.BackColor = System.Drawing.Color.Transparent;
            appearance6.TextHAlignAsString = "Center";
            appearance6.TextVAlignAsString = "Top";
            this.ultraLabel4.Appearance = appearance6;
            this.ultraLabel4.Location = new System.Drawing.Point(235, 64);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(15, 23);
            this.ultraLabel4.TabIndex = 13;
            this.ultraLabel4.Text = "/";
            // 
            // ultraLabel7
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            appearance1.TextHAlignAsString = "Left";
            appearance1.TextVAlignAsString = "Top";
            this.ultraLabel7.Appearance = appearance1;
            this.ultraLabel7.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel7.Font = new System.Drawing.Font(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_DefaultFontType, 8.25F);
            this.ultraLabel7.Location = new System.Drawing.Point(438, 65);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(51, 23);
            this.ultraLabel7.TabIndex = 12;
            this.ultraLabel7.Text = "W/K";
            // 
            // lb_MeshedPsiHInsideWm2K
            // 
            appearance3.BackColor = System.Drawing.Color.Transparent;
            appearance3.TextHAlignAsString = "Center";
            appearance3.TextVAlignAsString = "Top";
            this.lb_MeshedPsiHInsideWm2K.Appearance = appearance3;
            this.lb_MeshedPsiHInsideWm2K.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_MeshedPsiHInsideWm2K.Font = new System.Drawing.Font(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_DefaultFontType, 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lb_MeshedPsiHInsideWm2K.Location = new System.Drawing.Point(357, 65);
            this.lb_MeshedPsiHInsideWm2K.Name = "lb_MeshedPsiHInsideWm2K";
            this.lb_MeshedPsiHInsideWm2K.Size = new System.Drawing.Size(75, 23);
            this.lb_MeshedPsiHInsideWm2K.TabIndex = 11;
            this.lb_MeshedPsiHInsideWm2K.Text = "100";
            // 
            // lb_MeshedPsiHDeltaT
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            appearance4.TextHAlignAsString = "Center";
            appearance4.TextVAlignAsString = "Top";
            this.lb_MeshedPsiHDeltaT.Appearance = appearance4;
            this.lb_MeshedPsiHDeltaT.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_MeshedPsiHDeltaT.Location = new System.Drawing.Point(255, 64);
            this.lb_MeshedPsiHDeltaT.Name = "lb_MeshedPsiHDeltaT";
            this.lb_MeshedPsiHDeltaT.Size = new System.Drawing.Size(75, 23);
            this.lb_MeshedPsiHDeltaT.TabIndex = 10;
            this.lb_MeshedPsiHDeltaT.Text = "100";
            // 
            // lb_MeshedPsiHInside
            // 
            appearance7.BackColor = System.Drawing.Color.Transparent;
            appearance7.TextHAlignAsString = "Center";
            appearance7.TextVAlignAsString = "Top";
            this.lb_MeshedPsiHInside.Appearance = appearance7;
            this.lb_MeshedPsiHInside.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_MeshedPsiHInside.Location = new System.Drawing.Point(154, 64);
            this.lb_MeshedPsiHInside.Name = "lb_MeshedPsiHInside";
            this.lb_MeshedPsiHInside.Size = new System.Drawing.Size(75, 23);
            this.lb_MeshedPsiHInside.TabIndex = 9;
            this.lb_MeshedPsiHInside.Text = "100";
            // 
            // ultraLabel8
            // 
            appearance8.BackColor = System.Drawing.Color.Transparent;
            appearance8.TextVAlignAsString = "Top";
            this.ultraLabel8.Appearance = appearance8;
            this.ultraLabel8.Location = new System.Drawing.Point(88, 65);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(39, 23);
            this.ultraLabel8.TabIndex = 8;
            this.ultraLabel8.Text = "=";
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.CaptionAlignment = Infragistics.Win.Misc.GroupBoxCaptionAlignment.Near;
            this.ultraGroupBox2.Controls.Add(this.lb_PsiDefined);
            this.ultraGroupBox2.Controls.Add(this.lb_DrawsPsiKInside);
            this.ultraGroupBox2.Controls.Add(this.lb_DrawsPsiLInside);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel18);
            this.ultraGroupBox2.Controls.Add(this.lb_DrawsPsiTotal);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel17);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel16);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel15);
            this.ultraGroupBox2.Controls.Add(this.lb_MeshedPsiTotal);
            this.ultraGroupBox2.Controls.Add(this.lb_DrawsPsiHInside);
            this.ultraGroupBox2.Controls.Add(this.lb_DrawsPsiHInsideWm2K);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel6);
            this.ultraGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGroupBox2.Font = new System.Drawing.Font(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_DefaultFontType, 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraGroupBox2.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ultraGroupBox2.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
            this.ultraGroupBox2.Location = new System.Drawing.Point(0, 140);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.Size = new System.Drawing.Size(502, 122);
            this.ultraGroupBox2.TabIndex = 3;
            this.ultraGroupBox2.Text = "Spannungs- und Dehnungsanteil nach Wärmestrom";
            this.ultraGroupBox2.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // lb_PsiDefined
            // 
            appearance11.BackColor = System.Drawing.Color.Transparent;
            appearance11.TextHAlignAsString = "Center";
            appearance11.TextVAlignAsString = "Top";
            this.lb_PsiDefined.Appearance = appearance11;
            this.lb_PsiDefined.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_PsiDefined.Location = new System.Drawing.Point(256, 30);
            this.lb_PsiDefined.Name = "lb_PsiDefined";
            this.lb_PsiDefined.Size = new System.Drawing.Size(75, 23);
            this.lb_PsiDefined.TabIndex = 19;
            this.lb_PsiDefined.Text = "100";
            // 
            // lb_DrawsPsiKInside
            // 
            appearance12.BackColor = System.Drawing.Color.Transparent;
            appearance12.TextHAlignAsString = "Center";
            appearance12.TextVAlignAsString = "Top";
            this.lb_DrawsPsiKInside.Appearance = appearance12;
            this.lb_DrawsPsiKInside.Location = new System.Drawing.Point(235, 58);
            this.lb_DrawsPsiKInside.Name = "lb_DrawsPsiKInside";
            this.lb_DrawsPsiKInside.Size = new System.Drawing.Size(15, 23);
            this.lb_DrawsPsiKInside.TabIndex = 18;
            this.lb_DrawsPsiKInside.Text = "/";
            // 
            // lb_DrawsPsiLInside
            // 
            appearance13.BackColor = System.Drawing.Color.Transparent;
            appearance13.TextHAlignAsString = "Center";
            appearance13.TextVAlignAsString = "Top";
            this.lb_DrawsPsiLInside.Appearance = appearance13;
            this.lb_DrawsPsiLInside.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_DrawsPsiLInside.Location = new System.Drawing.Point(256, 58);
            this.lb_DrawsPsiLInside.Name = "lb_DrawsPsiLInside";
            this.lb_DrawsPsiLInside.Size = new System.Drawing.Size(75, 23);
            this.lb_DrawsPsiLInside.TabIndex = 17;
            this.lb_DrawsPsiLInside.Text = "100";
            // 
            // ultraLabel18
            // 
            appearance14.BackColor = System.Drawing.Color.Transparent;
            appearance14.TextHAlignAsString = "Center";
            appearance14.TextVAlignAsString = "Top";
            this.ultraLabel18.Appearance = appearance14;
            this.ultraLabel18.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ultraLabel18.Location = new System.Drawing.Point(154, 30);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(75, 23);
            this.ultraLabel18.TabIndex = 16;
            this.ultraLabel18.Text = "Psi-Definiert";
            // 
            // lb_DrawsPsiTotal
            // 
            appearance15.BackColor = System.Drawing.Color.Transparent;
            appearance15.TextHAlignAsString = "Center";
            appearance15.TextVAlignAsString = "Top";
            this.lb_DrawsPsiTotal.Appearance = appearance15;
            this.lb_DrawsPsiTotal.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_DrawsPsiTotal.Location = new System.Drawing.Point(52, 30);
            this.lb_DrawsPsiTotal.Name = "lb_DrawsPsiTotal";
            this.lb_DrawsPsiTotal.Size = new System.Drawing.Size(75, 23);
            this.lb_DrawsPsiTotal.TabIndex = 15;
            this.lb_DrawsPsiTotal.Text = "Disjoint<0,25W>";
            // 
            // ultraLabel17
            // 
            appearance16.BackColor = System.Drawing.Color.Transparent;
            appearance16.TextHAlignAsString = "Center";
            appearance16.TextVAlignAsString = "Top";
            this.ultraLabel17.Appearance = appearance16;
            this.ultraLabel17.Location = new System.Drawing.Point(337, 57);
            this.ultraLabel17.Name = "ultraLabel17";
            this.ultraLabel17.Size = new System.Drawing.Size(15, 23);
            this.ultraLabel17.TabIndex = 14;
            this.ultraLabel17.Text = "=";
            // 
            // ultraLabel16
            // 
            appearance17.BackColor = System.Drawing.Color.Transparent;
            appearance17.TextHAlignAsString = "Center";
            appearance17.TextVAlignAsString = "Top";
            this.ultraLabel16.Appearance = appearance17;
            this.ultraLabel16.Location = new System.Drawing.Point(133, 60);
            this.ultraLabel16.Name = "ultraLabel16";
            this.ultraLabel16.Size = new System.Drawing.Size(15, 23);
            this.ultraLabel16.TabIndex = 13;
            this.ultraLabel16.Text = "/";
            // 
            // ultraLabel15
            // 
            appearance18.BackColor = System.Drawing.Color.Transparent;
            appearance18.TextHAlignAsString = "Left";
            appearance18.TextVAlignAsString = "Top";
            this.ultraLabel15.Appearance = appearance18;
            this.ultraLabel15.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None;
            this.ultraLabel15.Font = new System.Drawing.Font(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_DefaultFontType, 8.25F);
            this.ultraLabel15.Location = new System.Drawing.Point(439, 57);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(51, 23);
            this.ultraLabel15.TabIndex = 12;
            this.ultraLabel15.Text = "W/K";
            // 
            // lb_MeshedPsiTotal
            // 
            appearance19.BackColor = System.Drawing.Color.Transparent;
            appearance19.TextHAlignAsString = "Center";
            appearance19.TextVAlignAsString = "Top";
            this.lb_MeshedPsiTotal.Appearance = appearance19;
            this.lb_MeshedPsiTotal.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_MeshedPsiTotal.Font = new System.Drawing.Font(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_DefaultFontType, 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lb_MeshedPsiTotal.Location = new System.Drawing.Point(358, 57);
            this.lb_MeshedPsiTotal.Name = "lb_MeshedPsiTotal";
            this.lb_MeshedPsiTotal.Size = new System.Drawing.Size(75, 23);
            this.lb_MeshedPsiTotal.TabIndex = 11;
            this.lb_MeshedPsiTotal.Text = "100";
            // 
            // lb_DrawsPsiHInside
            // 
            appearance20.BackColor = System.Drawing.Color.Transparent;
            appearance20.TextHAlignAsString = "Center";
            appearance20.TextVAlignAsString = "Top";
            this.lb_DrawsPsiHInside.Appearance = appearance20;
            this.lb_DrawsPsiHInside.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_DrawsPsiHInside.Location = new System.Drawing.Point(154, 59);
            this.lb_DrawsPsiHInside.Name = "lb_DrawsPsiHInside";
            this.lb_DrawsPsiHInside.Size = new System.Drawing.Size(75, 23);
            this.lb_DrawsPsiHInside.TabIndex = 10;
            this.lb_DrawsPsiHInside.Text = "100";
            // 
            // lb_DrawsPsiHInsideWm2K
            // 
            appearance21.BackColor = System.Drawing.Color.Transparent;
            appearance21.TextHAlignAsString = "Center";
            appearance21.TextVAlignAsString = "Top";
            this.lb_DrawsPsiHInsideWm2K.Appearance = appearance21;
            this.lb_DrawsPsiHInsideWm2K.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.lb_DrawsPsiHInsideWm2K.Location = new System.Drawing.Point(52, 60);
            this.lb_DrawsPsiHInsideWm2K.Name = "lb_DrawsPsiHInsideWm2K";
            this.lb_DrawsPsiHInsideWm2K.Size = new System.Drawing.Size(75, 23);
            this.lb_DrawsPsiHInsideWm2K.TabIndex = 9;
            this.lb_DrawsPsiHInsideWm2K.Text = "100";
            // 
            // ultraLabel6
            // 
            appearance22.BackColor = System.Drawing.Color.Transparent;
            appearance22.TextHAlignAsString = "Right";
            appearance22.TextVAlignAsString = "Top";
            this.ultraLabel6.Appearance = appearance22;
            this.ultraLabel6.Location = new System.Drawing.Point(7, 60);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(39, 23);
            this.ultraLabel6.TabIndex = 8;
            this.ultraLabel6.Text = "U";
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.CaptionAlignment = Infragistics.Win.Misc.GroupBoxCaptionAlignment.Near;
            this.ultraGroupBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraGroupBox1.Font = new System.Drawing.Font(Brivelin.PlugIns.PsiTherm3D.Language.Messages.Message_DefaultFontType, 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraGroupBox1.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ultraGroupBox1.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder;
            this.ultraGroupBox1.Location = new System.Drawing.Point(0, 0);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new System.Drawing.Size(502, 30);
            this.ultraGroupBox1.TabIndex = 1;
            this.ultraGroupBox1.Text = "3D Rechenergebnisse";
            this.ultraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // ChiPageCalc
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.Transparent;
            this.Controls.Add(this.ultraGroupBox2);
            this.Controls.Add(this.grbGridSize);
            this.Controls.Add(this.ultraGroupBox1);
            this.Name = "ChiPageCalc";
            this.Size = new System.Drawing.Size(502, 262);
            ((System.ComponentModel.ISupportInitialize)(this.grbGridSize)).EndInit();
            this.grbGridSize.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion
	}
}
