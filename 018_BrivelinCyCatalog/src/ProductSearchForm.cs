/*
 * Builds a tool-window search form where the user picks a product category from a drop-down tree,
 * a producer set from a second drop-down tree, and optional text, then raises
 * ProducerCatalogSearchClicked with a filter built from those choices. The constructor lays out
 * the controls, reads categories and producers from the database at GlobalConfig.DatabasePath, and
 * fills both trees. The chosen category is kept in producerButtonArray and the producer choice in
 * cboProducer.Tag. Mouse-down handlers set the shared pressedDownMouse flag, and the mouse-up
 * handlers act only when it is set. Ticking a history producer updates producerCatalogFilter and
 * saves it at once.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCatalog.ProducerCatalog;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
using CatalogTreeView = Brivelin.CyGUI.Controls.CatalogTreeView;

namespace Brivelin.CyCatalog
{
    ///<summary>
    /// Product search form, applicable for 
    /// the product tree view control.
    ///</summary>
	public class ProductSearchForm : Form 
	{
        ///<summary>
        /// proudct search handler.
        ///</summary>
		[Category("ProductSearchForm"),
		Description("Occurs when search buttom has been clicked.")]
		public event ProducerCatalogSearchHandler ProducerCatalogSearchClicked; 

		/// <summary>
		/// Starts true and is set to true again on Escape, so the UserClosed property reports true
		/// unless a caller sets it otherwise.
		/// </summary>
		private bool	isUserColsed		= true;  
		private bool	isBeingClosed		= false;
        private UltraGroupBox	envelopeContainer;
		private CyGroupBox		groupBox;
		private Label			lblDescription;
		private Label			lblCategory_1;
		private Label			lblCategory_2;
		private Label			lblProducer;
		private UltraTextEditor	txtDescription;
		private UltraExpandableGroupBox	productSearchTypeFilter;
		private UltraExpandableGroupBoxPanel	expandableboxPanel;
		private UltraCheckEditor	categoryTypeFilterRadio;
		private UltraCheckEditor	textTypeFilterRadio;
		private Button		btnSearch;
		/// <summary>
		/// Holds the category items read by InitializeCatalog; loadProductCategories puts a "none"
		/// entry at index 0 and builds the category tree from the list.
		/// </summary>
		private ArrayList	producerHistoryArray;
        private UltraTextEditor cboProductCategory;
        private UltraTextEditor cboProducer;
        private UltraTree producerCatalogTreeView;
        /// <summary>
        /// History producers whose nodes are ticked, matched by ArrayList equality; it is saved
        /// through AccessProvider.SaveToRoster after each tick change.
        /// </summary>
        private ArrayList producerCatalogFilter = new ArrayList();
        /// <summary>
        /// The category currently chosen in the category drop-down, read by TriggerProductSearch;
        /// while it is null, clicking Search does nothing.
        /// </summary>
        private TreeCategoryItem producerButtonArray;
        private string noneDisplayText = ResourceHelper.GetString("SearchString_None");
        private string nothingFoundText = ResourceHelper.GetString("SearchString_NothingFound");

        UltraTree categoryTree;
        UltraExpandableGroupBox productSearchFilter;
        UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel;
        NumericEditor priceMin;
        UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        UltraExpandableGroupBoxPanel _panel;
        NumericEditor priceMax;
        CheckBox stockChangeLowCheckBox;
        /// <summary>
        /// Form heights for the collapsed and expanded filter box, taken once in the constructor
        /// and applied in productSearchFilter_ExpandedStateChanged.
        /// </summary>
        int collapsedHeight;
        int expandedHeight;
        CheckBox stockExsitBetweenSearch;
        /// <summary>
        /// Set on mouse-down only when the left button lands on a node's client area; the mouse-up
        /// handlers ignore the release unless it is set.
        /// </summary>
        bool pressedDownMouse = false;
        private System.Windows.Forms.CheckBox stockExsitCheckBox;
        private System.Windows.Forms.Panel searchFilterPanel;
 
        private void ProductSearchForm_KeyDown(object sender,
            System.Windows.Forms.KeyEventArgs e)
        {
            // Works for the whole form because InitializeComponent sets KeyPreview, so Escape is
            // seen even while a child control has focus.
            if(e.KeyCode == Keys.Escape)
            {
                isUserColsed = true;
                Close();
            }
        }
        /// <summary>
        /// Handles the closed event of the form.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ProductSearchForm_Closed(object sender, EventArgs e)
        {
            if (isBeingClosed)
            {
                return;
            }
            isBeingClosed = true;
            this.isBeingClosed = false;
        }
        /// <summary>
        /// ProductSearchForm constructor.
        /// </summary>
		public ProductSearchForm()
		{
            InitializeComponent();
            collapsedHeight = this.Height;
            // The filter box is still collapsed here, so its current Height is the collapsed
            // header; for example a 300-pixel form, an ExpandedSize height of 110 and a collapsed
            // height of 25 give 300 + 110 - 25 = 385.
            expandedHeight = collapsedHeight + productSearchFilter.ExpandedSize.Height - productSearchFilter.Height;
            // The order matters: InitializeCatalog fills producerHistoryArray and
            // InitializeProducerCatalog creates categoryTree, both before loadProductCategories
            // uses them; InitializeProducerTree creates the tree that InitializeProducerHistory
            // fills.
            InitializeCatalog();
            InitializeProducerCatalog();
            InitializeProducerTree();
            InitializeProducerHistory();
            loadProductCategories();

            if (categoryTree != null)
            {
                // Node 0 is the "none" entry with an empty key whenever the category list was
                // loaded, so the form starts with no category and a plain text search.
                if (categoryTree.Nodes.Count > 0)
                {
                    cboProductCategory.Value = categoryTree.Nodes[0].Text;
                    cboProductCategory.Tag = categoryTree.Nodes[0].Tag;
                    producerButtonArray = (TreeCategoryItem) categoryTree.Nodes[0].Tag;
                }
            }
		}
        ///<summary>
        /// Gets a value indicating whether user closed the Search form.
        ///</summary>
		public bool UserClosed
		{
			get
			{
				return this.isUserColsed;
			}
			set
			{
				isUserColsed = value;
			}
		}
        ///<summary>
        /// Gets a value indicating whether the form is being closed.
        ///</summary>
		public bool BeingClosed 
		{
			get
			{
				return this.isBeingClosed;
			}
		}
        /// <summary>
        /// Creates the drop down tree of the product category editor.
        /// </summary>
        private void InitializeProducerCatalog()
        {
            categoryTree = new UltraTree();
            categoryTree.Visible = false;
            categoryTree.Size = new Size(379, 200);
            // Mouse-down marks a valid press, mouse-up then takes the selected node, and Return
            // selects it from the keyboard.
            categoryTree.MouseUp += (a, b) => categoryTreeNodeSelected(a, b);
            categoryTree.MouseDown += (a, b) => quickSelectProducerNode(a, b);
            categoryTree.KeyDown += (a, b) => categoryTreeQuickSelected(a, b);
            this.Controls.Add(categoryTree);
            ((cboProductCategory.ButtonsRight["cboProductCategoryDropDown"] as DropDownEditorButton)).Control = categoryTree;
        }
        /// <summary>
        /// Creates the drop down tree of the producer editor.
        /// </summary>
        private void InitializeProducerTree()
        {
            producerCatalogTreeView = new UltraTree();
            producerCatalogTreeView.Visible = false;
            producerCatalogTreeView.Size = new Size(379, 200);
            // AfterCheck clears pressedDownMouse, so a click that ticks a producer box does not
            // also select a node and close the drop-down on release.
            producerCatalogTreeView.AfterCheck += new AfterNodeChangedEventHandler(cboProducerNode_ShowCheckBoxes);
            producerCatalogTreeView.MouseDown += new MouseEventHandler(quickSelectProducerNode);
            producerCatalogTreeView.MouseUp += new MouseEventHandler(cboProducer_MouseUp);
            this.Controls.Add(producerCatalogTreeView);
            ((cboProducer.ButtonsRight["cboProducerDropDown"] as DropDownEditorButton)).Control = producerCatalogTreeView;
        }
        /// <summary>
        /// Loads the product categories from the local database.
        /// </summary>
        private void InitializeCatalog() 
		{
            // Items are copied into a new list, so a null result from the database leaves an empty
            // list rather than null.
            ArrayList temporaryCatalog = new ArrayList();
            SearchProductCategory 
                productCategorieGetter = new SearchProductCategory(
                GlobalConfig.DatabasePath);

            ArrayList databaseCatalog = productCategorieGetter.ProductCategories();
            if (databaseCatalog != null)
            {
                foreach (TreeCategoryItem item in databaseCatalog)
                {
                    temporaryCatalog.Add(item);
                }
            }
			producerHistoryArray = temporaryCatalog;
		}
        #region - CategoryList and ProducerList Initialize-
        ///<summary>
        /// Fills the product category tree.
        ///</summary>
		private void loadProductCategories()
		{
			if (producerHistoryArray != null)
			{
				TreeCategoryItem item11 = new TreeCategoryItem();
				item11.Key = "";
				item11.DisplayText = noneDisplayText;
				item11.ParentKey = CategoryKeys.ROOT_KEY;
				// Inserting at index 0 makes the "none" entry the first tree node; its empty Key
				// is how TriggerProductSearch recognises "no category".
				producerHistoryArray.Insert(0,item11);
                foreach (TreeCategoryItem item in producerHistoryArray)
                {
                    UltraTreeNode node4 = new UltraTreeNode();
                    node4.Text = item.DisplayText;
                    node4.Tag = item;
                    if (item.ParentKey == CategoryKeys.ROOT_KEY)
                    {
                        // Only root items with a real key get children, so the tree is two levels
                        // deep and the "none" entry has none.
                        if (item.Key.Length > 0)
                        {
                            SearchProductCategory 
                                getter = new SearchProductCategory(
                                GlobalConfig.DatabasePath);
                            // Each root category opens its own database query for its
                            // subcategories.
                            ArrayList list2 = getter.productSubCategories(item.Key);
                            if (list2 != null)
                            {
                                foreach (TreeCategoryItem item2 in list2)
                                {
                                    UltraTreeNode item3 = new UltraTreeNode();
                                    item3.Text = item2.DisplayText;
                                    item3.Tag = item2;
                                    node4.Nodes.Add(item3);
                                }
                            }
                        }
                    }
                    categoryTree.Nodes.Add(node4);
                }
            }
			else
			{
				// This node has no Tag, so the selection handlers return without taking it.
				UltraTreeNode node2 = new UltraTreeNode();
				node2.Text = nothingFoundText;
				categoryTree.Nodes.Add(node2);
			}
		}
        /// <summary>
        /// Construct the producer tree.
        /// </summary>
        private void InitializeProducerHistory()
        {
            AccessProvider history = new AccessProvider(GlobalConfig.DatabasePath);
            // The parameterless call returns every producer; the call with true returns the set
            // that starts ticked.
            ArrayList array = history.GetProducerNodes();
            producerCatalogFilter = history.GetProducerNodes(true);
            UltraTreeNode item = new UltraTreeNode(ResourceHelper.GetString("ProducerCatalog_DefaultProducers"));  
            UltraTreeNode node2 = new UltraTreeNode(ResourceHelper.GetString("ProducerCatalog_HistoryProducers"));

            producerCatalogTreeView.Nodes.Add(item);
            producerCatalogTreeView.Nodes.Add(node2);
            
            // The two root nodes carry a ProducerCatalogType in their Tag; picking one copies it
            // to cboProducer.Tag, which TriggerProductSearch reads.
            item.Tag = ProducerCatalogType.DefaultProducer;
            node2.Tag = ProducerCatalogType.HistoryProducer;

            // Producers are added only under the history node; the default node has no children.
            foreach (CatalogTreeView.CatalogTreeNodeProducerInfo info in array)
            {
                UltraTreeNode node3 = new UltraTreeNode();
                node3.Text = info.PreviewDescription;
                node3.Override.NodeStyle = NodeStyle.CheckBox;
                // IndexOf compares with Equals, so a producer starts ticked only if an equal
                // object is in the saved set.
                if (producerCatalogFilter.IndexOf(info) > -1)
                {
                    node3.CheckedState = System.Windows.Forms.CheckState.Checked;
                }
                else
                {
                    node3.CheckedState = System.Windows.Forms.CheckState.Unchecked;
                }
                node3.Tag = info;
                node2.Nodes.Add(node3); 
            }
            // The form starts on the default producers, which leaves the stock filter off in
            // TriggerProductSearch.
            cboProducer.Text = ResourceHelper.GetString("ProducerCatalog_DefaultProducers");
            cboProducer.Tag = ProducerCatalogType.DefaultProducer;
        }
        #endregion -CategoryList Initialize--
        
        #region - layout initialize -
        /// <summary>
        /// the component of this control
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProductSearchForm));
            Infragistics.Win.UltraWinEditors.DropDownEditorButton producerButton = new Infragistics.Win.UltraWinEditors.DropDownEditorButton("cboProducerDropDown");//cboProducer DropDown
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinEditors.DropDownEditorButton categoryButton = new Infragistics.Win.UltraWinEditors.DropDownEditorButton("cboProductCategoryDropDown");//cboProductCategory DropDown
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            envelopeContainer = new Infragistics.Win.Misc.UltraGroupBox();
            groupBox = new CyGUI.Controls.CyGroupBox();
            lblProducer = new System.Windows.Forms.Label();
            cboProducer = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            btnSearch  = new System.Windows.Forms.Button();

            ///
            /// product search filter panel.
            ///
            productSearchFilter = new Infragistics.Win.Misc.UltraExpandableGroupBox();//Ultra Group Box
            ultraExpandableGroupBoxPanel = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();//Panel
            this.searchFilterPanel = new System.Windows.Forms.Panel();
            this.stockExsitCheckBox = new System.Windows.Forms.CheckBox();
            this.stockExsitBetweenSearch = new System.Windows.Forms.CheckBox();
            priceMin = new NumericEditor();
            priceMax = new NumericEditor();
            this.stockChangeLowCheckBox = new System.Windows.Forms.CheckBox();

            cboProductCategory = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            productSearchTypeFilter = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            expandableboxPanel = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            categoryTypeFilterRadio = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            textTypeFilterRadio = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            txtDescription = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblCategory_1 = new System.Windows.Forms.Label();
            this.lblCategory_2 = new System.Windows.Forms.Label();
            ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            _panel = new UltraExpandableGroupBoxPanel();
            ((System.ComponentModel.ISupportInitialize)(envelopeContainer)).BeginInit();
            envelopeContainer.SuspendLayout();
            groupBox.SuspendLayout();
            
            ((System.ComponentModel.ISupportInitialize)(cboProducer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(productSearchFilter)).BeginInit();
            productSearchFilter.SuspendLayout();
            ultraExpandableGroupBoxPanel.SuspendLayout();
            this.searchFilterPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(priceMin)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(priceMax)).BeginInit();

            ((System.ComponentModel.ISupportInitialize)(cboProductCategory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(productSearchTypeFilter)).BeginInit();
            productSearchTypeFilter.SuspendLayout();
            expandableboxPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(txtDescription)).BeginInit();
            this.SuspendLayout();
            
            appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(139)))), ((int)(((byte)(169)))), ((int)(((byte)(229)))));
            appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(100)))), ((int)(((byte)(135)))), ((int)(((byte)(220)))));
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            this.envelopeContainer.Appearance = appearance1;
            this.envelopeContainer.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSoftBorder;
            this.envelopeContainer.Controls.Add(this.groupBox);
            resources.ApplyResources(this.envelopeContainer, "envelopeContainer");
            this.envelopeContainer.Name = "envelopeContainer";

            resources.ApplyResources(this.groupBox, "groupBox");
            this.groupBox.BackgroundColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(223)))), ((int)(((byte)(247)))));
            this.groupBox.BorderColor = System.Drawing.Color.White;
            this.groupBox.BorderWidth = 1F;
            this.groupBox.Controls.Add(lblProducer);
            this.groupBox.Controls.Add(cboProducer);
            this.groupBox.Controls.Add(btnSearch);
            this.groupBox.Controls.Add(productSearchFilter);
            this.groupBox.Controls.Add(cboProductCategory);
            this.groupBox.Controls.Add(productSearchTypeFilter);
            this.groupBox.Controls.Add(txtDescription);
            this.groupBox.Controls.Add(this.lblDescription);
            this.groupBox.Controls.Add(this.lblCategory_1);
            this.groupBox.Controls.Add(this.lblCategory_2);
            this.groupBox.CornerRadius = 6;
            this.groupBox.GroupTitle = "";
            this.groupBox.Name = "groupBox";
            /// 
            /// lblProducer
            /// 
            resources.ApplyResources(this.lblProducer, "lblProducer");
            this.lblProducer.Name = "lblProducer";

            /// 
            ///  cboProducer
            /// 
            producerButton.Key = "cboProducerDropDown";
            this.cboProducer.ButtonsRight.Add(producerButton);
            resources.ApplyResources(this.cboProducer, "cboProducer");
            this.cboProducer.Name = "cboProducer";
            this.cboProducer.KeyPress += new System.Windows.Forms.KeyPressEventHandler(cboProducer_KeyPress);
             
            /// 
            /// btnSearch
            /// 
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.TriggerProductSearch);

            /// 
            /// product search options panel
            /// 
            resources.ApplyResources(this.productSearchFilter, "productSearchFilter");
            this.productSearchFilter.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSoftBorder;
            appearance8.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(223)))), ((int)(((byte)(247)))));
            this.productSearchFilter.ContentAreaAppearance = appearance8;
            this.productSearchFilter.Controls.Add(this.ultraExpandableGroupBoxPanel);
            this.productSearchFilter.Expanded = false;
            this.productSearchFilter.ExpandedSize = new System.Drawing.Size(311, 110);
            this.productSearchFilter.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.Expanded;
            appearance9.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(223)))), ((int)(((byte)(247)))));
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance9.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(223)))), ((int)(((byte)(247)))));
            this.productSearchFilter.HeaderAppearance = appearance9;
            this.productSearchFilter.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.productSearchFilter.Name = "productSearchFilter";
            this.productSearchFilter.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.XPExplorerBar;
            productSearchFilter.ExpandedStateChanged += new EventHandler(productSearchFilter_ExpandedStateChanged);

            /// 
            /// panel
            /// 
            ultraExpandableGroupBoxPanel.Controls.Add(this.searchFilterPanel);
            ultraExpandableGroupBoxPanel.Controls.Add(this.stockChangeLowCheckBox);
            resources.ApplyResources(ultraExpandableGroupBoxPanel, "ultraGroupBoxPriceRange");
            ultraExpandableGroupBoxPanel.Name = "ultraGroupBoxPriceRange";

            this.searchFilterPanel.Controls.Add(this.stockExsitCheckBox);
            this.searchFilterPanel.Controls.Add(this.stockExsitBetweenSearch);
            this.searchFilterPanel.Controls.Add(this.priceMin);
            this.searchFilterPanel.Controls.Add(this.priceMax);
            resources.ApplyResources(this.searchFilterPanel, "searchFilterPanel");
            this.searchFilterPanel.Name = "searchFilterPanel";
            /// 
            /// stockExsitCheckBox
            /// 
            resources.ApplyResources(this.stockExsitCheckBox, "stockExsitCheckBox");
            this.stockExsitCheckBox.Name = "stockExsitCheckBox";
            this.stockExsitCheckBox.UseVisualStyleBackColor = true;
            /// 
            /// stockExsitBetweenSearch
            /// 
            resources.ApplyResources(this.stockExsitBetweenSearch, "stockExsitBetweenSearch");
            this.stockExsitBetweenSearch.Name = "stockExsitBetweenSearch";
            this.stockExsitBetweenSearch.UseVisualStyleBackColor = true;
            /// 
            /// priceMin
            /// 
            this.priceMin.BackColor = System.Drawing.Color.Transparent;
            this.priceMin.DecimalPlaces = 2;
            resources.ApplyResources(this.priceMin, "priceMin");
            priceMin.MaxValue = 100000;
            this.priceMin.Name = "priceMin";
            this.priceMin.Value = 1;
            /// 
            /// priceMax
            /// 
            this.priceMax.BackColor = System.Drawing.Color.Transparent;
            this.priceMax.DecimalPlaces = 2;
            resources.ApplyResources(this.priceMax, "priceMax");
            priceMax.MaxValue = 1000000;
            this.priceMax.Name = "priceMax";
            this.priceMax.Value = 1;
            /// 
            /// stockChangeLowCheckBox
            /// 
            resources.ApplyResources(this.stockChangeLowCheckBox, "stockChangeLowCheckBox");
            this.stockChangeLowCheckBox.Checked = true;
            this.stockChangeLowCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.stockChangeLowCheckBox.Name = "stockChangeLowCheckBox";
            this.stockChangeLowCheckBox.UseVisualStyleBackColor = true;
            this.stockChangeLowCheckBox.CheckedChanged += new System.EventHandler(this.stockChangeLowCheckBox_CheckedChanged);
            /// 
            /// cboProductCategory
            /// 
            categoryButton.Key = "cboProductCategoryDropDown";
            this.cboProductCategory.ButtonsRight.Add(categoryButton);
            resources.ApplyResources(this.cboProductCategory, "cboProductCategory");
            this.cboProductCategory.Name = "cboProductCategory";
            this.cboProductCategory.KeyPress += new System.Windows.Forms.KeyPressEventHandler(cboProducer_KeyPress);
            this.cboProductCategory.BeforeEditorButtonDropDown += new Infragistics.Win.UltraWinEditors.BeforeEditorButtonDropDownEventHandler(cboProductCategory_BeforeEditorButtonDropDown);
            /// 
            /// productSearchTypeFilter
            /// 
            resources.ApplyResources(this.productSearchTypeFilter, "productSearchTypeFilter");
            this.productSearchTypeFilter.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSoftBorder;
            appearance10.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(223)))), ((int)(((byte)(247)))));
            this.productSearchTypeFilter.ContentAreaAppearance = appearance10;
            this.productSearchTypeFilter.Controls.Add(this.expandableboxPanel);
            this.productSearchTypeFilter.ExpandedSize = new System.Drawing.Size(309, 85);
            this.productSearchTypeFilter.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.Expanded;
            appearance11.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(223)))), ((int)(((byte)(247)))));
            appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance11.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(223)))), ((int)(((byte)(247)))));
            this.productSearchTypeFilter.HeaderAppearance = appearance11;
            this.productSearchTypeFilter.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.productSearchTypeFilter.Name = "productSearchTypeFilter";
            this.productSearchTypeFilter.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.XPExplorerBar;
            /// 
            /// expandableboxPanel
            /// 
            this.expandableboxPanel.Controls.Add(this.categoryTypeFilterRadio);
            this.expandableboxPanel.Controls.Add(this.textTypeFilterRadio);
            resources.ApplyResources(this.expandableboxPanel, "expandableboxPanel");
            this.expandableboxPanel.Name = "expandableboxPanel";
            /// 
            /// categoryTypeFilterRadio
            /// 
            appearance12.FontData.BoldAsString = resources.GetString("categoryTypeFilterRadio.Appearance.FontData.BoldAsString");
            this.categoryTypeFilterRadio.Appearance = appearance12;
            resources.ApplyResources(this.categoryTypeFilterRadio, "categoryTypeFilterRadio");
            this.categoryTypeFilterRadio.Name = "categoryTypeFilterRadio";
            /// 
            /// textTypeFilterRadio
            /// 
            appearance13.FontData.BoldAsString = resources.GetString("textTypeFilterRadio.Appearance.FontData.BoldAsString");
            appearance13.FontData.Name = resources.GetString("textTypeFilterRadio.Appearance.FontData.Name");
            this.textTypeFilterRadio.Appearance = appearance13;
            resources.ApplyResources(this.textTypeFilterRadio, "textTypeFilterRadio");
            this.textTypeFilterRadio.Name = "textTypeFilterRadio";
            /// 
            /// txtDescription
            /// 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            /// 
            /// lblDescription
            /// 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            /// 
            /// lblCategory_1
            /// 
            resources.ApplyResources(this.lblCategory_1, "lblCategory_1");
            this.lblCategory_1.Name = "lblCategory_1";
            /// 
            /// lblCategory_2
            ///             
            resources.ApplyResources(this.lblCategory_2, "lblCategory_2");
            this.lblCategory_2.Name = "lblCategory_2";
            /// 
            /// ultraGroupBoxStock
            /// 
            resources.ApplyResources(ultraExpandableGroupBoxPanel1, "ultraGroupBoxStock");
            ultraExpandableGroupBoxPanel1.Name = "ultraGroupBoxStock";
            /// 
            /// _panel
            /// 
            resources.ApplyResources(_panel, "_panel");
            _panel.Name = "_panel";

            /// 
            /// frmProductSearch
            /// 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.envelopeContainer);
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.Name = "";
            this.TopMost = true;
            this.SizeChanged += new EventHandler(ProductSearchForm_SizeChanged);
            this.Closed += new System.EventHandler(this.ProductSearchForm_Closed);
            Shown += new EventHandler(ProductSearchForm_Shown);
            this.KeyDown += new KeyEventHandler(this.ProductSearchForm_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.envelopeContainer)).EndInit();
            this.envelopeContainer.ResumeLayout(false);
            groupBox.ResumeLayout(false);
            groupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(cboProducer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(productSearchFilter)).EndInit();
            productSearchFilter.ResumeLayout(false);
            ultraExpandableGroupBoxPanel.ResumeLayout(false);
            ultraExpandableGroupBoxPanel.PerformLayout();
            this.searchFilterPanel.ResumeLayout(false);
            this.searchFilterPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(priceMin)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(priceMax)).EndInit();
            
            ((System.ComponentModel.ISupportInitialize)(cboProductCategory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(productSearchTypeFilter)).EndInit();
            productSearchTypeFilter.ResumeLayout(false);
            expandableboxPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(txtDescription)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
        /// <summary>
        /// Builds the search filter and raises the search event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TriggerProductSearch(object sender, EventArgs e) 
		{
			TreeCategoryItem item2 = this.producerButtonArray;
			if (producerButtonArray == null) 
			{
				return;
			}
            
			string text = txtDescription.Text;
			bool isStockFilter = false;
            // Choosing the history producers node turns the stock flag on; it is the only value
            // passed to the constructor that no later branch replaces.
            if (cboProducer.Tag != null && (ProducerCatalogType) cboProducer.Tag == ProducerCatalogType.HistoryProducer)
            {
                isStockFilter = true;
            }

            var filter = new ProducerCatalogFilterProduct(item2.Key, 
                text, CatalogFilterEnum.Category, isStockFilter);

			// Removes the two keyword prompt strings, so a prompt still showing in the box is not
			// searched as text.
			text = text.Replace( 
				CyGUI.Controls.CyCatalogResource.Default.SearchString_EnterKeywordMouseEnter, "").Replace(
				CyGUI.Controls.CyCatalogResource.Default.SearchString_EnterKeywordMouseLeave, "");

			// Between them the branches cover every case, so ID, SearchString and Type are always
			// set here. An empty key gives a Textphrase search, with text "bolt" giving
			// SearchString "bolt"; a key "K1" with no text gives a Category search with ID "K1"
			// and an empty SearchString.
			if (item2.Key.Length <= 0) 
			{
				if (text.Length <= 0) 
				{
					filter.ID = "";
                    filter.SearchString = "";
                    filter.Type = CatalogFilterEnum.Textphrase;
				} 
				else if (text.Length > 0)
				{
					filter.ID = "";
                    filter.SearchString = text;
                    filter.Type = CatalogFilterEnum.Textphrase;
				}
			}
			else if (item2.Key.Length > 0)
			{
				if (text.Length > 0)
				{
					filter.ID = item2.Key;
                    filter.SearchString = text ;
                    filter.Type = CatalogFilterEnum.Category;
				}
				else if (text.Length == 0)
				{
					filter.ID = item2.Key;
                    filter.SearchString = "";
                    filter.Type = CatalogFilterEnum.Category;
				}
			}
			// Nothing is raised when no handler is attached.
			if (ProducerCatalogSearchClicked != null)
			{
                var eventArgs = new ProducerCatalogSearchEventArgs(filter);
                ProducerCatalogSearchClicked(this, eventArgs);
			}
		}
 
        /// <summary>
        /// Suppresses typing into the drop down editors.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboProducer_KeyPress(object sender, KeyPressEventArgs e) 
		{
			// Setting the character to '\0' drops every typed key, so both drop-down editors can
			// change only through their trees; both editors use this handler.
			e.KeyChar = '\0';
		}

		private void ProductSearchForm_Shown(object sender, EventArgs e)
		{
            // With desktop composition on, the form is repainted when shown or resized.
            if (SystemConfig.IsDwmCompositionEnabled)
                this.Refresh();
		}
        private void ProductSearchForm_SizeChanged(object sender, EventArgs e)
        {   
            if (SystemConfig.IsDwmCompositionEnabled)
                this.Refresh();
        }

		private void cboProducer_MouseUp(object sender, MouseEventArgs e)
		{
            if (pressedDownMouse)
            {
				UltraTree catalogTreeView = sender as UltraTree;
				// Only root nodes may be chosen, that is the default or history group, so ticking
				// a single producer never replaces the editor text.
				if (catalogTreeView == null || catalogTreeView.SelectedNodes.Count == 0 || catalogTreeView.SelectedNodes[0].Parent != null) 
				{
					return;
				}
                cboProducer.Text = catalogTreeView.SelectedNodes[0].Text;
                cboProducer.Tag = catalogTreeView.SelectedNodes[0].Tag;
                cboProducer.CloseEditorButtonDropDowns();
            }
		}
		/// <summary>
		/// Runs after a producer box is ticked or cleared. It keeps producerCatalogFilter in step
		/// and saves it on each change.
		/// </summary>
		private void cboProducerNode_ShowCheckBoxes(object sender, NodeEventArgs e)
		{
            pressedDownMouse = false;
			if (e.TreeNode.Parent != null)
			{
				// Only children of the node whose Key equals the history caption are tracked, and
				// only when their Tag is producer info.
				if (e.TreeNode.Parent.Key == ResourceHelper.GetString("ProducerCatalog_HistoryProducers"))
				{
					if (e.TreeNode.Tag is CatalogTreeView.CatalogTreeNodeProducerInfo) 
					{
						if (e.TreeNode.CheckedState == System.Windows.Forms.CheckState.Checked
							&& !producerCatalogFilter.Contains(e.TreeNode.Tag)) 
						{
							producerCatalogFilter.Add(e.TreeNode.Tag);
						}
						else 
						{
                            producerCatalogFilter.Remove(e.TreeNode.Tag);
						}
						// The saved set is written after every tick change, with no separate save
						// step.
						AccessProvider.SaveToRoster(producerCatalogFilter);
					}
				}
			}
		}

        /// <summary>
        /// Takes the clicked category on mouse release and makes it the current category for the
        /// next search.
        /// </summary>
        private void categoryTreeNodeSelected(object sender,
            MouseEventArgs e)
        {
            if (pressedDownMouse)
            {
                var ctrl = sender as UltraTree;
                var ultraTextEditorButton = DropDownEditorButton.FromControl(ctrl);
                if (ctrl != null && ultraTextEditorButton != null)
                {
                    if (ctrl.SelectedNodes.Count > 0)
                    {
                        // Null Tags (the "nothing found" node) and producer info Tags are ignored,
                        // and these returns leave the drop-down open.
                        if (ctrl.SelectedNodes[0].Tag == null)
                            return;
                        if(ctrl.SelectedNodes[0].Tag is CyGUI.Controls.CatalogTreeView.CatalogTreeNodeProducerInfo)
                            return;
                        var item = (TreeCategoryItem)ctrl.SelectedNodes[0].Tag;
                        ultraTextEditorButton.Editor.Value = item.DisplayText;
                        ultraTextEditorButton.Editor.Tag = item;
                        producerButtonArray = item;
                    }
                    // Closes the drop-down even when no node is selected.
                    ultraTextEditorButton.CloseUp();
                }
            }
        }
        /// <summary>
        /// Before the category tree drops down, it is sized to the editor's width and collapsed, so
        /// it always opens showing only the root categories.
        /// </summary>
        private void cboProductCategory_BeforeEditorButtonDropDown(object sender,
					  BeforeEditorButtonDropDownEventArgs e)
		{
			if (((CancelableEditorButtonEventArgs)e).Button.Key == "cboProductCategoryDropDown") 
			{
                (e.Button as DropDownEditorButton).Control.Width = ((UltraTextEditor)sender).Width;
                var tree = (e.Button as DropDownEditorButton).Control as UltraTree;
                if (tree != null)
                {
                    tree.CollapseAll();
                }
			}
		}
        /// <summary>
        /// Shared by both trees. A left press on the expansion indicator, or outside a node's
        /// client area, leaves pressedDownMouse false, so expanding or collapsing a branch does not
        /// select it.
        /// </summary>
        private void quickSelectProducerNode(object sender,
            MouseEventArgs e)
        {
            pressedDownMouse = false;
            if (e.Button == MouseButtons.Left)
            {
                var ctrl = sender as UltraTree;
                if (ctrl != null)
                {
                    var uiElement = ctrl.UIElement.ElementFromPoint(new Point(e.X, e.Y));
                    if (uiElement != null && !(uiElement is ExpansionIndicatorUIElement))
                    {
                        if (uiElement.GetAncestor(typeof(NodeClientAreaUIElement)) != null)
                        {
                            pressedDownMouse = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Return acts like a mouse selection; the key is marked handled so it goes no further.
        /// Unlike the mouse path, any non-null Tag is cast to TreeCategoryItem.
        /// </summary>
        private void categoryTreeQuickSelected(object sender,
            KeyEventArgs e)
        {
            if (e.KeyData == Keys.Return)
            {
                var ctrl = sender as UltraTree;
                var ultraTextEditorButton = DropDownEditorButton.FromControl(ctrl);
                if (ctrl != null && ultraTextEditorButton != null)
                {
                    if (ctrl.SelectedNodes.Count > 0)
                    {
                        if (ctrl.SelectedNodes[0].Tag == null)
                            return;
                        var item = (TreeCategoryItem)ctrl.SelectedNodes[0].Tag;
                        ultraTextEditorButton.Editor.Value = item.DisplayText;
                        ultraTextEditorButton.Editor.Tag = item;
                        producerButtonArray = item;
                    }
                    ultraTextEditorButton.CloseUp();
                    e.Handled = true;
                }
            }
        }

        private void productSearchFilter_ExpandedStateChanged(object sender, EventArgs e)
        {
            if (productSearchFilter.Expanded)
            {
                // Switches between the two heights taken in the constructor, so the form grows and
                // shrinks with the filter box.
                this.Height = expandedHeight;
                return;
            }
            this.Height = collapsedHeight;
        }

        private void stockChangeLowCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // The box starts checked, so the stock and price controls start disabled and become
            // usable only when it is cleared.
            searchFilterPanel.Enabled = !stockChangeLowCheckBox.Checked;
        }

        /// <summary>
        /// Stored in the Tag of the two producer root nodes and copied to cboProducer.Tag when one
        /// is chosen.
        /// </summary>
        private enum ProducerCatalogType
        {
            DefaultProducer = 0,
            HistoryProducer = 1,
        }
    }
}
