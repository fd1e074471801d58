/*
 * Hosts a modal property dialog for a PsiDetailElement. It has a two-tab Infragistics tab control:
 * the first page holds a WallSolePage1Crtl and the second is an empty Glaser-diagram page. OK and
 * Cancel buttons close the form through DialogResult, and the element and view are wrapped in a
 * PsiElementViewController that callers can read. The Zurück and Übernehmen buttons step a private
 * tab index down or up, and the selection routine clamps it before switching tabs. Every layout
 * pass of the tab control pushes current data into the wall page with UpdateDialogData(false).
 */
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.CyGUI;
using Brivelin.Glaserdiagramm;
using Brivelin.PlugIns.PsiTherm.Elements;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;

using Brivelin.CyGUI.Base;

namespace Brivelin.PlugIns.PsiTherm.ObjectsProperties
{
	internal class PsiThermDialog : Form, IGlaserDiagramController
	{
      #region ..Felder..
      private UltraTabControl ultraTabCtrl_Elements;
      private UltraTabSharedControlsPage ultraTabPg_SharedCtrl;
      private UltraTabPageControl ultraTabPg_MainData;
      private UltraTabPageControl ultraTabPg_GlaserDiag;
      private UltraButton ultraButton_Cancel;
      private UltraButton ultraButton_New;
      private UltraButton ultraButton_Previous;
      private UltraButton ultraButton_OK;
      private UltraLabel ultraLabel1;

      private WallSolePage1Crtl ctrl_WallSolePage1Crtl;

      /// <summary>
      /// Set only by the two-argument constructor; the parameterless one leaves it null, and
      /// ElementViewController then returns null.
      /// </summary>
      private PsiElementViewController m_ElementViewController;

      private IContainer components;
      /// <summary>
      /// Index of the tab to show, starting at 0; the two button handlers let it run past either
      /// end and rely on UltraTabPageSelection to clamp it back.
      /// </summary>
      private int m_SelectedTabpageIndex;

		#endregion

      #region ..funktionen..

      public PsiThermDialog()
		{
			InitializeComponent();
		}

      public PsiThermDialog(PsiDetailElement psiElement, IView view)
		{
         m_ElementViewController = new PsiElementViewController(psiElement, view);

			InitializeComponent();
		}

      public PsiElementViewController ElementViewController
      {
         get
         {
            return m_ElementViewController;
         } 
      }

      /// <summary>
      /// springt zur passenden tabpage
      /// </summary>
      private void UltraTabPageSelection()
      {
          // Clamps into 0..Tabs.Count-1 before indexing; with the two tabs set up here, -1 becomes
          // 0 and 2 becomes 1, so repeated clicks at either end stay on the first or last tab.
          if (m_SelectedTabpageIndex < 0)
          {
              m_SelectedTabpageIndex = 0;
          }

          if (m_SelectedTabpageIndex >= ultraTabCtrl_Elements.Tabs.Count)
          {
              m_SelectedTabpageIndex = ultraTabCtrl_Elements.Tabs.Count - 1;
          }

          ultraTabCtrl_Elements.SelectedTab = ultraTabCtrl_Elements.Tabs[m_SelectedTabpageIndex];
      }

      /// <summary>
      /// springt zur vorherigen tabpage
      /// </summary>
      private void ultraButton_Previous_Click(object sender, EventArgs e)
      {
          m_SelectedTabpageIndex--;
          UltraTabPageSelection();
      }

      /// <summary>
      /// springt zur nächsten tabpage
      /// </summary>
      private void ultraButton_Next_Click(object sender, EventArgs e)
      {
          // Wired to ultraButton_New's Click in InitializeComponent, so the Übernehmen button
          // advances to the next tab.
          m_SelectedTabpageIndex++;
          UltraTabPageSelection();
      }

      /// <summary>
      /// ändert die daten eines psi-werte-elements
      /// </summary>
      private void ultraTabCtrl_Elements_Layout(object sender, LayoutEventArgs e)
      {
          // setzt aktuelle Daten ins HED
          ctrl_WallSolePage1Crtl.UpdateDialogData(false);
      }

      #endregion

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

      #region ..designercode..
      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
          Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
          Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
          Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
          this.ultraTabPg_MainData = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
          this.ctrl_WallSolePage1Crtl = new Brivelin.PlugIns.PsiTherm.L2DMatrix.WallSolePage1Crtl();
          this.ultraTabPg_GlaserDiag = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
          this.ultraTabCtrl_Elements = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
          this.ultraTabPg_SharedCtrl = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
          this.ultraButton_Cancel = new Infragistics.Win.Misc.UltraButton();
          this.ultraButton_New = new Infragistics.Win.Misc.UltraButton();
          this.ultraButton_Previous = new Infragistics.Win.Misc.UltraButton();
          this.ultraButton_OK = new Infragistics.Win.Misc.UltraButton();
          this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
          this.ultraTabPg_MainData.SuspendLayout();
          ((System.ComponentModel.ISupportInitialize)(this.ultraTabCtrl_Elements)).BeginInit();
          this.ultraTabCtrl_Elements.SuspendLayout();
          this.SuspendLayout();
          // 
          // ultraTabPg_MainData
          // 
          this.ultraTabPg_MainData.Controls.Add(this.ctrl_WallSolePage1Crtl);
          this.ultraTabPg_MainData.Location = new System.Drawing.Point(0, 0);
          this.ultraTabPg_MainData.Name = "ultraTabPg_MainData";
          this.ultraTabPg_MainData.Size = new System.Drawing.Size(810, 510);
          // 
          // ctrl_WallSolePage1Crtl
          // 
          this.ctrl_WallSolePage1Crtl.Dock = System.Windows.Forms.DockStyle.Fill;
          this.ctrl_WallSolePage1Crtl.Location = new System.Drawing.Point(0, 0);
          this.ctrl_WallSolePage1Crtl.Name = "ctrl_WallSolePage1Crtl";
          this.ctrl_WallSolePage1Crtl.Size = new System.Drawing.Size(810, 510);
          this.ctrl_WallSolePage1Crtl.TabIndex = 0;
          // 
          // ultraTabPg_GlaserDiag
          // 
          this.ultraTabPg_GlaserDiag.Location = new System.Drawing.Point(-10000, -10000);
          this.ultraTabPg_GlaserDiag.Name = "ultraTabPg_GlaserDiag";
          this.ultraTabPg_GlaserDiag.Size = new System.Drawing.Size(810, 510);
          // 
          // ultraTabCtrl_Elements
          // 
          this.ultraTabCtrl_Elements.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
          this.ultraTabCtrl_Elements.Controls.Add(this.ultraTabPg_SharedCtrl);
          this.ultraTabCtrl_Elements.Controls.Add(this.ultraTabPg_MainData);
          this.ultraTabCtrl_Elements.Controls.Add(this.ultraTabPg_GlaserDiag);
          this.ultraTabCtrl_Elements.Location = new System.Drawing.Point(0, 2);
          this.ultraTabCtrl_Elements.Name = "ultraTabCtrl_Elements";
          this.ultraTabCtrl_Elements.ScrollArrowStyle = Infragistics.Win.UltraWinTabs.ScrollArrowStyle.Button;
          this.ultraTabCtrl_Elements.ScrollButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat;
          this.ultraTabCtrl_Elements.ScrollButtonTypes = ((Infragistics.Win.UltraWinTabs.ScrollButtonTypes)((((Infragistics.Win.UltraWinTabs.ScrollButtonTypes.First | Infragistics.Win.UltraWinTabs.ScrollButtonTypes.ScrollLeftButton) 
            | Infragistics.Win.UltraWinTabs.ScrollButtonTypes.ScrollRightButton) 
            | Infragistics.Win.UltraWinTabs.ScrollButtonTypes.Last)));
          this.ultraTabCtrl_Elements.SharedControlsPage = this.ultraTabPg_SharedCtrl;
          this.ultraTabCtrl_Elements.ShowButtonSeparators = true;
          this.ultraTabCtrl_Elements.ShowPartialTabs = Infragistics.Win.DefaultableBoolean.False;
          this.ultraTabCtrl_Elements.ShowTabListButton = Infragistics.Win.DefaultableBoolean.False;
          this.ultraTabCtrl_Elements.Size = new System.Drawing.Size(810, 510);
          this.ultraTabCtrl_Elements.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.JustIcons;
          this.ultraTabCtrl_Elements.TabIndex = 1;
          ultraTab1.TabPage = this.ultraTabPg_MainData;
          ultraTab1.Text = "Wärme-/Feuchtebrücke";
          ultraTab2.TabPage = this.ultraTabPg_GlaserDiag;
          ultraTab2.Text = "Glaserdiagramm";
          this.ultraTabCtrl_Elements.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
          this.ultraTabCtrl_Elements.UseAppStyling = false;
          this.ultraTabCtrl_Elements.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
          this.ultraTabCtrl_Elements.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007;
          this.ultraTabCtrl_Elements.Layout += new System.Windows.Forms.LayoutEventHandler(this.ultraTabCtrl_Elements_Layout);
          // 
          // ultraTabPg_SharedCtrl
          // 
          this.ultraTabPg_SharedCtrl.Location = new System.Drawing.Point(-10000, -10000);
          this.ultraTabPg_SharedCtrl.Name = "ultraTabPg_SharedCtrl";
          this.ultraTabPg_SharedCtrl.Size = new System.Drawing.Size(810, 510);
          // 
          // ultraButton_Cancel
          // 
          this.ultraButton_Cancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
          this.ultraButton_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
          this.ultraButton_Cancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
          this.ultraButton_Cancel.Location = new System.Drawing.Point(382, 522);
          this.ultraButton_Cancel.Name = "ultraButton_Cancel";
          this.ultraButton_Cancel.Size = new System.Drawing.Size(90, 26);
          this.ultraButton_Cancel.TabIndex = 13;
          this.ultraButton_Cancel.Text = "A&bbrechen";
          // 
          // ultraButton_New
          // 
          this.ultraButton_New.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
          this.ultraButton_New.ImeMode = System.Windows.Forms.ImeMode.NoControl;
          this.ultraButton_New.Location = new System.Drawing.Point(493, 522);
          this.ultraButton_New.Name = "ultraButton_New";
          this.ultraButton_New.Size = new System.Drawing.Size(90, 26);
          this.ultraButton_New.TabIndex = 12;
          this.ultraButton_New.Text = "Übernehmen";
          this.ultraButton_New.Click += new System.EventHandler(this.ultraButton_Next_Click);
          // 
          // ultraButton_Previous
          // 
          this.ultraButton_Previous.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
          this.ultraButton_Previous.ImeMode = System.Windows.Forms.ImeMode.NoControl;
          this.ultraButton_Previous.Location = new System.Drawing.Point(604, 522);
          this.ultraButton_Previous.Name = "ultraButton_Previous";
          this.ultraButton_Previous.Size = new System.Drawing.Size(90, 26);
          this.ultraButton_Previous.TabIndex = 11;
          this.ultraButton_Previous.Text = "&<< Zurück";
          this.ultraButton_Previous.Click += new System.EventHandler(this.ultraButton_Previous_Click);
          // 
          // ultraButton_OK
          // 
          this.ultraButton_OK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
          this.ultraButton_OK.DialogResult = System.Windows.Forms.DialogResult.OK;
          this.ultraButton_OK.ImeMode = System.Windows.Forms.ImeMode.NoControl;
          this.ultraButton_OK.Location = new System.Drawing.Point(715, 522);
          this.ultraButton_OK.Name = "ultraButton_OK";
          this.ultraButton_OK.Size = new System.Drawing.Size(90, 26);
          this.ultraButton_OK.TabIndex = 10;
          this.ultraButton_OK.Text = "OK";
          // 
          // ultraLabel1
          // 
          this.ultraLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
          appearance5.BackColor = System.Drawing.Color.DarkGray;
          appearance5.TextHAlignAsString = "Center";
          appearance5.TextVAlignAsString = "Middle";
          this.ultraLabel1.Appearance = appearance5;
          this.ultraLabel1.Location = new System.Drawing.Point(-1, 515);
          this.ultraLabel1.Name = "ultraLabel1";
          this.ultraLabel1.Size = new System.Drawing.Size(810, 1);
          this.ultraLabel1.TabIndex = 9;
          // 
          // PsiThermDialog
          // 
          this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
          this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
          this.ClientSize = new System.Drawing.Size(810, 552);
          this.Controls.Add(this.ultraButton_Cancel);
          this.Controls.Add(this.ultraButton_New);
          this.Controls.Add(this.ultraButton_Previous);
          this.Controls.Add(this.ultraButton_OK);
          this.Controls.Add(this.ultraLabel1);
          this.Controls.Add(this.ultraTabCtrl_Elements);
          this.Name = "PsiTherm Detailwerteingabe";
          this.Text = "PsiTherm Detailwerteingabe";
          this.ultraTabPg_MainData.ResumeLayout(false);
          ((System.ComponentModel.ISupportInitialize)(this.ultraTabCtrl_Elements)).EndInit();
          this.ultraTabCtrl_Elements.ResumeLayout(false);
          this.ResumeLayout(false);

      }

      #endregion
   }
}
