/*
 * Provides a search window that turns the user's picks into an AddressDataFilter and raises
 * AddressSearchClicked with it. The constructor takes an existing filter and loads lookup data
 * through an AddressDataHandler. It then builds four check-box trees (business names, categories,
 * main categories, federal states), pre-checking nodes whose looked-up key is already in that
 * filter. Each tree is hosted in the drop-down button of its text editor, and closing a drop-down
 * rewrites that editor's text from the checked nodes. On the search button a fresh filter is built
 * by mapping each checked node's text back to a key, then adding the postal-code options and the
 * name. Expanding or collapsing the group box switches the form between two stored heights.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCatalog;
using Brivelin.CyGUI.Controls;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
using Brivelin.CyCatalog.Addresses;

namespace Brivelin.CyCatalog.Addresses
{
    /// <summary>
    /// This class is a search window that builds an address filter.
    /// </summary>
    public class AddressSearchForm : Form
    {
        #region AddressSearchingHandler

        /// <summary>
        /// Occurs when search buttom has been clicked.
        /// </summary>
        [Category("SearchAddressForm"),
         Description("Occurs when search buttom has been clicked.")]
        public event AddressCatalogSearchHandler AddressSearchClicked;

        #endregion

        #region Members

        /// <summary>
        /// Its drop-down is hung on businessTextEditor; its checked nodes become
        /// BusinessFilter.Names on search.
        /// </summary>
        private UltraTree businessUltraTree;
        private UltraTree categoriesUltraTree;
        private UltraTree mainCategoriesUltraTree;
        private UltraTree stateUltraTree;
        private ListView stateListView;

        /// <summary>
        /// Set by OnAnyMouseDown when the left button goes down inside a node's client area, and
        /// read by OnAnyMouseUp.
        /// </summary>
        private bool _mouseDown;
        /// <summary>
        /// Loaded once in the constructor; the business, categories and main-category trees all
        /// draw their node texts from these segments.
        /// </summary>
        private List<BusinessSegmentInfo> _businessSegmentInfoList;
        /// <summary>
        /// Supplies the lookup collections (Occupations, Categories, MainCategories, FederalStates)
        /// that translate between stored keys and the texts shown on tree nodes.
        /// </summary>
        private AddressDataHandler _dataHandler;
        /// <summary>
        /// Holds the filter passed to the constructor, which decides which nodes start checked;
        /// each search click replaces it with a newly built filter.
        /// </summary>
        private AddressDataFilter _dataFilter;

        /// <summary>
        /// The form height right after InitializeComponent, while the group box is still collapsed;
        /// OnExpandedStateChanging restores it when the box collapses.
        /// </summary>
        private int expandedHeight;
        /// <summary>
        /// The taller height used when the group box expands, e.g. form 300, ExpandedSize.Height
        /// 122, collapsed box height 20 gives 300 + 122 - 20 = 402.
        /// </summary>
        private int collapsedHeight;

        #endregion


        #region IContainer

        /// <summary>
        /// Released in Dispose when it is not null.
        /// </summary>
        private System.ComponentModel.IContainer _components;

        #endregion

        #region UltraGroupBox

        /// <summary>
        /// Outer box with a vertical blue gradient; its only child is _cyGB.
        /// </summary>
        private UltraGroupBox _ultraGB;

        #endregion

        #region CyGroupBox

        /// <summary>
        /// Rounded inner box that holds the editors, labels, search button and the expandable
        /// postal-code group box.
        /// </summary>
        private CyGroupBox _cyGB;
        private Button _searchButton;
        private Label _nameLabel2;
        private Label _nameLabel;

        #endregion

        #region UltraExpandableGroupBoxPanel

        private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private Panel _postalCodePanel3;

        #endregion

        #region CheckBox

        private CheckBox _minCheckBox3;

        #endregion

        #region NumericEditor

        private NumericEditor _maxPostalCodeNumericEditor3;

        #endregion

        #region CheckBox

        private CheckBox _maxCheckBox3;

        #endregion

        #region NumericEditor

        private NumericEditor _minPostalCodeNumericEditor3;

        #endregion

        #region CheckBox

        private CheckBox _allPostalCodeCheckBox3;

        #endregion

        #region UltraTextEditor

        /// <summary>
        /// Shows the checked business names; its right-hand drop-down button hosts
        /// businessUltraTree.
        /// </summary>
        private UltraTextEditor businessTextEditor;

        #endregion

        #region Label

        private Label label4;

        #endregion

        #region UltraTextEditor

        /// <summary>
        /// Shows the checked categories; its drop-down hosts categoriesUltraTree.
        /// </summary>
        private UltraTextEditor categoriesTextEditor;

        #endregion

        #region Label

        private Label _locationLabel;

        #endregion

        #region UltraTextEditor

        /// <summary>
        /// Shows the checked federal states; its drop-down hosts stateUltraTree.
        /// </summary>
        private UltraTextEditor stateUltraTextEditor;

        #endregion

        #region Label

        private Label label2;

        #endregion

        #region UltraTextEditor

        /// <summary>
        /// Shows the checked main categories; its drop-down hosts mainCategoriesUltraTree.
        /// </summary>
        private UltraTextEditor mainCatTextEditor;

        #endregion

        #region UltraExpandableGroupBoxPanel

        private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private Panel _postalCodePanel2;

        #endregion

        #region CheckBox

        private CheckBox _minCheckBox2;

        #endregion

        #region NumericEditor

        private NumericEditor _maxPostalCodeNumericEditor2;

        #endregion

        #region CheckBox

        private CheckBox _maxCheckBox2;

        #endregion

        #region NumericEditor

        private NumericEditor _minPostalCodeNumericEditor2;

        #endregion

        #region CheckBox

        private CheckBox _allPostalCodeCheckBox2;

        #endregion

        #region Label

        private Label _positionalLabel;

        #endregion

        #region TextBox

        /// <summary>
        /// Its text is copied unchanged into the filter's Name on search, including an empty
        /// string.
        /// </summary>
        private TextBox _nameTextBox;

        #endregion

        #region UltraExpandableGroupBox

        /// <summary>
        /// Starts collapsed; its ExpandedStateChanging event resizes the form, and its panel holds
        /// the postal-code controls.
        /// </summary>
        private UltraExpandableGroupBox _ultraExpandableGroupBox;

        #endregion

        #region UltraExpandableGroupBoxPanel

        private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private Panel _postalCodePanel;

        #endregion

        #region CheckBox region

        /// <summary>
        /// When checked, and the all-codes box is not, the min editor's value becomes
        /// PostalCodeMin.
        /// </summary>
        private CheckBox _minCheckBox;

        #endregion

        #region NumericEditor region

        /// <summary>
        /// Capped at 99999 and starting at 99999; read only when _maxCheckBox is checked.
        /// </summary>
        private NumericEditor _maxPostalCodeNumericEditor;

        #endregion

        #region CheckBox region

        private CheckBox _maxCheckBox;

        #endregion

        #region NumericEditor region

        /// <summary>
        /// Capped at 99999; read only when _minCheckBox is checked.
        /// </summary>
        private NumericEditor _minPostalCodeNumericEditor;

        #endregion

        #region CheckBox region

        /// <summary>
        /// When checked, the four range controls are disabled and the search uses
        /// PostalCodeSearchOption.All, ignoring both bounds.
        /// </summary>
        private CheckBox _allPostalCodeCheckBox;
        #endregion
        #region Ctor

        /// <summary>
        /// Initialize a new instance of the <see cref="Brivelin.CyCatalog.Addresses.AddressSearchForm"/> class.
        /// </summary>
        /// <param name="filter"></param>
        public AddressSearchForm(AddressDataFilter filter)
        {
            // Must run first, because the heights and editor widths read below come from the
            // controls it creates.
            InitializeComponent();

            this.expandedHeight = this.Height;
            // Adds the growth of the group box to the form height; the box's current height here
            // is its collapsed height, since the designer sets Expanded to false.
            this.collapsedHeight = this.expandedHeight + _ultraExpandableGroupBox.ExpandedSize.Height -
                                   _ultraExpandableGroupBox.Height;
            this._dataFilter = filter;
            // The handler and segment list must exist before the Initialize*Tree calls, which
            // iterate them and use the handler's lookups.
            _dataHandler = new AddressDataHandler();
            _businessSegmentInfoList = _dataHandler.GetBusinessSegments();

            businessUltraTree = new UltraTree();
            businessUltraTree.Width = businessTextEditor.Width;
            this.InitializeCategoriesUltraTree();
            this.InitializeMainCategorieUltraTree();
            this.InitializeBusinessUltraTree();
            this.InitializeStateUltraTree();

            stateListView = new ListView();
            stateListView.Width = categoriesTextEditor.Width;
        }

        #endregion


        /// <summary>
        /// Fills the state tree from GetFederalStates() and pre-checks each node whose key, found
        /// through the FederalStates lookup, is in the incoming filter's FederaleStates. It then
        /// attaches the tree to the state editor's drop-down and sets the editor's initial text.
        /// </summary>
        private void InitializeStateUltraTree()
        {
            this.stateUltraTree = new UltraTree();
            this.stateUltraTree.MouseDown += this.OnAnyMouseDown;
            this.stateUltraTree.MouseUp += this.OnAnyMouseUp;
            foreach (object state in this._dataHandler.GetFederalStates().Values)
            {
                UltraTreeNode node = new UltraTreeNode(state.ToString());
                node.Override.NodeStyle = NodeStyle.CheckBox;

                // Maps the display text back to its key by finding the value's index and reading
                // the key at that index; the node starts checked only if that key is already in
                // the filter.
                if (this._dataFilter.FederaleStates.Contains(this._dataHandler.FederalStates.GetKey(this._dataHandler.FederalStates.IndexOfValue(node.Text))))
                {
                    node.CheckedState = CheckState.Checked;
                }

                if (!this.stateUltraTree.Nodes.Exists(node.Key))
                {
                    this.stateUltraTree.Nodes.Add(node);
                }
            }

            // The as-cast yields null when no button has this key or it is of another type; the
            // tree is then not attached, but the editor text is still set below.
            DropDownEditorButton dropDownEditorButton =
                this.stateUltraTextEditor.ButtonsRight[AddressSearchValues.FederalStateSearchTree] as
                DropDownEditorButton;
            if (dropDownEditorButton != null)
            {
                dropDownEditorButton.Control = this.stateUltraTree;
                dropDownEditorButton.Control.Width = this.stateUltraTextEditor.Width;
                // Storing the editor in Tag lets OnAfterCloseUp find which editor to update from
                // the button alone.
                dropDownEditorButton.Tag = this.stateUltraTextEditor;
                dropDownEditorButton.AfterCloseUp += this.OnAfterCloseUp;
                // Gives 16 pixels per node, e.g. 16 states make a 256-pixel drop-down.
                dropDownEditorButton.Control.Height = 16 * this.stateUltraTree.Nodes.Count;
            }

            // The starting text reflects the pre-checked nodes, or the fallback resource string
            // when none are checked.
            this.stateUltraTextEditor.Text = this.CheckStringBuilder(this.stateUltraTree);
        }

        /// <summary>
        /// Flattens Names across all segments into one flat list of check-box nodes; unlike the
        /// state tree there is no existence check, so a name in two segments yields two nodes.
        /// </summary>
        private void InitializeBusinessUltraTree()
        {
            this.businessUltraTree = new UltraTree();
            this.businessUltraTree.MouseDown += this.OnAnyMouseDown;
            this.businessUltraTree.MouseUp += this.OnAnyMouseUp;
            foreach (BusinessSegmentInfo segmentInfo in this._businessSegmentInfoList)
            {
                foreach (string name in segmentInfo.Names)
                {
                    UltraTreeNode node = new UltraTreeNode(name);
                    node.Override.NodeStyle = NodeStyle.CheckBox;

                    // Reverse lookup through Occupations: the node starts checked only when its
                    // key is in BusinessFilter.Names.
                    if (this._dataFilter.BusinessFilter.Names.Contains(this._dataHandler.Occupations.GetKey(this._dataHandler.Occupations.IndexOfValue(node.Text))))
                    {
                        node.CheckedState = CheckState.Checked;
                    }
                    this.businessUltraTree.Nodes.Add(node);
                }
            }
            DropDownEditorButton dropDownEditorButton =
                this.businessTextEditor.ButtonsRight[AddressSearchValues.BusinessSearchTree] as DropDownEditorButton;
            if (dropDownEditorButton != null)
            {
                dropDownEditorButton.Control = this.businessUltraTree;
                dropDownEditorButton.Control.Width = this.businessTextEditor.Width;
                dropDownEditorButton.Control.Height = 16 * this.businessUltraTree.Nodes.Count;
                dropDownEditorButton.Tag = this.businessTextEditor;
                dropDownEditorButton.AfterCloseUp += this.OnAfterCloseUp;
            }
            this.businessTextEditor.Text = this.CheckStringBuilder(this.businessUltraTree);
        }

        /// <summary>
        /// Flattens Categories across all segments into check-box nodes, pre-checking those whose
        /// key, found through the Categories lookup, is in BusinessFilter.Categories.
        /// </summary>
        private void InitializeCategoriesUltraTree()
        {
            this.categoriesUltraTree = new UltraTree();
            this.categoriesUltraTree.MouseDown += this.OnAnyMouseDown;
            this.categoriesUltraTree.MouseUp += this.OnAnyMouseUp;
            foreach (BusinessSegmentInfo segmentInfo in this._businessSegmentInfoList)
            {
                foreach (string text in segmentInfo.Categories)
                {
                    UltraTreeNode node = new UltraTreeNode(text);
                    node.Override.NodeStyle = NodeStyle.CheckBox;

                    if (this._dataFilter.BusinessFilter.Categories.Contains(this._dataHandler.Categories.GetKey(this._dataHandler.Categories.IndexOfValue(node.Text))))
                    {
                        node.CheckedState = CheckState.Checked;
                    }
                    this.categoriesUltraTree.Nodes.Add(node);
                }
            }
            DropDownEditorButton dropDownEditorButton =
                this.categoriesTextEditor.ButtonsRight[AddressSearchValues.CategoriesSearchTree] as
                DropDownEditorButton;
            if (dropDownEditorButton != null)
            {
                dropDownEditorButton.Control = this.categoriesUltraTree;
                dropDownEditorButton.Control.Width = this.categoriesTextEditor.Width;
                dropDownEditorButton.AfterCloseUp += this.OnAfterCloseUp;
                dropDownEditorButton.Tag = this.categoriesTextEditor;
                dropDownEditorButton.Control.Height = 16 * this.categoriesUltraTree.Nodes.Count;
            }
            this.categoriesTextEditor.Text = this.CheckStringBuilder(this.categoriesUltraTree);
        }

        /// <summary>
        /// Flattens MainCategories across all segments, pre-checking nodes whose key is in
        /// BusinessFilter.MainCategories.
        /// </summary>
        private void InitializeMainCategorieUltraTree()
        {
            this.mainCategoriesUltraTree = new UltraTree();
            this.mainCategoriesUltraTree.MouseDown += this.OnAnyMouseDown;
            this.mainCategoriesUltraTree.MouseUp += this.OnAnyMouseUp;
            foreach (BusinessSegmentInfo segmentInfo in this._businessSegmentInfoList)
            {
                foreach (string mainCategory in segmentInfo.MainCategories)
                {
                    UltraTreeNode node = new UltraTreeNode(mainCategory);
                    node.Override.NodeStyle = NodeStyle.CheckBox;

                    if (this._dataFilter.BusinessFilter.MainCategories.Contains(this._dataHandler.MainCategories.GetKey(this._dataHandler.MainCategories.IndexOfValue(node.Text))))
                    {
                        node.CheckedState = CheckState.Checked;
                    }
                    this.mainCategoriesUltraTree.Nodes.Add(node);
                }
            }
            // Uses the same key as the categories editor; this works because each editor has its
            // own ButtonsRight collection, and InitializeComponent adds a button with that key to
            // this editor.
            DropDownEditorButton dropDownEditorButton =
                this.mainCatTextEditor.ButtonsRight[AddressSearchValues.CategoriesSearchTree] as
                DropDownEditorButton;
            if (dropDownEditorButton != null)
            {
                dropDownEditorButton.Control = this.mainCategoriesUltraTree;
                dropDownEditorButton.Control.Width = this.mainCatTextEditor.Width;
                dropDownEditorButton.AfterCloseUp += this.OnAfterCloseUp;
                dropDownEditorButton.Tag = this.mainCatTextEditor;
                dropDownEditorButton.Control.Height = 16 * this.mainCategoriesUltraTree.Nodes.Count;
            }
            this.mainCatTextEditor.Text = this.CheckStringBuilder(this.mainCategoriesUltraTree);
        }

        /// <summary>
        /// Builds an editor's display text from the checked nodes at the top level of the tree;
        /// child nodes are not visited.
        /// </summary>
        private string CheckStringBuilder(UltraTree tree)
        {
            string s = string.Empty;

            for (int i = 0; i < tree.Nodes.Count; i++)
            {
                UltraTreeNode node = tree.Nodes[i];
                if (node.CheckedState == CheckState.Checked)
                {
                    s += node.Text + AddressSearchValues.TreeSeperator;
                }
            }

            if (!string.IsNullOrEmpty(s))
            {
                // Strips the trailing separator, which holds only when TreeSeperator is two
                // characters; e.g. checked A and C with ", " give "A, C, " and then "A, C".
                s = s.Remove(s.Length - 2, 2);
            }
            else
            {
                // With nothing checked, the editor shows this resource string instead of staying
                // blank.
                s = ResourceHelper.GetString("StationaryCategory");
            }
            return s;
        }

        #region Events

        /// <summary>
        /// Shows the checked nodes of the dropped down tree in its text editor after close up.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnAfterCloseUp(object sender, EditorButtonEventArgs e)
        {
            // Each cast guards the next step; if the sender, its Tag or its Control has an
            // unexpected type, the editor text is left as it was.
            DropDownEditorButton button = sender as DropDownEditorButton;
            if (button != null)
            {
                UltraTextEditor editor = button.Tag as UltraTextEditor;
                if (editor != null)
                {
                    UltraTree tree = button.Control as UltraTree;
                    if (tree != null)
                    {
                        editor.Text = this.CheckStringBuilder(tree);
                    }
                }
            }
        }

        /// <summary>
        /// Remembers whether the left mouse button went down on the client area of a node.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnAnyMouseDown(object sender, MouseEventArgs e)
        {
            // Cleared first so a flag left from an earlier press does not carry over to this one.
            this._mouseDown = false;

            if (e.Button == MouseButtons.Left)
            {
                UltraTree tree = sender as UltraTree;
                if (tree != null)
                {
                    // Hit-tests the press point to find the UI element under the cursor.
                    Infragistics.Win.UIElement element = tree.UIElement.ElementFromPoint(new Point(e.X, e.Y));
                    // Presses on a node's expand/collapse indicator are excluded, so only presses
                    // on the node itself set the flag.
                    if (element != null && !(element is ExpansionIndicatorUIElement))
                    {
                        if (element.GetAncestor(typeof (NodeClientAreaUIElement)) != null)
                        {
                            this._mouseDown = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Acts only when the preceding mouse-down was flagged by OnAnyMouseDown.
        /// </summary>
        private void OnAnyMouseUp(object sender, MouseEventArgs e)
        {
            if (this._mouseDown)
            {
                UltraTree tree = sender as UltraTree;
                DropDownEditorButton button = DropDownEditorButton.FromControl(tree);
            }
        }

        /// <summary>
        /// Fire event with the set button and tree view filters.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnButtonClick(object sender, EventArgs e)
        {
            // Starts from an empty filter, so values from the constructor's filter that are no
            // longer checked do not carry over.
            this._dataFilter = new AddressDataFilter();
            // Each tree is walked at the top level, and every checked node's text is mapped back
            // to its key with the same lookup used when the tree was built.
            foreach (UltraTreeNode node in this.businessUltraTree.Nodes)
            {
                if (node.CheckedState == CheckState.Checked)
                {
                    string s = this._dataHandler.Occupations.GetKey(this._dataHandler.Occupations.IndexOfValue(node.Text));
                    this._dataFilter.BusinessFilter.Names.Add(s);
                }
            }
            foreach (UltraTreeNode node in this.categoriesUltraTree.Nodes)
            {
                if (node.CheckedState == CheckState.Checked)
                {
                    string s = this._dataHandler.Categories.GetKey(this._dataHandler.Categories.IndexOfValue(node.Text));
                    this._dataFilter.BusinessFilter.Categories.Add(s);
                }
            }
            foreach (UltraTreeNode node in this.mainCategoriesUltraTree.Nodes)
            {
                if (node.CheckedState == CheckState.Checked)
                {
                    string s =
                        this._dataHandler.MainCategories.GetKey(
                            this._dataHandler.MainCategories.IndexOfValue(node.Text));
                    this._dataFilter.BusinessFilter.MainCategories.Add(s);
                }
            }
            foreach (UltraTreeNode node in this.stateUltraTree.Nodes)
            {
                if (node.CheckedState == CheckState.Checked)
                {
                    string s = this._dataHandler.FederalStates.GetKey(this._dataHandler.FederalStates.IndexOfValue(node.Text));
                    this._dataFilter.FederaleStates.Add(s);
                }
            }
            // With all codes chosen, the range editors are ignored; otherwise each bound is set
            // only when its check box is checked, so both unchecked gives a range search with no
            // bound set here.
            if (this._allPostalCodeCheckBox.Checked)
            {
                this._dataFilter.PostalCodeSearchOptions = PostalCodeSearchOption.All;
            }
            else
            {
                this._dataFilter.PostalCodeSearchOptions = PostalCodeSearchOption.LowerUpperLimit;
                if (this._maxCheckBox.Checked)
                    this._dataFilter.PostalCodeMax = this._maxPostalCodeNumericEditor.Value.ToString();
                if (this._minCheckBox.Checked)
                    this._dataFilter.PostalCodeMin = this._minPostalCodeNumericEditor.Value.ToString();
            }

            this._dataFilter.Name = this._nameTextBox.Text;

            AddressCatalogSearchEventArgs e2 = new AddressCatalogSearchEventArgs(this._dataFilter);

            // Raised only when there is a subscriber; handlers receive the newly built filter
            // inside the event args.
            if (this.AddressSearchClicked != null)
                this.AddressSearchClicked(this, e2);
        }

        /// <summary>
        /// Change the form size according to the group box.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnExpandedStateChanging(object sender, CancelEventArgs e)
        {
            // Runs before the state flips, so Expanded still reports the old state: a collapsed
            // box is about to expand and gets the taller height, and an expanded box is about to
            // collapse and gets the initial height.
            if (!this._ultraExpandableGroupBox.Expanded)
            {
                this.Height = this.collapsedHeight;
            }
            else
            {
                this.Height = this.expandedHeight;
            }
        }

        private void OnAllPostalCodeCheckedChanged(object sender, EventArgs e)
        {
            // All four range controls are enabled exactly when the all-codes box is unchecked.
            this._minCheckBox.Enabled = !this._allPostalCodeCheckBox.Checked;
            this._maxCheckBox.Enabled = !this._allPostalCodeCheckBox.Checked;
            this._minPostalCodeNumericEditor.Enabled = !this._allPostalCodeCheckBox.Checked;
            this._maxPostalCodeNumericEditor.Enabled = !this._allPostalCodeCheckBox.Checked;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_components != null)
                    _components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region InitializeComponent

        /// <summary>
        /// Builds the control hierarchy: _ultraGB contains _cyGB, which contains the labels, text
        /// editors, search button and the expandable group box whose panel holds the postal-code
        /// controls. Each Ultra text editor receives a drop-down button keyed with an
        /// AddressSearchValues constant, which the Initialize*Tree methods look up by that key.
        /// Sizes, positions and texts come from the form's resources, and the postal-code editors
        /// get a 99999 cap.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(AddressSearchForm));
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            DropDownEditorButton stateDropDownButton = new DropDownEditorButton(AddressSearchValues.FederalStateSearchTree);
            DropDownEditorButton mainCategoriesDropDownButton = new DropDownEditorButton(AddressSearchValues.CategoriesSearchTree);
            DropDownEditorButton categoriesDropDownButton = new DropDownEditorButton(AddressSearchValues.CategoriesSearchTree);
            DropDownEditorButton businessDropDownButton = new DropDownEditorButton(AddressSearchValues.BusinessSearchTree);
            this._ultraGB = new UltraGroupBox();
            this._cyGB = new CyGroupBox();
            this._ultraExpandableGroupBox = new UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel1 = new UltraExpandableGroupBoxPanel();
            this._postalCodePanel = new Panel();
            this._minCheckBox = new CheckBox();
            this._maxPostalCodeNumericEditor = new NumericEditor();
            this._maxCheckBox = new CheckBox();
            this._minPostalCodeNumericEditor = new NumericEditor();
            this._allPostalCodeCheckBox = new CheckBox();
            this._positionalLabel = new Label();
            this._nameTextBox = new TextBox();
            this._locationLabel = new Label();
            this.stateUltraTextEditor = new UltraTextEditor();
            this._searchButton = new Button();
            this.label2 = new Label();
            this.mainCatTextEditor = new UltraTextEditor();
            this.label4 = new Label();
            this.categoriesTextEditor = new UltraTextEditor();
            this.businessTextEditor = new UltraTextEditor();
            this._nameLabel2 = new Label();
            this._nameLabel = new Label();
            this.ultraExpandableGroupBoxPanel3 = new UltraExpandableGroupBoxPanel();
            this._postalCodePanel3 = new Panel();
            this._minCheckBox3 = new CheckBox();
            this._maxPostalCodeNumericEditor3 = new NumericEditor();
            this._maxCheckBox3 = new CheckBox();
            this._minPostalCodeNumericEditor3 = new NumericEditor();
            this._allPostalCodeCheckBox3 = new CheckBox();
            this.ultraExpandableGroupBoxPanel2 = new UltraExpandableGroupBoxPanel();
            this._postalCodePanel2 = new Panel();
            this._minCheckBox2 = new CheckBox();
            this._maxPostalCodeNumericEditor2 = new NumericEditor();
            this._maxCheckBox2 = new CheckBox();
            this._minPostalCodeNumericEditor2 = new NumericEditor();
            this._allPostalCodeCheckBox2 = new CheckBox();
            ((ISupportInitialize)(this._ultraGB)).BeginInit();
            this._ultraGB.SuspendLayout();
            this._cyGB.SuspendLayout();
            ((ISupportInitialize)(this._ultraExpandableGroupBox)).BeginInit();
            this._ultraExpandableGroupBox.SuspendLayout();
            this.ultraExpandableGroupBoxPanel1.SuspendLayout();
            this._postalCodePanel.SuspendLayout();
            ((ISupportInitialize)(this._maxPostalCodeNumericEditor)).BeginInit();
            ((ISupportInitialize)(this._minPostalCodeNumericEditor)).BeginInit();
            ((ISupportInitialize)(this.stateUltraTextEditor)).BeginInit();
            ((ISupportInitialize)(this.mainCatTextEditor)).BeginInit();
            ((ISupportInitialize)(this.categoriesTextEditor)).BeginInit();
            ((ISupportInitialize)(this.businessTextEditor)).BeginInit();
            this.ultraExpandableGroupBoxPanel3.SuspendLayout();
            this._postalCodePanel3.SuspendLayout();
            ((ISupportInitialize)(this._maxPostalCodeNumericEditor3)).BeginInit();
            ((ISupportInitialize)(this._minPostalCodeNumericEditor3)).BeginInit();
            this.ultraExpandableGroupBoxPanel2.SuspendLayout();
            this._postalCodePanel2.SuspendLayout();
            ((ISupportInitialize)(this._maxPostalCodeNumericEditor2)).BeginInit();
            ((ISupportInitialize)(this._minPostalCodeNumericEditor2)).BeginInit();
            this.SuspendLayout();
            // 
            // _ultraGB
            // 
            appearance1.BackColor = Color.FromArgb(139, 169, 229);
            appearance1.BackColor2 = Color.FromArgb(100, 135, 220);
            appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            this._ultraGB.Appearance = appearance1;
            this._ultraGB.BorderStyle = GroupBoxBorderStyle.RectangularSolid;
            this._ultraGB.Controls.Add(this._cyGB);
            resources.ApplyResources(this._ultraGB, "_ultraGB");
            this._ultraGB.Name = "_ultraGB";
            // 
            // _cyGB
            // 
            resources.ApplyResources(this._cyGB, "_cyGB");
            this._cyGB.BackgroundColor = Color.FromArgb(214, 223, 247);
            this._cyGB.BorderColor = Color.White;
            this._cyGB.BorderWidth = 1F;
            this._cyGB.Controls.Add(this._ultraExpandableGroupBox);
            this._cyGB.Controls.Add(this._positionalLabel);
            this._cyGB.Controls.Add(this._nameTextBox);
            this._cyGB.Controls.Add(this._locationLabel);
            this._cyGB.Controls.Add(this.stateUltraTextEditor);
            this._cyGB.Controls.Add(this._searchButton);
            this._cyGB.Controls.Add(this.label2);
            this._cyGB.Controls.Add(this.mainCatTextEditor);
            this._cyGB.Controls.Add(this.label4);
            this._cyGB.Controls.Add(this.categoriesTextEditor);
            this._cyGB.Controls.Add(this.businessTextEditor);
            this._cyGB.Controls.Add(this._nameLabel2);
            this._cyGB.Controls.Add(this._nameLabel);
            this._cyGB.CornerRadius = 6;
            this._cyGB.GroupTitle = "";
            this._cyGB.Name = "_cyGB";
            // 
            // _ultraExpandableGroupBox
            // 
            resources.ApplyResources(this._ultraExpandableGroupBox, "_ultraExpandableGroupBox");
            this._ultraExpandableGroupBox.BorderStyle = GroupBoxBorderStyle.RectangularSolid;
            appearance2.BackColor = Color.FromArgb(214, 223, 247);
            this._ultraExpandableGroupBox.ContentAreaAppearance = appearance2;
            this._ultraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this._ultraExpandableGroupBox.Expanded = false;
            this._ultraExpandableGroupBox.ExpandedSize = new Size(345, 122);
            this._ultraExpandableGroupBox.ExpansionIndicator = GroupBoxExpansionIndicator.Near;
            appearance3.BackColor = Color.FromArgb(214, 223, 247);
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.None;
            appearance3.BorderColor = Color.FromArgb(214, 223, 247);
            this._ultraExpandableGroupBox.HeaderAppearance = appearance3;
            this._ultraExpandableGroupBox.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this._ultraExpandableGroupBox.Name = "_ultraExpandableGroupBox";
            this._ultraExpandableGroupBox.ViewStyle = GroupBoxViewStyle.XP;
            this._ultraExpandableGroupBox.ExpandedStateChanging += this.OnExpandedStateChanging;
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this._postalCodePanel);
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this._allPostalCodeCheckBox);
            resources.ApplyResources(this.ultraExpandableGroupBoxPanel1, "ultraExpandableGroupBoxPanel1");
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            // 
            // _postalCodePanel
            // 
            resources.ApplyResources(this._postalCodePanel, "_postalCodePanel");
            this._postalCodePanel.Controls.Add(this._minCheckBox);
            this._postalCodePanel.Controls.Add(this._maxPostalCodeNumericEditor);
            this._postalCodePanel.Controls.Add(this._maxCheckBox);
            this._postalCodePanel.Controls.Add(this._minPostalCodeNumericEditor);
            this._postalCodePanel.Name = "_postalCodePanel";
            // 
            // _minCheckBox
            // 
            resources.ApplyResources(this._minCheckBox, "_minCheckBox");
            this._minCheckBox.Name = "_minCheckBox";
            this._minCheckBox.UseVisualStyleBackColor = true;
            // 
            // _maxPostalCodeNumericEditor
            // 
            this._maxPostalCodeNumericEditor.BackColor = Color.Transparent;
            resources.ApplyResources(this._maxPostalCodeNumericEditor, "_maxPostalCodeNumericEditor");
            this._maxPostalCodeNumericEditor.MaxValue = 99999D;
            this._maxPostalCodeNumericEditor.Name = "_maxPostalCodeNumericEditor";
            this._maxPostalCodeNumericEditor.Value = 99999D;
            // 
            // _maxCheckBox
            // 
            resources.ApplyResources(this._maxCheckBox, "_maxCheckBox");
            this._maxCheckBox.Name = "_maxCheckBox";
            this._maxCheckBox.UseVisualStyleBackColor = true;
            // 
            // _minPostalCodeNumericEditor
            // 
            this._minPostalCodeNumericEditor.BackColor = Color.Transparent;
            resources.ApplyResources(this._minPostalCodeNumericEditor, "_minPostalCodeNumericEditor");
            this._minPostalCodeNumericEditor.MaxValue = 99999D;
            this._minPostalCodeNumericEditor.Name = "_minPostalCodeNumericEditor";
            // 
            // _allPostalCodeCheckBox
            // 
            resources.ApplyResources(this._allPostalCodeCheckBox, "_allPostalCodeCheckBox");
            this._allPostalCodeCheckBox.Name = "_allPostalCodeCheckBox";
            this._allPostalCodeCheckBox.UseVisualStyleBackColor = true;
            this._allPostalCodeCheckBox.CheckedChanged += this.OnAllPostalCodeCheckedChanged;
            // 
            // _positionalLabel
            // 
            resources.ApplyResources(this._positionalLabel, "_positionalLabel");
            this._positionalLabel.Name = "_positionalLabel";
            // 
            // _nameTextBox
            // 
            resources.ApplyResources(this._nameTextBox, "_nameTextBox");
            this._nameTextBox.Name = "_nameTextBox";
            // 
            // _locationLabel
            // 
            resources.ApplyResources(this._locationLabel, "_locationLabel");
            this._locationLabel.Name = "_locationLabel";
            // 
            // stateUltraTextEditor
            // 
            stateDropDownButton.Key = AddressSearchValues.FederalStateSearchTree;
            this.stateUltraTextEditor.ButtonsRight.Add(stateDropDownButton);
            resources.ApplyResources(this.stateUltraTextEditor, "stateUltraTextEditor");
            this.stateUltraTextEditor.Name = "stateUltraTextEditor";
            this.stateUltraTextEditor.ShowOverflowIndicator = true;
            // 
            // _searchButton
            // 
            resources.ApplyResources(this._searchButton, "_searchButton");
            this._searchButton.Name = "_searchButton";
            this._searchButton.UseVisualStyleBackColor = true;
            this._searchButton.Click += this.OnButtonClick;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // mainCatTextEditor
            // 
            mainCategoriesDropDownButton.Key = AddressSearchValues.CategoriesSearchTree;
            this.mainCatTextEditor.ButtonsRight.Add(mainCategoriesDropDownButton);
            resources.ApplyResources(this.mainCatTextEditor, "mainCatTextEditor");
            this.mainCatTextEditor.Name = "mainCatTextEditor";
            this.mainCatTextEditor.ShowOverflowIndicator = true;
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // categoriesTextEditor
            // 
            categoriesDropDownButton.Key = AddressSearchValues.CategoriesSearchTree;
            this.categoriesTextEditor.ButtonsRight.Add(categoriesDropDownButton);
            resources.ApplyResources(this.categoriesTextEditor, "categoriesTextEditor");
            this.categoriesTextEditor.Name = "categoriesTextEditor";
            this.categoriesTextEditor.ShowOverflowIndicator = true;
            // 
            // businessTextEditor
            // 
            businessDropDownButton.Key = AddressSearchValues.BusinessSearchTree;
            this.businessTextEditor.ButtonsRight.Add(businessDropDownButton);
            resources.ApplyResources(this.businessTextEditor, "businessTextEditor");
            this.businessTextEditor.Name = "businessTextEditor";
            this.businessTextEditor.ShowOverflowIndicator = true;
            // 
            // _nameLabel2
            // 
            resources.ApplyResources(this._nameLabel2, "_nameLabel2");
            this._nameLabel2.Name = "_nameLabel2";
            // 
            // _nameLabel
            // 
            resources.ApplyResources(this._nameLabel, "_nameLabel");
            this._nameLabel.Name = "_nameLabel";
            // 
            // ultraExpandableGroupBoxPanel3
            // 
            this.ultraExpandableGroupBoxPanel3.Controls.Add(this._postalCodePanel3);
            this.ultraExpandableGroupBoxPanel3.Controls.Add(this._allPostalCodeCheckBox3);
            resources.ApplyResources(this.ultraExpandableGroupBoxPanel3, "ultraExpandableGroupBoxPanel3");
            this.ultraExpandableGroupBoxPanel3.Name = "ultraExpandableGroupBoxPanel3";
            // 
            // _postalCodePanel3
            // 
            this._postalCodePanel3.Controls.Add(this._minCheckBox3);
            this._postalCodePanel3.Controls.Add(this._maxPostalCodeNumericEditor3);
            this._postalCodePanel3.Controls.Add(this._maxCheckBox3);
            this._postalCodePanel3.Controls.Add(this._minPostalCodeNumericEditor3);
            resources.ApplyResources(this._postalCodePanel3, "_postalCodePanel3");
            this._postalCodePanel3.Name = "_postalCodePanel3";
            // 
            // _minCheckBox3
            // 
            resources.ApplyResources(this._minCheckBox3, "_minCheckBox3");
            this._minCheckBox3.Name = "_minCheckBox3";
            this._minCheckBox3.UseVisualStyleBackColor = true;
            // 
            // _maxPostalCodeNumericEditor3
            // 
            this._maxPostalCodeNumericEditor3.BackColor = Color.Transparent;
            resources.ApplyResources(this._maxPostalCodeNumericEditor3, "_maxPostalCodeNumericEditor3");
            this._maxPostalCodeNumericEditor3.MaxValue = 99999D;
            this._maxPostalCodeNumericEditor3.Name = "_maxPostalCodeNumericEditor3";
            this._maxPostalCodeNumericEditor3.Value = 99999D;
            // 
            // _maxCheckBox3
            // 
            resources.ApplyResources(this._maxCheckBox3, "_maxCheckBox3");
            this._maxCheckBox3.Name = "_maxCheckBox3";
            this._maxCheckBox3.UseVisualStyleBackColor = true;
            // 
            // _minPostalCodeNumericEditor3
            // 
            this._minPostalCodeNumericEditor3.BackColor = Color.Transparent;
            resources.ApplyResources(this._minPostalCodeNumericEditor3, "_minPostalCodeNumericEditor3");
            this._minPostalCodeNumericEditor3.MaxValue = 99999D;
            this._minPostalCodeNumericEditor3.Name = "_minPostalCodeNumericEditor3";
            this._minPostalCodeNumericEditor3.Value = 1D;
            // 
            // _allPostalCodeCheckBox3
            // 
            resources.ApplyResources(this._allPostalCodeCheckBox3, "_allPostalCodeCheckBox3");
            this._allPostalCodeCheckBox3.Name = "_allPostalCodeCheckBox3";
            this._allPostalCodeCheckBox3.UseVisualStyleBackColor = true;
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this._postalCodePanel2);
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this._allPostalCodeCheckBox2);
            resources.ApplyResources(this.ultraExpandableGroupBoxPanel2, "ultraExpandableGroupBoxPanel2");
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            // 
            // _postalCodePanel2
            // 
            this._postalCodePanel2.Controls.Add(this._minCheckBox2);
            this._postalCodePanel2.Controls.Add(this._maxPostalCodeNumericEditor2);
            this._postalCodePanel2.Controls.Add(this._maxCheckBox2);
            this._postalCodePanel2.Controls.Add(this._minPostalCodeNumericEditor2);
            resources.ApplyResources(this._postalCodePanel2, "_postalCodePanel2");
            this._postalCodePanel2.Name = "_postalCodePanel2";
            // 
            // _minCheckBox2
            // 
            resources.ApplyResources(this._minCheckBox2, "_minCheckBox2");
            this._minCheckBox2.Name = "_minCheckBox2";
            this._minCheckBox2.UseVisualStyleBackColor = true;
            // 
            // _maxPostalCodeNumericEditor2
            // 
            this._maxPostalCodeNumericEditor2.BackColor = Color.Transparent;
            resources.ApplyResources(this._maxPostalCodeNumericEditor2, "_maxPostalCodeNumericEditor2");
            this._maxPostalCodeNumericEditor2.MaxValue = 99999D;
            this._maxPostalCodeNumericEditor2.Name = "_maxPostalCodeNumericEditor2";
            this._maxPostalCodeNumericEditor2.Value = 99999D;
            // 
            // _maxCheckBox2
            // 
            resources.ApplyResources(this._maxCheckBox2, "_maxCheckBox2");
            this._maxCheckBox2.Name = "_maxCheckBox2";
            this._maxCheckBox2.UseVisualStyleBackColor = true;
            // 
            // _minPostalCodeNumericEditor2
            // 
            this._minPostalCodeNumericEditor2.BackColor = Color.Transparent;
            resources.ApplyResources(this._minPostalCodeNumericEditor2, "_minPostalCodeNumericEditor2");
            this._minPostalCodeNumericEditor2.MaxValue = 99999D;
            this._minPostalCodeNumericEditor2.Name = "_minPostalCodeNumericEditor2";
            this._minPostalCodeNumericEditor2.Value = 1D;
            // 
            // _allPostalCodeCheckBox2
            // 
            resources.ApplyResources(this._allPostalCodeCheckBox2, "_allPostalCodeCheckBox2");
            this._allPostalCodeCheckBox2.Name = "_allPostalCodeCheckBox2";
            this._allPostalCodeCheckBox2.UseVisualStyleBackColor = true;
            // 
            // AddressSearchForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this._ultraGB);
            this.Name = "AddressSearchForm";
            ((ISupportInitialize)(this._ultraGB)).EndInit();
            this._ultraGB.ResumeLayout(false);
            this._cyGB.ResumeLayout(false);
            this._cyGB.PerformLayout();
            ((ISupportInitialize)(this._ultraExpandableGroupBox)).EndInit();
            this._ultraExpandableGroupBox.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel1.ResumeLayout(false);
            this._postalCodePanel.ResumeLayout(false);
            this._postalCodePanel.PerformLayout();
            ((ISupportInitialize)(this._maxPostalCodeNumericEditor)).EndInit();
            ((ISupportInitialize)(this._minPostalCodeNumericEditor)).EndInit();
            ((ISupportInitialize)(this.stateUltraTextEditor)).EndInit();
            ((ISupportInitialize)(this.mainCatTextEditor)).EndInit();
            ((ISupportInitialize)(this.categoriesTextEditor)).EndInit();
            ((ISupportInitialize)(this.businessTextEditor)).EndInit();
            this.ultraExpandableGroupBoxPanel3.ResumeLayout(false);
            this._postalCodePanel3.ResumeLayout(false);
            this._postalCodePanel3.PerformLayout();
            ((ISupportInitialize)(this._maxPostalCodeNumericEditor3)).EndInit();
            ((ISupportInitialize)(this._minPostalCodeNumericEditor3)).EndInit();
            this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
            this._postalCodePanel2.ResumeLayout(false);
            this._postalCodePanel2.PerformLayout();
            ((ISupportInitialize)(this._maxPostalCodeNumericEditor2)).EndInit();
            ((ISupportInitialize)(this._minPostalCodeNumericEditor2)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
	}
}
