/*
 * Shows a search tool window in which the user types search text and can set lower and upper
 * postal code bounds, then raises ProducerCatalogSearchClicked with a
 * ProducerCatalogFilterProducer built from those inputs. The constructor builds the controls,
 * records the collapsed and expanded form heights, loads the regions from the catalog database and
 * fills a hidden tree with them and their counties. LoadDistricts must run before
 * PopulateDistrictTree, and CreateDistrictTree must run before it too, since population writes
 * into m_cTree. Expanding the advanced group box switches the form between the two stored heights,
 * and Escape closes the form with UserClosed set.
 */
using System;
using System.Data;
using Brivelin.PrilaZo;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Text;
using Infragistics.Win;


using Brivelin.CyCore;
using Brivelin.CyCatalog.ProducerCatalog;
using System.Drawing.Drawing2D;

namespace Brivelin.CyCatalog
{
    public class ProducerSearchForm : System.Windows.Forms.Form
    {
        
        private Infragistics.Win.Misc.UltraGroupBox m_cOuterGroupBox;
        private Brivelin.CyGUI.Controls.CyGroupBox m_cSearchGroupBox;
        private System.Windows.Forms.Label m_cHintLabel;
        private System.Windows.Forms.Label m_cSearchLabel;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_cSearchTextBox;
        private System.Windows.Forms.Button m_cSearchButton;
        private Infragistics.Win.Misc.UltraExpandableGroupBox m_cAdvancedSearchGroupBox;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel m_cAdvancedSearchGroupBoxPanel;
        private System.Windows.Forms.CheckBox m_cUpperPostalCodeCheckBox;
        private System.Windows.Forms.CheckBox m_cLowerPostalCodeCheckBox;
        private Brivelin.CyGUI.Controls.NumericEditor m_cUpperPostalCodeEditor;
        private Brivelin.CyGUI.Controls.NumericEditor m_cLowerPostalCodeEditor;
        private System.Windows.Forms.Panel m_cPostalCodePanel;
        private System.Windows.Forms.CheckBox m_cAllProducersCheckBox;

        /// <summary>
        /// Created in code rather than in InitializeComponent, kept hidden, and holds one root node
        /// per region with the region object in each node's Tag.
        /// </summary>
        Infragistics.Win.UltraWinTree.UltraTree m_cTree;
        /// <summary>
        /// Starts true and is set true again on Escape; other code can change it through
        /// UserClosed.
        /// </summary>
        bool m_bUserClosed = true;
        /// <summary>
        /// Set by the Closed handler and never reset, so BeingClosed stays true once the form has
        /// closed.
        /// </summary>
        bool m_bBeingClosed = false;

        /// <summary>
        /// Regions from the database; after PopulateDistrictTree its first element is the synthetic
        /// all-producers entry.
        /// </summary>
        ArrayList m_aDistricts;

        string m_strMsgSearchAllProducers = ResourceHelper.GetString(StringTable.Get(4801));
        string m_strMsgDatabaseNotInstalled = ResourceHelper.GetString(StringTable.Get(4828));
        
        /// <summary>
        /// Form height with the advanced box expanded, used by
        /// OnAdvancedSearchGroupBox_ExpandedStateChanged.
        /// </summary>
        private int m_nExpandedHeight;
        private int m_nNormalHeight;

        public ProducerSearchForm()
        {
            
            InitializeComponent();


            // Read right after InitializeComponent, while the advanced box is still collapsed, so
            // this is the collapsed form height.
            m_nNormalHeight = Height;
            // Adds the growth of the advanced box; e.g. a 150-high form with a 22-high collapsed
            // box and ExpandedSize height 122 gives 150 + 122 - 22 = 250.
            m_nExpandedHeight = m_nNormalHeight + m_cAdvancedSearchGroupBox.ExpandedSize.Height - m_cAdvancedSearchGroupBox.Height;

            /// load districts
            LoadDistricts();
            /// create the tree control containing all districts
            CreateDistrictTree();
            /// populate the tree with districts and zip codes
            PopulateDistrictTree();


        }

        /// <summary>
        /// Occurs when search buttom has been clicked.
        /// </summary>
		[
		Category("ProductSearchForm"),
		Description("Occurs when search buttom has been clicked.")
		]
        public event ProducerCatalogSearchHandler ProducerCatalogSearchClicked;

        /// <summary>
        /// Gets or sets if the search form was user closed.
        /// </summary>
        public bool UserClosed
        {
            get
            {
                return m_bUserClosed;
            }

            set
            {
                m_bUserClosed = value;
            }
        }

        /// <summary>
        /// Closes the search form when escape is pressed.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnProducerSearchForm_KeyDown(object sender, KeyEventArgs e)
        {
            // The form sees Escape even when a child control has focus because KeyPreview is set
            // in InitializeComponent.
            if (e.KeyCode == Keys.Escape)
            {
                // Set before Close so the flag already holds when the Closed event runs.
                m_bUserClosed = true;
                Close();
            }
        }

        /// <summary>
        /// Occures when the search form is closed.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnProductCatalogSearchForm_Closed(object sender, System.EventArgs e)
        {
            // Makes repeated Closed notifications do nothing after the first.
            if (m_bBeingClosed == true)
                return;

            m_bBeingClosed = true;
        }

        /// <summary>
        /// Gets if the look-up form is closing
        /// </summary>
        public bool BeingClosed
        {
            get
            {
                return m_bBeingClosed;

            }
        }

        /// <summary>
        /// Handles the clicked event of the search buttom
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void m_cSearchButton_Click(object sender, EventArgs e)
        {

            // The first filter argument is left empty; the search text is lower-cased and two
            // table strings are stripped from it before it becomes the filter text.
            ProducerCatalogFilterProducer cDistrictFilter = new ProducerCatalogFilterProducer("", m_cSearchTextBox.Text.ToLower().Replace(StringTable.Get(4375), "").Replace(StringTable.Get(4378), ""));


            // include or not postal code filter
            if (m_cAllProducersCheckBox.Checked == false)
            {
                // lower postal code
                if (m_cLowerPostalCodeCheckBox.Checked == true)
                {
                    // Flags are combined with |= so both bounds can be active; lower 1000 and
                    // upper 1999 set both flags and store the editors' values as strings.
                    cDistrictFilter.Type |= ProducerFilterType.LowerPostalCode;
                    cDistrictFilter.LowerPostalCode = m_cLowerPostalCodeEditor.Value.ToString();
                }

                // upper postal code
                if (m_cUpperPostalCodeCheckBox.Checked == true)
                {
                    cDistrictFilter.Type |= ProducerFilterType.UpperPostalCode;
                    cDistrictFilter.UpperPostalCode = m_cUpperPostalCodeEditor.Value.ToString();
                }
            }

            // With no subscribers the built filter is simply dropped.
            if (ProducerCatalogSearchClicked != null)
            {
                ProducerCatalogSearchEventArgs cArgs = new ProducerCatalogSearchEventArgs(cDistrictFilter);
                ProducerCatalogSearchClicked(this, cArgs);
            }


        }

        /// <summary>
        /// handles the state change of the group box
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void OnAdvancedSearchGroupBox_ExpandedStateChanged(object sender, EventArgs e)
        {
            // Toggles between the two heights computed in the constructor; the resulting
            // SizeChanged triggers the DWM refresh.
            if(m_cAdvancedSearchGroupBox.Expanded == true)
                this.Height = m_nExpandedHeight;
            else
                this.Height = m_nNormalHeight;
        }

        /// <summary>
        /// Forces a redraw on a DWM enabled system.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void SearchForm_Shown(object sender, EventArgs e)
        {
            // Repaints only when desktop composition is on; otherwise nothing is done.
            if (SystemConfig.IsDwmCompositionEnabled)
            {
                this.Refresh();
            }
        }

        /// <summary>
        /// Force to redraw the client areas on a DWM enabled system.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void DistrictsSearchForm_SizeChanged(object sender, EventArgs e)
        {
            if (SystemConfig.IsDwmCompositionEnabled)
            {
                this.Refresh();
            }
        }

        /// <summary>
        /// Creates the districts and zip code tree control
        /// </summary>
        private void CreateDistrictTree()
        {
            // Fixed at 379 by 200 and hidden; adding it to Controls ties its lifetime to the form.
            m_cTree = new Infragistics.Win.UltraWinTree.UltraTree();
            m_cTree.Visible = false;
            m_cTree.Size = new System.Drawing.Size(379, 200 );
            this.Controls.Add(m_cTree);
        }

        private void LoadDistricts()
        {
            // A fresh list is used so m_aDistricts is never null after this method, even when no
            // regions come back.
            ArrayList aDistricts = new ArrayList();

            // load the regions
            ProducerCatalogDAL cDataAccess = new ProducerCatalogDAL(GlobalConfig.DatabasePath);
            ArrayList aRegions = cDataAccess.GetRegions();


            // GetRegions may return null, which leaves the list empty.
            if (aRegions != null)
            {
                foreach (ProducerCatalogRegion cRegion in aRegions)
                {
                    int nIndex = aDistricts.Add(cRegion);
                }
            }

            m_aDistricts = aDistricts;
            
        }
        /// <summary>
        /// Partially load the districts and zip codes tree.
        /// </summary>
        private void PopulateDistrictTree()
        {
            if (m_aDistricts != null)
            {
                Infragistics.Win.UltraWinTree.UltraTreeNode cNode;

                // "all the districts"
                ProducerCatalogRegion cAllDistricts = new ProducerCatalogRegion();
                // The empty Key keeps the county lookup below from running for this entry, while
                // the top-node ParentKey still makes it a root entry.
                cAllDistricts.Key = "";
                cAllDistricts.Name = m_strMsgSearchAllProducers;
                cAllDistricts.ParentKey = ProducerCatalogDAL.StrProducerCatalogTopNodeKey;


                // Inserted at index 0 so it becomes the first tree node; this changes m_aDistricts
                // itself, so a second call would add another one.
                m_aDistricts.Insert(0, cAllDistricts);

                foreach (ProducerCatalogRegion cRegion in m_aDistricts)
                {
                    // create a district node
                    cNode = new Infragistics.Win.UltraWinTree.UltraTreeNode();
                    // Every region becomes a root node; only those whose ParentKey is the top-node
                    // key and whose Key is non-empty get county children.
                    cNode.Text = cRegion.Name;
                    cNode.Tag = cRegion;

                    // load cantons and desired counties
                    if (cRegion.ParentKey == ProducerCatalogDAL.StrProducerCatalogTopNodeKey)
                    {
                        if (cRegion.Key.Length > 0)
                        {
                            // load the children counties or cantons
                            ProducerCatalogDAL cDataAccess = new ProducerCatalogDAL(GlobalConfig.DatabasePath);
                            // One GetCounties query per top-level region, each through a new data
                            // access object.
                            ArrayList aCantons = cDataAccess.GetCounties(cRegion.Key);

                            if (aCantons != null)
                            {
                                foreach (ProducerCatalogRegion cCanton in aCantons)
                                {
                                    // create the canton node
								    Infragistics.Win.UltraWinTree.UltraTreeNode cCantonNode = new Infragistics.Win.UltraWinTree.UltraTreeNode();
								    cCantonNode.Text = cCanton.Name;
								    cCantonNode.Tag = cCanton;
								
								    // add node canton to district
								    int nCantonNodeIndex = cNode.Nodes.Add(cCantonNode);
                                }
                            }

                        }
                    }
                   
                    // add node district to the client's tree
                    int nDistrictNodeIndex = m_cTree.Nodes.Add(cNode);
 
                }
                
            }
            else
            {
                // if not countries found, then display a message into the tree
                Infragistics.Win.UltraWinTree.UltraTreeNode cConfigNotLoadedNode = new Infragistics.Win.UltraWinTree.UltraTreeNode();
                // Shown as the only tree node when there is no region list.
                cConfigNotLoadedNode.Text = m_strMsgDatabaseNotInstalled;
                m_cTree.Nodes.Add(cConfigNotLoadedNode);
            }
		}

        private void m_cAllProducersCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // Checking all producers disables the postal code inputs, and the search click then
            // ignores both bounds even if their boxes are ticked.
            m_cPostalCodePanel.Enabled = !m_cAllProducersCheckBox.Checked;
        }

        /// <summary>
        /// Creates and lays out the controls of the form.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance cOuterAppearance = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProducerSearchForm));
            Infragistics.Win.Appearance cContentAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance cHeaderAppearance = new Infragistics.Win.Appearance();
            this.m_cOuterGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_cSearchGroupBox = new Brivelin.CyGUI.Controls.CyGroupBox();
            this.m_cAdvancedSearchGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.m_cAdvancedSearchGroupBoxPanel = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.m_cPostalCodePanel = new System.Windows.Forms.Panel();
            this.m_cLowerPostalCodeCheckBox = new System.Windows.Forms.CheckBox();
            this.m_cUpperPostalCodeEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_cUpperPostalCodeCheckBox = new System.Windows.Forms.CheckBox();
            this.m_cLowerPostalCodeEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_cAllProducersCheckBox = new System.Windows.Forms.CheckBox();
            this.m_cSearchButton = new System.Windows.Forms.Button();
            this.m_cSearchTextBox = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.m_cSearchLabel = new System.Windows.Forms.Label();
            this.m_cHintLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.m_cOuterGroupBox)).BeginInit();
            this.m_cOuterGroupBox.SuspendLayout();
            this.m_cSearchGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_cAdvancedSearchGroupBox)).BeginInit();
            this.m_cAdvancedSearchGroupBox.SuspendLayout();
            this.m_cAdvancedSearchGroupBoxPanel.SuspendLayout();
            this.m_cPostalCodePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_cUpperPostalCodeEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_cLowerPostalCodeEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_cSearchTextBox)).BeginInit();
            this.SuspendLayout();
            // 
            // m_cOuterGroupBox
            // 
            cOuterAppearance.BackColor = System.Drawing.Color.FromArgb(139, 169, 229);
            cOuterAppearance.BackColor2 = System.Drawing.Color.FromArgb(100, 135, 220);
            cOuterAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            this.m_cOuterGroupBox.Appearance = cOuterAppearance;
            this.m_cOuterGroupBox.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.None;
            this.m_cOuterGroupBox.Controls.Add(this.m_cSearchGroupBox);
            resources.ApplyResources(this.m_cOuterGroupBox, StringTable.Get(4087));
            this.m_cOuterGroupBox.Name = StringTable.Get(4087);
            // 
            // m_cSearchGroupBox
            // 
            resources.ApplyResources(this.m_cSearchGroupBox, StringTable.Get(4114));
            this.m_cSearchGroupBox.BackgroundColor = System.Drawing.Color.FromArgb(214, 223, 247);
            this.m_cSearchGroupBox.BorderColor = System.Drawing.Color.White;
            this.m_cSearchGroupBox.BorderWidth = 1F;
            this.m_cSearchGroupBox.Controls.Add(this.m_cAdvancedSearchGroupBox);
            this.m_cSearchGroupBox.Controls.Add(this.m_cSearchButton);
            this.m_cSearchGroupBox.Controls.Add(this.m_cSearchTextBox);
            this.m_cSearchGroupBox.Controls.Add(this.m_cSearchLabel);
            this.m_cSearchGroupBox.Controls.Add(this.m_cHintLabel);
            this.m_cSearchGroupBox.CornerRadius = 6;
            this.m_cSearchGroupBox.GroupTitle = "";
            this.m_cSearchGroupBox.Name = StringTable.Get(4114);
            // 
            // m_cAdvancedSearchGroupBox
            // 
            resources.ApplyResources(this.m_cAdvancedSearchGroupBox, StringTable.Get(4381));
            this.m_cAdvancedSearchGroupBox.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.None;
            cContentAppearance.BackColor = System.Drawing.Color.FromArgb(214, 223, 247);
            this.m_cAdvancedSearchGroupBox.ContentAreaAppearance = cContentAppearance;
            this.m_cAdvancedSearchGroupBox.Controls.Add(this.m_cAdvancedSearchGroupBoxPanel);
            this.m_cAdvancedSearchGroupBox.Expanded = false;
            this.m_cAdvancedSearchGroupBox.ExpandedSize = new System.Drawing.Size(315, 122);
            this.m_cAdvancedSearchGroupBox.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.Near;
            cHeaderAppearance.BackColor = System.Drawing.Color.FromArgb(214, 223, 247);
            cHeaderAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.None;
            cHeaderAppearance.BorderColor = System.Drawing.Color.FromArgb(214, 223, 247);
            this.m_cAdvancedSearchGroupBox.HeaderAppearance = cHeaderAppearance;
            this.m_cAdvancedSearchGroupBox.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.m_cAdvancedSearchGroupBox.Name = StringTable.Get(4381);
            this.m_cAdvancedSearchGroupBox.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
            this.m_cAdvancedSearchGroupBox.ExpandedStateChanged += new System.EventHandler(this.OnAdvancedSearchGroupBox_ExpandedStateChanged);
            // 
            // m_cAdvancedSearchGroupBoxPanel
            // 
            this.m_cAdvancedSearchGroupBoxPanel.Controls.Add(this.m_cPostalCodePanel);
            this.m_cAdvancedSearchGroupBoxPanel.Controls.Add(this.m_cAllProducersCheckBox);
            resources.ApplyResources(this.m_cAdvancedSearchGroupBoxPanel, StringTable.Get(4418));
            this.m_cAdvancedSearchGroupBoxPanel.Name = StringTable.Get(4418);
            // 
            // m_cPostalCodePanel
            // 
            this.m_cPostalCodePanel.Controls.Add(this.m_cLowerPostalCodeCheckBox);
            this.m_cPostalCodePanel.Controls.Add(this.m_cUpperPostalCodeEditor);
            this.m_cPostalCodePanel.Controls.Add(this.m_cUpperPostalCodeCheckBox);
            this.m_cPostalCodePanel.Controls.Add(this.m_cLowerPostalCodeEditor);
            resources.ApplyResources(this.m_cPostalCodePanel, StringTable.Get(4477));
            this.m_cPostalCodePanel.Name = StringTable.Get(4477);
            // 
            // m_cLowerPostalCodeCheckBox
            // 
            resources.ApplyResources(this.m_cLowerPostalCodeCheckBox, StringTable.Get(4506));
            this.m_cLowerPostalCodeCheckBox.Name = StringTable.Get(4506);
            this.m_cLowerPostalCodeCheckBox.UseVisualStyleBackColor = true;
            // 
            // m_cUpperPostalCodeEditor
            // 
            this.m_cUpperPostalCodeEditor.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_cUpperPostalCodeEditor, StringTable.Get(4543));
            this.m_cUpperPostalCodeEditor.MaxValue = 99999D;
            this.m_cUpperPostalCodeEditor.Name = StringTable.Get(4543);
            this.m_cUpperPostalCodeEditor.Value = 99999D;
            // 
            // m_cUpperPostalCodeCheckBox
            // 
            resources.ApplyResources(this.m_cUpperPostalCodeCheckBox, StringTable.Get(4580));
            this.m_cUpperPostalCodeCheckBox.Name = StringTable.Get(4580);
            this.m_cUpperPostalCodeCheckBox.UseVisualStyleBackColor = true;
            // 
            // m_cLowerPostalCodeEditor
            // 
            this.m_cLowerPostalCodeEditor.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_cLowerPostalCodeEditor, StringTable.Get(4617));
            this.m_cLowerPostalCodeEditor.MaxValue = 99999D;
            this.m_cLowerPostalCodeEditor.Name = StringTable.Get(4617);
            this.m_cLowerPostalCodeEditor.Value = 1D;
            // 
            // m_cAllProducersCheckBox
            // 
            resources.ApplyResources(this.m_cAllProducersCheckBox, StringTable.Get(4654));
            this.m_cAllProducersCheckBox.Name = StringTable.Get(4654);
            this.m_cAllProducersCheckBox.UseVisualStyleBackColor = true;
            this.m_cAllProducersCheckBox.CheckedChanged += new System.EventHandler(this.m_cAllProducersCheckBox_CheckedChanged);
            // 
            // m_cSearchButton
            // 
            resources.ApplyResources(this.m_cSearchButton, StringTable.Get(4224));
            this.m_cSearchButton.Name = StringTable.Get(4224);
            this.m_cSearchButton.UseVisualStyleBackColor = true;
            this.m_cSearchButton.Click += new System.EventHandler(this.m_cSearchButton_Click);
            // 
            // m_cSearchTextBox
            // 
            resources.ApplyResources(this.m_cSearchTextBox, StringTable.Get(4701));
            this.m_cSearchTextBox.Name = StringTable.Get(4701);
            // 
            // m_cSearchLabel
            // 
            resources.ApplyResources(this.m_cSearchLabel, StringTable.Get(4726));
            this.m_cSearchLabel.Name = StringTable.Get(4726);
            // 
            // m_cHintLabel
            // 
            resources.ApplyResources(this.m_cHintLabel, StringTable.Get(4751));
            this.m_cHintLabel.Name = StringTable.Get(4751);
            // 
            // ProducerSearchForm
            // 
            resources.ApplyResources(this, StringTable.Get(3741));
            this.Controls.Add(this.m_cOuterGroupBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.Name = StringTable.Get(4764);
            this.ShowInTaskbar = false;
            this.SizeChanged += new System.EventHandler(this.DistrictsSearchForm_SizeChanged);
            this.Closed += new System.EventHandler(this.OnProductCatalogSearchForm_Closed);
            this.Shown += new System.EventHandler(this.SearchForm_Shown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnProducerSearchForm_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.m_cOuterGroupBox)).EndInit();
            this.m_cOuterGroupBox.ResumeLayout(false);
            this.m_cSearchGroupBox.ResumeLayout(false);
            this.m_cSearchGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_cAdvancedSearchGroupBox)).EndInit();
            this.m_cAdvancedSearchGroupBox.ResumeLayout(false);
            this.m_cAdvancedSearchGroupBoxPanel.ResumeLayout(false);
            this.m_cPostalCodePanel.ResumeLayout(false);
            this.m_cPostalCodePanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_cUpperPostalCodeEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_cLowerPostalCodeEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_cSearchTextBox)).EndInit();
            this.ResumeLayout(false);
        }
    }


}
