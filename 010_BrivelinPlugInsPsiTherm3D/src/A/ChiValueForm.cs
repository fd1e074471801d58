/*
 * Runs a three-page wizard over a ChiValueData built from a PsiDetail3DElement, with one page
 * control per tab. The field pageIndex tracks the current page. Before a step button or a tab
 * click leaves a page, UpdatePageData commits it with UpdateDialogData(true); each tab page's
 * Layout event calls its page with false instead. ShowPage clamps pageIndex, selects the matching
 * tab, and hides ultraButton3 on the last page and ultraButton4 on the first. Closing the form
 * commits the current page once more.
 */
using Brivelin.PlugIns.PsiTherm3D.ChiValue;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;

namespace A {

    /// <summary>
    /// Three-page wizard form. The page position lives in pageIndex, not in the tab control; tab
    /// clicks update the page being left and then set pageIndex to the selected tab.
    /// </summary>
    class ChiValueForm : Form, IChiValueForm {

        /// <summary>
        /// Returned by Data; stays null when the parameterless constructor is used.
        /// </summary>
        ChiValueData vh;
        int pageIndex;

        IContainer components;
        UltraTabControl ultraTabControl1;
        UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        UltraTabPageControl ultraTabPageControl1;
        UltraTabPageControl ultraTabPageControl2;
        UltraTabPageControl ultraTabPageControl3;
        UltraButton ultraButton1;
        UltraButton ultraButton4;
        UltraButton ultraButton3;
        UltraButton ultraButton2;
        ChiPageUValues chiPageUValues1;
        ChiPagePsiValues chiPagePsiValues1;
        ChiPageCalc chiPageCalc1;

        public ChiValueForm() {
            InitializeComponent();
        }

        /// <summary>
        /// ChiValueData is built before InitializeComponent, so it exists before any page layout runs. The
        /// parameterless constructor leaves vh null.
        /// </summary>
        public ChiValueForm(PsiDetail3DElement element) {
            vh = new ChiValueData(element);
            InitializeComponent();
        }

        public ChiValueData Data {
            get { return vh; }
        }

        void ShowPage() {
            if (pageIndex < 0)
                pageIndex = 0;

            // Clamps to the last tab, so with three tabs an index of 3 becomes 2 and a step past
            // the end stays on the last page.
            if (pageIndex >= ultraTabControl1.Tabs.Count)
                pageIndex = ultraTabControl1.Tabs.Count - 1;

            // aktive Seite / Index
            ultraTabControl1.SelectedTab = ultraTabControl1.Tabs[pageIndex];

            ultraButton3.Visible = pageIndex != 2;
            ultraButton4.Visible = pageIndex != 0;
        }

        void ultraTabControl1_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e) {
            if (e.Tab != null) {
                // Keeps pageIndex in step with tabs chosen by clicking, and repeats ShowPage's
                // button visibility rule.
                pageIndex = e.Tab.Index;
                ultraButton3.Visible = pageIndex != 2;
                ultraButton4.Visible = pageIndex != 0;
            }
        }

        void ultraTabControl1_SelectedTabChanging(object sender, SelectedTabChangingEventArgs e) {
            // Commits only when the tab being left is the one pageIndex names. After ultraButton3
            // on page 0, pageIndex is already 1 when ShowPage selects tab 1, so the selected index
            // 0 differs and page 0 is not committed twice. After a tab click, pageIndex still
            // equals the selected tab, so the page is committed here.
            if (ultraTabControl1.SelectedTab != null && ultraTabControl1.SelectedTab.Index == pageIndex)
                UpdatePageData();
        }

        void UpdatePageData() {
            switch (pageIndex) {
                case 0:
                    chiPageUValues1.UpdateDialogData(true);
                    break;
                case 1:
                    chiPagePsiValues1.UpdateDialogData(true);
                    break;
                case 2:
                    chiPageCalc1.UpdateDialogData(true);
                    break;
            }
        }

        /// <summary>
        /// Runs on every layout of the first tab page and refreshes it with false, unlike the
        /// commit paths, which pass true.
        /// </summary>
        void ultraTabPageControl1_Layout(object sender, LayoutEventArgs e) {
            chiPageUValues1.UpdateDialogData(false);
        }

        void ultraTabPageControl2_Layout(object sender, LayoutEventArgs e) {
            chiPagePsiValues1.UpdateDialogData(false);
        }

        void ultraTabPageControl3_Layout(object sender, LayoutEventArgs e) {
            chiPageCalc1.UpdateDialogData(false);
        }

        void ultraButton4_Click(object sender, EventArgs e) {
            UpdatePageData();
            pageIndex--;
            ShowPage();
        }

        /// <summary>
        /// Commits first so that pageIndex still names the page being left; ShowPage then clamps
        /// the incremented index.
        /// </summary>
        void ultraButton3_Click(object sender, EventArgs e) {
            UpdatePageData();
            pageIndex++;
            ShowPage();
        }

        /// <summary>
        /// Fires however the form closes, including through ultraButton1's Cancel result, so the
        /// page shown last is always committed.
        /// </summary>
        void ChiValueForm_FormClosed(object sender, FormClosedEventArgs e) {
            UpdatePageData();
        }

        protected override void Dispose(bool disposing) {
            if (disposing) {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// ultraButton1 and ultraButton2 close the form through their DialogResult values Cancel
        /// and OK and have no Click handlers. ultraButton3 and ultraButton4 step between pages. The
        /// tab control's changing and changed events and each page's Layout event are wired here.
        /// </summary>
        void InitializeComponent() {
            UltraTab ultraTab1 = new UltraTab();
            UltraTab ultraTab2 = new UltraTab();
            UltraTab ultraTab3 = new UltraTab();
            ultraTabPageControl1 = new UltraTabPageControl();
            chiPageUValues1 = new ChiPageUValues();
            ultraTabPageControl2 = new UltraTabPageControl();
            chiPagePsiValues1 = new ChiPagePsiValues();
            ultraTabPageControl3 = new UltraTabPageControl();
            chiPageCalc1 = new ChiPageCalc();
            ultraTabControl1 = new UltraTabControl();
            ultraTabSharedControlsPage1 = new UltraTabSharedControlsPage();
            ultraButton1 = new UltraButton();
            ultraButton4 = new UltraButton();
            ultraButton3 = new UltraButton();
            ultraButton2 = new UltraButton();
            ultraTabPageControl1.SuspendLayout();
            ultraTabPageControl2.SuspendLayout();
            ultraTabPageControl3.SuspendLayout();
            ((ISupportInitialize)ultraTabControl1).BeginInit();
            ultraTabControl1.SuspendLayout();
            SuspendLayout();

            // ultraTabPageControl1
            ultraTabPageControl1.Controls.Add(chiPageUValues1);
            ultraTabPageControl1.Location = new Point(0, 0);
            ultraTabPageControl1.Name = CLL.L(55491);
            ultraTabPageControl1.Size = new Size(503, 327);
            ultraTabPageControl1.Layout += new LayoutEventHandler(ultraTabPageControl1_Layout);

            // chiPageUValues1
            chiPageUValues1.BackColor = Color.Transparent;
            chiPageUValues1.Dock = DockStyle.Fill;
            chiPageUValues1.Location = new Point(0, 0);
            chiPageUValues1.Name = CLL.L(55532);
            chiPageUValues1.Size = new Size(503, 327);
            chiPageUValues1.TabIndex = 0;

            // ultraTabPageControl2
            ultraTabPageControl2.Controls.Add(chiPagePsiValues1);
            ultraTabPageControl2.Location = new Point(-10000, -10000);
            ultraTabPageControl2.Name = CLL.L(55563);
            ultraTabPageControl2.Size = new Size(503, 431);
            ultraTabPageControl2.Layout += new LayoutEventHandler(ultraTabPageControl2_Layout);

            // chiPagePsiValues1
            chiPagePsiValues1.BackColor = Color.Transparent;
            chiPagePsiValues1.Dock = DockStyle.Fill;
            chiPagePsiValues1.Location = new Point(0, 0);
            chiPagePsiValues1.Name = CLL.L(55604);
            chiPagePsiValues1.Size = new Size(503, 431);
            chiPagePsiValues1.TabIndex = 0;

            // ultraTabPageControl3
            ultraTabPageControl3.Controls.Add(chiPageCalc1);
            ultraTabPageControl3.Location = new Point(-10000, -10000);
            ultraTabPageControl3.Name = CLL.L(55639);
            ultraTabPageControl3.Size = new Size(503, 431);
            ultraTabPageControl3.Layout += new LayoutEventHandler(ultraTabPageControl3_Layout);

            // chiPageCalc1
            chiPageCalc1.BackColor = Color.Transparent;
            chiPageCalc1.Dock = DockStyle.Fill;
            chiPageCalc1.Location = new Point(0, 0);
            chiPageCalc1.Name = CLL.L(55680);
            chiPageCalc1.Size = new Size(503, 431);
            chiPageCalc1.TabIndex = 0;

            // ultraTabControl1
            ultraTabControl1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            ultraTabControl1.Controls.Add(ultraTabSharedControlsPage1);
            ultraTabControl1.Controls.Add(ultraTabPageControl1);
            ultraTabControl1.Controls.Add(ultraTabPageControl2);
            ultraTabControl1.Controls.Add(ultraTabPageControl3);
            ultraTabControl1.Location = new Point(0, 0);
            ultraTabControl1.Name = CLL.L(55705);
            ultraTabControl1.ScrollArrowStyle = Infragistics.Win.UltraWinTabs.ScrollArrowStyle.VisualStudio;
            ultraTabControl1.ScrollButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat;
            ultraTabControl1.ScrollButtonTypes = Infragistics.Win.UltraWinTabs.ScrollButtonTypes.NextItem
                | Infragistics.Win.UltraWinTabs.ScrollButtonTypes.PreviousItem
                | Infragistics.Win.UltraWinTabs.ScrollButtonTypes.NextPage;
            ultraTabControl1.SharedControlsPage = ultraTabSharedControlsPage1;
            ultraTabControl1.ShowButtonSeparators = true;
            ultraTabControl1.ShowPartialTabs = Infragistics.Win.DefaultableBoolean.False;
            ultraTabControl1.ShowTabListButton = Infragistics.Win.DefaultableBoolean.False;
            ultraTabControl1.Size = new Size(503, 327);
            ultraTabControl1.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.VisualStudio;
            ultraTabControl1.TabIndex = 0;
            ultraTab1.TabPage = ultraTabPageControl1;
            ultraTab1.Text = CLL.L(55738);
            ultraTab2.TabPage = ultraTabPageControl2;
            ultraTab2.Text = CLL.L(55781);
            ultraTab3.TabPage = ultraTabPageControl3;
            ultraTab3.Text = CLL.L(55822);
            ultraTabControl1.Tabs.AddRange(new UltraTab[] { ultraTab1, ultraTab2, ultraTab3 });
            ultraTabControl1.UseAppStyling = false;
            ultraTabControl1.UseFlatMode = Infragistics.Win.DefaultableBoolean.False;
            ultraTabControl1.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007;
            ultraTabControl1.SelectedTabChanging += new SelectedTabChangingEventHandler(ultraTabControl1_SelectedTabChanging);
            ultraTabControl1.SelectedTabChanged += new SelectedTabChangedEventHandler(ultraTabControl1_SelectedTabChanged);

            // ultraTabSharedControlsPage1
            ultraTabSharedControlsPage1.Location = new Point(-10000, -10000);
            ultraTabSharedControlsPage1.Name = CLL.L(55843);
            ultraTabSharedControlsPage1.Size = new Size(503, 327);

            // ultraButton1
            ultraButton1.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ultraButton1.DialogResult = DialogResult.Cancel;
            ultraButton1.ImeMode = ImeMode.NoControl;
            ultraButton1.Location = new Point(77, 333);
            ultraButton1.Name = CLL.L(55898);
            ultraButton1.Size = new Size(90, 26);
            ultraButton1.TabIndex = 12;
            ultraButton1.Text = CLL.L(55917);

            // ultraButton4
            ultraButton4.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ultraButton4.ImeMode = ImeMode.NoControl;
            ultraButton4.Location = new Point(188, 333);
            ultraButton4.Name = CLL.L(55936);
            ultraButton4.Size = new Size(90, 26);
            ultraButton4.TabIndex = 11;
            ultraButton4.Text = CLL.L(55951);
            ultraButton4.Click += new EventHandler(ultraButton4_Click);

            // ultraButton3
            ultraButton3.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ultraButton3.ImeMode = ImeMode.NoControl;
            ultraButton3.Location = new Point(299, 333);
            ultraButton3.Name = CLL.L(55968);
            ultraButton3.Size = new Size(90, 26);
            ultraButton3.TabIndex = 10;
            ultraButton3.Text = CLL.L(55983);
            ultraButton3.Click += new EventHandler(ultraButton3_Click);

            // ultraButton2
            ultraButton2.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ultraButton2.DialogResult = DialogResult.OK;
            ultraButton2.ImeMode = ImeMode.NoControl;
            ultraButton2.Location = new Point(410, 333);
            ultraButton2.Name = CLL.L(56000);
            ultraButton2.Size = new Size(90, 26);
            ultraButton2.TabIndex = 9;
            ultraButton2.Text = CLL.L(56019);

            // ChiValueForm
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(506, 361);
            Controls.Add(ultraButton1);
            Controls.Add(ultraButton4);
            Controls.Add(ultraButton3);
            Controls.Add(ultraButton2);
            Controls.Add(ultraTabControl1);
            Name = CLL.L(56048);
            ShowIcon = false;
            Text = CLL.L(56087);
            FormClosed += new FormClosedEventHandler(ChiValueForm_FormClosed);
            ultraTabPageControl1.ResumeLayout(false);
            ultraTabPageControl2.ResumeLayout(false);
            ultraTabPageControl3.ResumeLayout(false);
            ((ISupportInitialize)ultraTabControl1).EndInit();
            ultraTabControl1.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
