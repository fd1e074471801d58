/*
 * Hosts a four-tab dialog for a PsiDetailElement covering model lines, room pairs, the 2D
 * heat-flow calculation and the final calculation, each tab filled by its own control. Back and
 * Next move a tab index through UpdateTabStatus, which also pushes the room-pair control's matrix
 * into the element's properties when the second tab is reached. The second constructor keeps a
 * copy of the element's PsiProps. Closing restores that copy and the boundary properties unless OK
 * was clicked, which discards the copy first. Each tab page's Layout event reloads its control's
 * data.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;

namespace Brivelin.PlugIns.PsiTherm
{
	internal class FormModL2L : System.Windows.Forms.Form, IModLinePropertyForm
	{
		/// <summary>
		/// Null when the parameterless constructor is used.
		/// </summary>
		private PsiModElementsListDataManager mDBData;
		/// <summary>
		/// Zero-based index of the current tab, kept within the tab count by UpdateTabStatus.
		/// </summary>
		private int mSelectedTabIndex;
		/// <summary>
		/// Copy of PsiProps taken at construction; while it is non-null, closing undoes the edits.
		/// </summary>
		private PsiDetailProperties mPsiProps;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private Infragistics.Win.UltraWinTabControl.UltraTabControl mPropertyTabs;
		private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage mTabPageTransparant;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl mPropertyTabPage1;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl mPropertyTabPage2;
		private Infragistics.Win.Misc.UltraLabel mBorder;
		private Infragistics.Win.Misc.UltraButton mBtnCancel;
		private Infragistics.Win.Misc.UltraButton mBtnBack;
		private Infragistics.Win.Misc.UltraButton mBtnNext;
		private Infragistics.Win.Misc.UltraButton mBtnOK;
		private A.ModLinePropertyCtrl mModLinePropertyCtrl;
		private Brivelin.PlugIns.PsiTherm.L2DMatrix.RoomPairCrtl mRoomPairControl;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl mPropertyTabPage3;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl mPropertyTabPage4;
		private Brivelin.PlugIns.PsiTherm.L2DMatrix.CalcL2DMatrixCrtl mCalcL2DCtrl;
		private Brivelin.PlugIns.PsiTherm.L2DMatrix.CalcPsiValueCrtl mCalcPsiCtrl;

        #region Windows Form Designer generated code

        /// <summary>
        /// Initializes the FormModL2L class.
        /// </summary>
        public FormModL2L()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initializes the FormModL2L class.
        /// </summary>
        public FormModL2L(PsiDetailElement psiDetail, IView activeView)
        {
            mDBData = new PsiModElementsListDataManager(psiDetail, activeView);
            mPsiProps = new PsiDetailProperties(psiDetail.PsiProps);
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Gets PsiModElementsListDataManager.
        /// </summary>
        public PsiModElementsListDataManager PsiMLEManager
        {
            get { return mDBData; }
        }        
        
        #endregion

        /// <summary>
		/// Initializes Form.
		/// </summary>
        protected override void InitLayout()
		{
			base.InitLayout();
		}

        /// <summary>
        /// Handler for the OnLoad event.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);            
        }

		/// <summary>
		/// Handler for the SelectedTabChanged event.
		/// </summary>
        private void HandleSelectedTabChanged(object sender, Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs e)
		{
			// Direct tab clicks land here and update the index and title, but UpdateTabStatus does
			// not run, so button visibility and the matrix transfer are not applied.
			if (mPropertyTabs.SelectedTab != null)
				mSelectedTabIndex = mPropertyTabs.SelectedTab.Index;
			// Shows a 1-based position: index 1 of 4 tabs gives "2" and "4" between the resource
			// strings.
			int tabIndex = mSelectedTabIndex + 1;
            string s = ResourceHelper.GetString("MLProperty_String1");
            s += ResourceHelper.GetString("MLProperty_String2"); 
			s += tabIndex.ToString();
            s += ResourceHelper.GetString("MLProperty_String3");
            s += mPropertyTabs.Tabs.Count.ToString();
			this.Text = s;
		}

		/// <summary>
		/// Handler for the Click event.
		/// </summary>
		private void HandleBtnBackClick(object sender, EventArgs e)
		{						
			--mSelectedTabIndex;
			UpdateTabStatus(); 
		}

		/// <summary>
		/// Handler for the Click event.
		/// </summary>
		private void HandleBtnNextClick(object sender, EventArgs e)
		{
			++mSelectedTabIndex;
			UpdateTabStatus();
		}

        /// <summary>
        /// Updates tab status.
        /// </summary>
        private void UpdateTabStatus()
        {
            // Clamps to [0, Tabs.Count-1]: Back on the first tab goes -1 → 0, and Next on the
            // fourth goes 4 → 3.
            if (mSelectedTabIndex < 0)
                mSelectedTabIndex = 0;
            if (mSelectedTabIndex >= mPropertyTabs.Tabs.Count)
                mSelectedTabIndex = mPropertyTabs.Tabs.Count - 1;

            // Selecting the tab raises SelectedTabChanged, which rewrites the title and sets the
            // index to the same value.
            mPropertyTabs.SelectedTab = mPropertyTabs.Tabs[mSelectedTabIndex];
            // On entering the room-pair tab, if CompareReferences reports a difference, the
            // control's matrix replaces the stored one with its heat flows cleared, and the
            // control reloads.
            if (mSelectedTabIndex == 1)
            {
                L2DRoomMatrix matrix = mRoomPairControl.GetRoomMatrixFromDialogData();
                if (!L2DRoomMatrix.CompareReferences(matrix, mDBData.PsiDetailElement.PsiProps.RoomMatrix))
                {
                    matrix.ClearHeatFlows();
                    mDBData.PsiDetailElement.PsiProps.RoomMatrix = matrix;
                    mRoomPairControl.UpdateDialogData(false);
                    mRoomPairControl.updateRoomPairData();
                }
            }
            // Index 3 is the last of the four tabs, so Next is hidden there; Back is hidden on the
            // first tab.
            mBtnNext.Visible = !(mSelectedTabIndex == 3);
            mBtnBack.Visible = (mSelectedTabIndex != 0);
        }

        /// <summary>
        /// Handler for the Layout event.
        /// </summary>
        private void HandleLayout(object sender, LayoutEventArgs e)
        {
            mModLinePropertyCtrl.UpdateBoundaryGrid(false);
        }

        /// <summary>
        /// Handler for the Layout event.
        /// </summary>
        private void HandleRoomMatrixLayout(object sender, LayoutEventArgs e)
        {
            mRoomPairControl.UpdateDialogData(false);
            mRoomPairControl.updateRoomPairData();
        }

        private void HandlePsiCalcLayout(object sender, LayoutEventArgs e)
        {
            mCalcPsiCtrl.UpdateDialogData(false);
        }

        private void HandleCalcLayout(object sender, LayoutEventArgs e)
        {
            mCalcL2DCtrl.UpdateDialogData(false);
        }

        private void HandleCalcPsiValueLayout(object sender, EventArgs e)
        {

        }

        private void HandleDeactivate(object sender, EventArgs e)
        {
        }

        private void HandleDockChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
		/// Handler for the FormClosed event.
		/// </summary>
		private void HandleFormClosed(object sender, FormClosedEventArgs e)
		{
		}

		/// <summary>
		/// Handler for the FormClosing event.
		/// </summary>
		private void HandleFormClosing(object sender, FormClosingEventArgs eInfo)
		{
			//we are going to reset the data, so wee need to undo the changes
            if (mPsiProps != null)
            {
                // Restores boundary properties by copying from ElementsList into
                // BoundaryElementList, pairing entries by index, so ElementsList must hold a
                // BoundaryElement at each of those positions; PsiProps then gets the copied values
                // back.
                for (int i = 0; i < mDBData.BoundaryElementList.Count; i++)
                {
                    BoundaryElement theirBE = mDBData.ElementsList[i] as BoundaryElement;
                    BoundaryElement ourBE = mDBData.BoundaryElementList[i] as BoundaryElement;

                    ourBE.BoundProps.CopyValuesFrom(theirBE.BoundProps);
                    ourBE.TempColor = Color.Empty;
                }

                mDBData.PsiDetailElement.PsiProps.CopyValuesFrom(mPsiProps);
            }
            
            // Clearing highlight and selection runs on every close, OK included, and any failure
            // here is swallowed.
            try
			{
				foreach (BoundaryElement boundaryElement in mDBData.BoundaryElementList)
				{
					boundaryElement.TempColor = Color.Empty;
					((BaseObject)boundaryElement).Deselect(mDBData.PsiDetailElement.ParentView.ViewMap.ViewMan);
				}

				foreach (UValueSectionElement ValidEle in mDBData.UValueSectionElementList)
				{
					ValidEle.TempColor = Color.Empty;
					((BaseObject)ValidEle).Deselect(mDBData.PsiDetailElement.ParentView.ViewMap.ViewMan);
				}
			}
			catch 
			{
			}
		}

		/// <summary>
		/// Handler for the Click event.
		/// </summary>
		private void HandleBtnOkClick(object sender, EventArgs e)
		{
			// On a modal dialog this Click handler runs before the close that DialogResult.OK
			// triggers, so HandleFormClosing then skips the restore and the edits stay. Cancel has
			// no handler, so closing with it takes the restore path.
			mPsiProps = null;
		}

		/// <summary>
		/// Releases disposable resources.
		/// </summary>
		/// <param name="disposing">True to dispose managed resources, false otherwise.</param>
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


        /// <summary>
        /// Builds the user interface for the FormModL2L class.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab4 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.mPropertyTabPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.mPropertyTabPage2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.mPropertyTabPage3 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.mPropertyTabPage4 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.mPropertyTabs = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.mTabPageTransparant = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.mBorder = new Infragistics.Win.Misc.UltraLabel();
            this.mBtnCancel = new Infragistics.Win.Misc.UltraButton();
            this.mBtnBack = new Infragistics.Win.Misc.UltraButton();
            this.mBtnNext = new Infragistics.Win.Misc.UltraButton();
            this.mBtnOK = new Infragistics.Win.Misc.UltraButton();
            this.mModLinePropertyCtrl = new A.ModLinePropertyCtrl();
            this.mRoomPairControl = new Brivelin.PlugIns.PsiTherm.L2DMatrix.RoomPairCrtl();
            this.mCalcL2DCtrl = new Brivelin.PlugIns.PsiTherm.L2DMatrix.CalcL2DMatrixCrtl();
            this.mCalcPsiCtrl = new Brivelin.PlugIns.PsiTherm.L2DMatrix.CalcPsiValueCrtl();
            this.mPropertyTabPage1.SuspendLayout();
            this.mPropertyTabPage2.SuspendLayout();
            this.mPropertyTabPage3.SuspendLayout();
            this.mPropertyTabPage4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mPropertyTabs)).BeginInit();
            this.mPropertyTabs.SuspendLayout();
            this.SuspendLayout();
            // 
            // mPropertyTabPage1
            // 
            this.mPropertyTabPage1.Controls.Add(this.mModLinePropertyCtrl);
            this.mPropertyTabPage1.Location = new System.Drawing.Point(0, 0);
            this.mPropertyTabPage1.Name = "mPropertyTabPage1";
            this.mPropertyTabPage1.Size = new System.Drawing.Size(810, 510);
            this.mPropertyTabPage1.Layout += new System.Windows.Forms.LayoutEventHandler(this.HandleLayout);
            // 
            // mPropertyTabPage2
            // 
            this.mPropertyTabPage2.Controls.Add(this.mRoomPairControl);
            this.mPropertyTabPage2.Location = new System.Drawing.Point(-10000, -10000);
            this.mPropertyTabPage2.Name = "mPropertyTabPage2";
            this.mPropertyTabPage2.Size = new System.Drawing.Size(810, 510);
            this.mPropertyTabPage2.Layout += new System.Windows.Forms.LayoutEventHandler(this.HandleRoomMatrixLayout);
            // 
            // mPropertyTabPage3
            // 
            this.mPropertyTabPage3.Controls.Add(this.mCalcL2DCtrl);
            this.mPropertyTabPage3.Location = new System.Drawing.Point(-10000, -10000);
            this.mPropertyTabPage3.Name = "mPropertyTabPage3";
            this.mPropertyTabPage3.Size = new System.Drawing.Size(810, 510);
            this.mPropertyTabPage3.Layout += new System.Windows.Forms.LayoutEventHandler(this.HandleCalcLayout);
            // 
            // mPropertyTabPage4
            // 
            this.mPropertyTabPage4.Controls.Add(this.mCalcPsiCtrl);
            this.mPropertyTabPage4.Location = new System.Drawing.Point(-10000, -10000);
            this.mPropertyTabPage4.Name = "mPropertyTabPage4";
            this.mPropertyTabPage4.Size = new System.Drawing.Size(810, 510);
            this.mPropertyTabPage4.Layout += new System.Windows.Forms.LayoutEventHandler(this.HandlePsiCalcLayout);
            this.mPropertyTabPage4.TabIndexChanged += new System.EventHandler(this.HandleCalcPsiValueLayout);
            // 
            // mPropertyTabs
            // 
            this.mPropertyTabs.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.mPropertyTabs.Controls.Add(this.mTabPageTransparant);
            this.mPropertyTabs.Controls.Add(this.mPropertyTabPage1);
            this.mPropertyTabs.Controls.Add(this.mPropertyTabPage2);
            this.mPropertyTabs.Controls.Add(this.mPropertyTabPage3);
            this.mPropertyTabs.Controls.Add(this.mPropertyTabPage4);
            this.mPropertyTabs.Location = new System.Drawing.Point(0, 0);
            this.mPropertyTabs.Name = "mPropertyTabs";
            this.mPropertyTabs.ScrollArrowStyle = Infragistics.Win.UltraWinTabs.ScrollArrowStyle.VisualStudio;
            this.mPropertyTabs.ScrollButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat;
            this.mPropertyTabs.ScrollButtonTypes = Infragistics.Win.UltraWinTabs.ScrollButtonTypes.NextPagePreviousPage | Infragistics.Win.UltraWinTabs.ScrollButtonTypes.FirstLast | Infragistics.Win.UltraWinTabs.ScrollButtonTypes.Thumb;
            this.mPropertyTabs.SharedControlsPage = this.mTabPageTransparant;
            this.mPropertyTabs.ShowButtonSeparators = true;
            this.mPropertyTabs.ShowPartialTabs = Infragistics.Win.DefaultableBoolean.False;
            this.mPropertyTabs.ShowTabListButton = Infragistics.Win.DefaultableBoolean.False;
            this.mPropertyTabs.Size = new System.Drawing.Size(810, 510);
            this.mPropertyTabs.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.VisualStudio2005;
            this.mPropertyTabs.TabIndex = 0;
            ultraTab1.TabPage = this.mPropertyTabPage1;
            ultraTab1.Text = "Modellinien";
            ultraTab2.TabPage = this.mPropertyTabPage2;
            ultraTab2.Text = "2D-Wärmefluss";
            ultraTab3.TabPage = this.mPropertyTabPage3;
            ultraTab3.Text = "2D-Wärmestromberechnung";
            ultraTab4.TabPage = this.mPropertyTabPage4;
            ultraTab4.Text = "Berechnung";
            this.mPropertyTabs.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4});
            this.mPropertyTabs.UseAppStyling = false;
            this.mPropertyTabs.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
            this.mPropertyTabs.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.VisualStudio;
            this.mPropertyTabs.SelectedTabChanged += new Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventHandler(this.HandleSelectedTabChanged);
            // 
            // mTabPageTransparant
            // 
            this.mTabPageTransparant.Location = new System.Drawing.Point(-10000, -10000);
            this.mTabPageTransparant.Name = "mTabPageTransparant";
            this.mTabPageTransparant.Size = new System.Drawing.Size(810, 510);
            // 
            // mBorder
            // 
            this.mBorder.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.Color.DarkGray;
            appearance1.TextHAlignAsString = "Center";
            appearance1.TextVAlignAsString = "Middle";
            this.mBorder.Appearance = appearance1;
            this.mBorder.Location = new System.Drawing.Point(0, 516);
            this.mBorder.Name = "mBorder";
            this.mBorder.Size = new System.Drawing.Size(810, 1);
            this.mBorder.TabIndex = 1;
            // 
            // mBtnCancel
            // 
            this.mBtnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.mBtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.mBtnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.mBtnCancel.Location = new System.Drawing.Point(383, 523);
            this.mBtnCancel.Name = "mBtnCancel";
            this.mBtnCancel.Size = new System.Drawing.Size(90, 26);
            this.mBtnCancel.TabIndex = 8;
            this.mBtnCancel.Text = "Abbrechen";
            // 
            // mBtnBack
            // 
            this.mBtnBack.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.mBtnBack.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.mBtnBack.Location = new System.Drawing.Point(494, 523);
            this.mBtnBack.Name = "mBtnBack";
            this.mBtnBack.Size = new System.Drawing.Size(90, 26);
            this.mBtnBack.TabIndex = 7;
            this.mBtnBack.Text = "< Zurück";
            this.mBtnBack.Click += new System.EventHandler(HandleBtnBackClick);
            // 
            // mBtnNext
            // 
            this.mBtnNext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.mBtnNext.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.mBtnNext.Location = new System.Drawing.Point(605, 523);
            this.mBtnNext.Name = "mBtnNext";
            this.mBtnNext.Size = new System.Drawing.Size(90, 26);
            this.mBtnNext.TabIndex = 6;
            this.mBtnNext.Text = "Weiter >";
            this.mBtnNext.Click += new System.EventHandler(this.HandleBtnNextClick);
            // 
            // mBtnOK
            // 
            this.mBtnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.mBtnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.mBtnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.mBtnOK.Location = new System.Drawing.Point(716, 523);
            this.mBtnOK.Name = "mBtnOK";
            this.mBtnOK.Size = new System.Drawing.Size(90, 26);
            this.mBtnOK.TabIndex = 5;
            this.mBtnOK.Text = "OK";
            this.mBtnOK.Click += new System.EventHandler(this.HandleBtnOkClick);
            // 
            // mModLinePropertyCtrl
            // 
            this.mModLinePropertyCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mModLinePropertyCtrl.Location = new System.Drawing.Point(0, 0);
            this.mModLinePropertyCtrl.Name = "mModLinePropertyCtrl";
            this.mModLinePropertyCtrl.Size = new System.Drawing.Size(810, 510);
            this.mModLinePropertyCtrl.TabIndex = 0;
            // 
            // mRoomPairControl
            // 
            this.mRoomPairControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mRoomPairControl.Location = new System.Drawing.Point(0, 0);
            this.mRoomPairControl.Name = "mRoomPairControl";
            this.mRoomPairControl.Size = new System.Drawing.Size(810, 510);
            this.mRoomPairControl.TabIndex = 0;
            // 
            // mCalcL2DCtrl
            // 
            this.mCalcL2DCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mCalcL2DCtrl.Location = new System.Drawing.Point(0, 0);
            this.mCalcL2DCtrl.Name = "mCalcL2DCtrl";
            this.mCalcL2DCtrl.Size = new System.Drawing.Size(810, 510);
            this.mCalcL2DCtrl.TabIndex = 0;
            // 
            // mCalcPsiCtrl
            // 
            this.mCalcPsiCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mCalcPsiCtrl.Location = new System.Drawing.Point(0, 0);
            this.mCalcPsiCtrl.Name = "mCalcPsiCtrl";
            this.mCalcPsiCtrl.Size = new System.Drawing.Size(810, 510);
            this.mCalcPsiCtrl.TabIndex = 0;
            // 
            // FormModL2L
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(810, 552);
            this.Controls.Add(this.mBtnCancel);
            this.Controls.Add(this.mBtnBack);
            this.Controls.Add(this.mBtnNext);
            this.Controls.Add(this.mBtnOK);
            this.Controls.Add(this.mBorder);
            this.Controls.Add(this.mPropertyTabs);
            this.Name = "FormModL2L";
            this.ShowIcon = false;
            this.Text = "FormModL2L";
            this.Deactivate += new System.EventHandler(this.HandleDeactivate);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.HandleFormClosed);
            this.DockChanged += new System.EventHandler(this.HandleDockChanged);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.HandleFormClosing);
            this.mPropertyTabPage1.ResumeLayout(false);
            this.mPropertyTabPage2.ResumeLayout(false);
            this.mPropertyTabPage3.ResumeLayout(false);
            this.mPropertyTabPage4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.mPropertyTabs)).EndInit();
            this.mPropertyTabs.ResumeLayout(false);
            this.ResumeLayout(false);

        }
	}
}
