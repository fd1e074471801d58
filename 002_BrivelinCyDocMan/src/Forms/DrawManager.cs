/*
 * Side panel with three expandable sections: the document structure viewer, buttons that open the
 * drawing and structure settings dialogs, and a tree of visible view categories. The constructor
 * subscribes to document-manager events. Whenever a document finishes loading, the active view
 * changes or view visibility changes, the control rebuilds its ViewVisibilitySettings from the
 * active geo view map and loads its categories into the tree page. A mouse-up on that tree commits
 * the user's changes, and a flag meanwhile stops the visibility-changed handler from rebuilding
 * the settings.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using Infragistics.Win.Misc;
using Brivelin.CyCore;
using Infragistics.Win.UltraWinTree;
using Brivelin.CyCore.Settings;
using Brivelin.PrilaZo;

namespace Brivelin.CyDocMan.Forms
{
    public partial class DrawManager : UserControl
    {
        /// <summary>
        /// Set by DocumentLoading and cleared by DocumentLoaded. While it is true, active-view
        /// changes are ignored, and the loaded handler does a single refresh instead.
        /// </summary>
        protected bool documentIsLoading = false;
        
        private bool ignoreViewVisibilityChanged = false;

        public DrawManager()
        {
            // This must run first, because the event handlers, the text assignments and the tree
            // lookup below all use controls created here.
            InitializeComponent();
            CyCore.Application.DocManager.ActiveViewChanged += OnActiveViewChanged;
            CyCore.Application.DocManager.DocumentLoading += OnDocumentLoading;
            CyCore.Application.DocManager.DocumentLoaded += OnDocumentLoaded;
            CyCore.Application.DocManager.ViewVisibilityChanged += OnViewVisibilityChanged;

            uExBoxDrawVisible.Text = ResourceHelper.GetString("DrawManager_uExBoxDrawVisible_Text");
            viewVisiCatPage.Text = ResourceHelper.GetString("DrawManager_viewVisiCatPage_Text");
            uExBoxDrawProperties.Text = ResourceHelper.GetString("DrawManager_btnDrawProperties_Text");
            btnDrawProperties.Text = ResourceHelper.GetString("DrawManager_uExBoxDrawStructure_Text");
            uExBoxDrawStructure.Text = ResourceHelper.GetString("DrawManager_uExBoxDrawStructure_Text");
            bntGeneralProperties.Text = ResourceHelper.GetString("DrawManager_bntGeneralProperties_Text");
            
            // Needs viewVisiCatPage, and so needs InitializeComponent to have already run.
            CheckVisibilityChangeInTreeview();
        }

        /// <summary>
        /// Every SuspendLayout and BeginInit here is matched by a ResumeLayout or EndInit at the
        /// end. Because the three group boxes are docked Top, the one added last
        /// (uExBoxDrawStructure) sits at Location 0,0, and the one added first (uExBoxDrawVisible)
        /// sits lowest, at 481.
        /// </summary>
        private void InitializeComponent()
        {
            this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
            this.uExBoxDrawVisible = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel3 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.viewVisiCatPage = new Brivelin.CyCore.Settings.ViewVisibleCategoriesPage();
            this.uExBoxDrawProperties = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.btnDrawProperties = new Infragistics.Win.Misc.UltraButton();
            this.uExBoxDrawStructure = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.documentViewer = new Brivelin.CyDocMan.DocumentViewer();
            this.bntGeneralProperties = new Infragistics.Win.Misc.UltraButton();
            
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            
            ((System.ComponentModel.ISupportInitialize)(this.uExBoxDrawVisible)).BeginInit();
            this.uExBoxDrawVisible.SuspendLayout();
            this.ultraExpandableGroupBoxPanel3.SuspendLayout();
            
            ((System.ComponentModel.ISupportInitialize)(this.viewVisiCatPage)).BeginInit();
            
            ((System.ComponentModel.ISupportInitialize)(this.uExBoxDrawProperties)).BeginInit();
            this.uExBoxDrawProperties.SuspendLayout();
            this.ultraExpandableGroupBoxPanel2.SuspendLayout();
            
            ((System.ComponentModel.ISupportInitialize)(this.uExBoxDrawStructure)).BeginInit();
            this.uExBoxDrawStructure.SuspendLayout();
            this.ultraExpandableGroupBoxPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.documentViewer)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraPanel1
            // 
            this.ultraPanel1.AutoScroll = true;
            // 
            // ultraPanel1.ClientArea
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.uExBoxDrawVisible);
            this.ultraPanel1.ClientArea.Controls.Add(this.uExBoxDrawProperties);
            this.ultraPanel1.ClientArea.Controls.Add(this.uExBoxDrawStructure);
            this.ultraPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraPanel1.Location = new System.Drawing.Point(0, 0);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new System.Drawing.Size(277, 573);
            this.ultraPanel1.TabIndex = 0;
            // 
            // uExBoxDrawVisible
            // 
            this.uExBoxDrawVisible.Controls.Add(this.ultraExpandableGroupBoxPanel3);
            this.uExBoxDrawVisible.Dock = System.Windows.Forms.DockStyle.Top;
            this.uExBoxDrawVisible.Expanded = false;
            this.uExBoxDrawVisible.ExpandedSize = new System.Drawing.Size(277, 350);
            this.uExBoxDrawVisible.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4Thick;
            this.uExBoxDrawVisible.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
            this.uExBoxDrawVisible.Location = new System.Drawing.Point(0, 481);
            this.uExBoxDrawVisible.Name = "uExBoxDrawVisible";
            this.uExBoxDrawVisible.Size = new System.Drawing.Size(277, 27);
            this.uExBoxDrawVisible.TabIndex = 4;
            this.uExBoxDrawVisible.Text = "Draw Visible";
            this.uExBoxDrawVisible.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // ultraExpandableGroupBoxPanel3
            // 
            this.ultraExpandableGroupBoxPanel3.Controls.Add(this.viewVisiCatPage);
            this.ultraExpandableGroupBoxPanel3.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraExpandableGroupBoxPanel3.Name = "ultraExpandableGroupBoxPanel3";
            this.ultraExpandableGroupBoxPanel3.Size = new System.Drawing.Size(254, 318);
            this.ultraExpandableGroupBoxPanel3.TabIndex = 0;
            this.ultraExpandableGroupBoxPanel3.Visible = false;
            // 
            // viewVisiCatPage
            // 
            this.viewVisiCatPage.BackColor = Color.White;
            this.viewVisiCatPage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.viewVisiCatPage.IsChecked = false;
            this.viewVisiCatPage.ListImage = null;
            this.viewVisiCatPage.ListSelectedImage = null;
            this.viewVisiCatPage.Location = new System.Drawing.Point(0, 0);
            this.viewVisiCatPage.Name = "viewVisiCatPage";
            this.viewVisiCatPage.Size = new System.Drawing.Size(254, 318);
            this.viewVisiCatPage.TabIndex = 0;
            this.viewVisiCatPage.Text = "Visible Visual Categories";
            this.viewVisiCatPage.TreeImage = null;
            this.viewVisiCatPage.TreeSelectedImage = null;
            // 
            // uExBoxDrawProperties
            // 
            this.uExBoxDrawProperties.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.uExBoxDrawProperties.Dock = System.Windows.Forms.DockStyle.Top;
            this.uExBoxDrawProperties.ExpandedSize = new System.Drawing.Size(277, 110);
            this.uExBoxDrawProperties.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4Thick;
            this.uExBoxDrawProperties.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
            this.uExBoxDrawProperties.Location = new System.Drawing.Point(0, 371);
            this.uExBoxDrawProperties.Name = "uExBoxDrawProperties";
            this.uExBoxDrawProperties.Size = new System.Drawing.Size(277, 110);
            this.uExBoxDrawProperties.TabIndex = 3;
            this.uExBoxDrawProperties.Text = "Draw Properties";
            this.uExBoxDrawProperties.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this.bntGeneralProperties);
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this.btnDrawProperties);
            this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 29);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(271, 78);
            this.ultraExpandableGroupBoxPanel2.TabIndex = 0;
            // 
            // btnDrawProperties
            // 
            this.btnDrawProperties.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDrawProperties.Location = new System.Drawing.Point(3, 8);
            this.btnDrawProperties.Name = "btnDrawProperties";
            this.btnDrawProperties.Size = new System.Drawing.Size(265, 27);
            this.btnDrawProperties.TabIndex = 0;
            this.btnDrawProperties.Text = "Draw Properties...";
            this.btnDrawProperties.Click += new System.EventHandler(this.OnShowViewSettings);
            // 
            // uExBoxDrawStructure
            // 
            this.uExBoxDrawStructure.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this.uExBoxDrawStructure.Dock = System.Windows.Forms.DockStyle.Top;
            this.uExBoxDrawStructure.ExpandedSize = new System.Drawing.Size(277, 371);
            this.uExBoxDrawStructure.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4Thick;
            this.uExBoxDrawStructure.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
            this.uExBoxDrawStructure.Location = new System.Drawing.Point(0, 0);
            this.uExBoxDrawStructure.Name = "uExBoxDrawStructure";
            this.uExBoxDrawStructure.Size = new System.Drawing.Size(277, 371);
            this.uExBoxDrawStructure.TabIndex = 2;
            this.uExBoxDrawStructure.Text = "Structure";
            this.uExBoxDrawStructure.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.documentViewer);
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(3, 29);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(271, 339);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // 
            // documentViewer
            // 
            this.documentViewer.AllowDrop = true;
            this.documentViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.documentViewer.Location = new System.Drawing.Point(0, 0);
            this.documentViewer.Name = "documentViewer";
            this.documentViewer.Size = new System.Drawing.Size(271, 339);
            this.documentViewer.TabIndex = 0;
            // 
            // bntGeneralProperties
            // 
            this.bntGeneralProperties.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.bntGeneralProperties.Location = new System.Drawing.Point(3, 38);
            this.bntGeneralProperties.Name = "btnDrawStructure";
            this.bntGeneralProperties.Size = new System.Drawing.Size(265, 27);
            this.bntGeneralProperties.TabIndex = 1;
            this.bntGeneralProperties.Text = "Structure Properties...";
            this.bntGeneralProperties.Click += new System.EventHandler(this.OnShowStructureSettings);
            // 
            // DrawManager
            // 
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.ultraPanel1);
            this.Name = "DrawManager";
            this.Size = new System.Drawing.Size(277, 573);
            
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ResumeLayout(false);
            
            ((System.ComponentModel.ISupportInitialize)(this.uExBoxDrawVisible)).EndInit();
            this.uExBoxDrawVisible.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel3.ResumeLayout(false);
            
            ((System.ComponentModel.ISupportInitialize)(this.viewVisiCatPage)).EndInit();
            
            ((System.ComponentModel.ISupportInitialize)(this.uExBoxDrawProperties)).EndInit();
            this.uExBoxDrawProperties.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
            
            ((System.ComponentModel.ISupportInitialize)(this.uExBoxDrawStructure)).EndInit();
            this.uExBoxDrawStructure.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel1.ResumeLayout(false);
            
            ((System.ComponentModel.ISupportInitialize)(this.documentViewer)).EndInit();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Controls.Find searches all child controls for "viewVisiCats". If nothing is found,
        /// indexing element 0 throws, the catch logs the exception, and no mouse-up handler is
        /// attached.
        /// </summary>
        private void CheckVisibilityChangeInTreeview()
        {
            try
            {
                Control[] frmCats = viewVisiCatPage.Controls.Find("viewVisiCats", true);
                if (frmCats != null)
                {
                    UltraTree tree = frmCats[0] as UltraTree;
                    if (tree != null)
                    {
                        tree.MouseUp += ViewVisibilityChanged;
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        

        private void OnViewVisibilityChanged(ViewEventArgs e)
        {
            try
            {
                if (ignoreViewVisibilityChanged) return;
                UpdateDrawPages();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// The flag is raised before FinalizeUpdate, so any OnViewVisibilityChanged that arrives
        /// during the commit returns without replacing viewVisibilitySettings. Nothing is committed
        /// unless the active view map is a ViewMapGeo.
        /// </summary>
        private void ViewVisibilityChanged(object sender, MouseEventArgs e)
        {
            try
            {
                ignoreViewVisibilityChanged = true;
                ViewMapGeo mapGeo = CyCore.Application.ActiveViewMap as ViewMapGeo;
                if (mapGeo != null)
                {
                    viewVisibilitySettings.FinalizeUpdate(true);
                }
                ignoreViewVisibilityChanged = false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void OnDocumentLoaded(DocumentEventArgs e)
        {
            try
            {
                documentIsLoading = false;
                UpdateDrawPages();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void OnDocumentLoading(DocumentCancelEventArgs e)
        {
            documentIsLoading = true;
        }

        /// <summary>
        /// Each of these checks returns quietly. A refresh happens only when the event's view is
        /// also the application's current active view.
        /// </summary>
        private void OnActiveViewChanged(ViewEventArgs e)
        {
            try
            {
                if (documentIsLoading) return;
                if (e.View == null) return;
                if (e.View.ViewMap == null) return;
                if (e.View.ViewMap.ViewMan == null) return;
                if (e.View.Equals(CyCore.Application.ActiveView))
                {
                    UpdateDrawPages();
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void OnShowViewSettings(Object sender, EventArgs e)
        {
            try
            {
                ViewMapGeo mapGeo = CyCore.Application.ActiveViewMap as ViewMapGeo;
                if (mapGeo != null)
                {
                    mapGeo.ShowVisibilityDialog();
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void OnShowStructureSettings(Object sender, EventArgs e)
        {
            try
            {
                CyCore.Application.Settings.ShowDialog(this);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        
        /// <summary>
        /// When the active map is not a ViewMapGeo, the previous settings and tree contents are
        /// left in place.
        /// </summary>
        private void UpdateDrawPages()
        {
            try
            {
                ViewMapGeo mapGeo = CyCore.Application.ActiveViewMap as ViewMapGeo;
                if (mapGeo != null)
                {
                    viewVisibilitySettings = new ViewVisibilitySettings(mapGeo.ViewMan);
                    if (viewVisiCatPage != null)
                    {
                        viewVisiCatPage.Extern_Init(viewVisibilitySettings.VisibleCategories);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }            
        }

        /// <summary>
        /// Exposes the toolbar manager of the embedded DocumentViewer, so that callers can work
        /// with its tools.
        /// </summary>
        public Infragistics.Win.UltraWinToolbars.UltraToolbarsManager DocToolBarManager
        {
            get { return documentViewer.ToolbarsManager; }
        }

        #region Private data members

        private UltraExpandableGroupBox uExBoxDrawStructure;
        private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private UltraExpandableGroupBox uExBoxDrawProperties;
        private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private UltraButton btnDrawProperties;
        public DocumentViewer documentViewer;
        private UltraPanel ultraPanel1;
        private ViewVisibleCategoriesPage viewVisiCatPage;
        private ViewVisibilitySettings viewVisibilitySettings = null;
        private UltraExpandableGroupBox uExBoxDrawVisible;
        private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private UltraButton bntGeneralProperties;
        #endregion

    }
}
