/*
 * Edits a SelectionSettings object: a selection color, a radius, whether frame selection counts
 * objects lying completely in the frame or merely hit by it, and which selectable object
 * categories are checked in a tree. When pre-initialized, construction only reads the client size
 * and text from resources, and the controls are built later by PostInitialize. UpdateDialogData
 * copies values between the controls and the settings in either direction. OnInitDialogPage fills
 * the category tree from the settings' list. Edits to the option set, color and radius are
 * reported through OnDialogPageChanged.
 */
namespace Brivelin.CyCore.Settings
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Data;
	using Brivelin.PrilaZo;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Controls;
	using Brivelin.CyGUI.Controls.ColorSelection;

	/// <summary>
	/// Selection color and other settings
	/// </summary>
	public class SelectionSettingsPage : CyUserDialogPage
	{	
		private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
		private System.Windows.Forms.Label vc_SelectionMethodGB;
		private System.Windows.Forms.Label Label;
		private System.Windows.Forms.Button vc_UnCheckAllButton;
		private System.Windows.Forms.Button vc_InvertButton;
		private System.Windows.Forms.Button vc_CheckAllButton;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet vc_OptionSet;
		private System.Windows.Forms.Label label1;
		private Brivelin.CyGUI.Controls.ColorSelection.ColorSelector vc_ColorSelector;
		private CategoriesTree vc_CategoriesTree;
		private System.Windows.Forms.Label label2;
		private Brivelin.CyGUI.Controls.NumericEditor vc_NumericEditor;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		#region Construction
		/// <summary>
		/// Constructor
		/// </summary>
		public SelectionSettingsPage() : this(false)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public SelectionSettingsPage(bool preInitialize)
		{
			// With preInitialize true, every vc_ field stays null until PostInitialize runs, so
			// PostInitialize must come before UpdateDialogData or OnInitDialogPage touch the
			// controls.
			if (preInitialize) {
				// prepare	page for pre-initialized (fast) loading at runtime...
				this.preInitialized = true;

				// load pre-initial information from resources
				System.Resources.ResourceManager resRes = new System.Resources.ResourceManager(typeof(SelectionSettingsPage));
	
				// set pre-init size
				this.preInitSize = (Size)resRes.GetObject("$this.ClientSize");

				// set pre-init Text
				this.preInitText = resRes.GetString("$this.Text");

				// skip call to InitializeComponent - we already have a pre-initialized instance

			} else {
				// initialize host page
				PostInitialize();
			}
		}

		#endregion

		/// <summary>
		/// Builds the controls of a pre-initialized page when it is first shown.
		/// </summary>
		public override void PostInitialize()
		{
			// The base step runs first, then InitializeComponent creates the controls and wires
			// their event handlers.
			base.PostInitialize();
			InitializeComponent();
		}

		#region Dispose
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null ) {
				components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Event handlers
		/// <summary>
		/// The three buttons only act on the category tree; they do not go through
		/// OnDialogPageChanged.
		/// </summary>
		private void OnCheckAllClicked(object sender, System.EventArgs e)
		{
			vc_CategoriesTree.CheckAll(true);
		}

		private void OnUnCheckAllClicked(object sender, System.EventArgs e)
		{
			vc_CategoriesTree.CheckAll(false);
		}

		private void OnInvertClicked(object sender, System.EventArgs e)
		{
			vc_CategoriesTree.InvertAll();
		}
		#endregion Event handlers
		
		#region Init dialog controls
		/// <summary>
		/// UpdateDialogData
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Writing control values below raises their change events, so any nested call made
			// while a copy is running returns NoOperation instead of copying again.
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;

			// If Data is null or of another type, the method returns DataInvalid before the guard
			// flag is set.
			SelectionSettings settings = this.Data as SelectionSettings;
			if (settings == null)
				return UpdateDialogDataResult.DataInvalid;

			this.updatingDialogData = true;
			UpdateDialogDataResult result;
			
			// False loads the controls from the settings; true saves the control values back into
			// the settings.
			if (!updateDialogData) {
				// update controls from the data settings (Load)
				vc_ColorSelector.Color = settings.SelectionColor;
				vc_NumericEditor.Value = settings.SelectionRadius;
				// Index 0 means CompleteInFrame. Any other FrameSelection value shows as index 1,
				// which is saved back as HitByFrame.
				if (settings.FrameSelection == SelectionSettings.FrameSelectionType.CompleteInFrame)
					vc_OptionSet.CheckedIndex = 0;
				else
					vc_OptionSet.CheckedIndex = 1;

				result = UpdateDialogDataResult.DialogUpdated;
			} else {
				// update data settings from the controls (Save)
				settings.SelectionColor = vc_ColorSelector.Color;
				// The cast drops any fraction, so a value of 2.7 is stored as 2.
				settings.SelectionRadius = (int)vc_NumericEditor.Value;
				if (vc_OptionSet.CheckedIndex == 0)
					settings.FrameSelection = SelectionSettings.FrameSelectionType.CompleteInFrame;
				else
					settings.FrameSelection = SelectionSettings.FrameSelectionType.HitByFrame;

				result = UpdateDialogDataResult.DataValidated;
			}
			this.updatingDialogData = false;
			return result;
		}
		#endregion
		
		#region Handle OnInitDialogPage
		/// <summary>
        /// OnInitDialogPage
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
			// The tree is filled only when Data is a SelectionSettings; the base handler runs in
			// either case.
			SelectionSettings settings = this.Data as SelectionSettings;
			if (settings != null) {
				// UI entity categories
				vc_CategoriesTree.Initialize(settings.SelectableObjectsList);
			}

            base.OnInitDialogPage(sender, e);
        }
		#endregion
		
		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectionSettingsPage));
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			this.vc_OptionSet = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.Label = new System.Windows.Forms.Label();
			this.vc_SelectionMethodGB = new System.Windows.Forms.Label();
			this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
			this.vc_UnCheckAllButton = new System.Windows.Forms.Button();
			this.vc_InvertButton = new System.Windows.Forms.Button();
			this.vc_CheckAllButton = new System.Windows.Forms.Button();
			this.vc_CategoriesTree = new Brivelin.CyCore.Settings.CategoriesTree();
			this.label1 = new System.Windows.Forms.Label();
			this.vc_ColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
			this.label2 = new System.Windows.Forms.Label();
			this.vc_NumericEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			((System.ComponentModel.ISupportInitialize)(this.vc_OptionSet)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
			this.ultraGroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.vc_CategoriesTree)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.vc_NumericEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// vc_OptionSet
			// 
			this.vc_OptionSet.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			valueListItem1.DataValue = "0";
			resources.ApplyResources(valueListItem1, "valueListItem1");
			valueListItem2.DataValue = "1";
			resources.ApplyResources(valueListItem2, "valueListItem2");
			this.vc_OptionSet.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2});
			this.vc_OptionSet.ItemSpacingVertical = 2;
			resources.ApplyResources(this.vc_OptionSet, "vc_OptionSet");
			this.vc_OptionSet.Name = "vc_OptionSet";
			this.vc_OptionSet.ValueChanged += new System.EventHandler(this.OnDialogPageChanged);
			// 
			// Label
			// 
			resources.ApplyResources(this.Label, "Label");
			this.Label.Name = "Label";
			// 
			// vc_SelectionMethodGB
			// 
			resources.ApplyResources(this.vc_SelectionMethodGB, "vc_SelectionMethodGB");
			this.vc_SelectionMethodGB.Name = "vc_SelectionMethodGB";
			// 
			// ultraGroupBox1
			// 
			this.ultraGroupBox1.Controls.Add(this.vc_UnCheckAllButton);
			this.ultraGroupBox1.Controls.Add(this.vc_InvertButton);
			this.ultraGroupBox1.Controls.Add(this.vc_CheckAllButton);
			this.ultraGroupBox1.Controls.Add(this.vc_CategoriesTree);
			resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
			this.ultraGroupBox1.Name = "ultraGroupBox1";
			// 
			// vc_UnCheckAllButton
			// 
			resources.ApplyResources(this.vc_UnCheckAllButton, "vc_UnCheckAllButton");
			this.vc_UnCheckAllButton.Name = "vc_UnCheckAllButton";
			this.vc_UnCheckAllButton.Click += new System.EventHandler(this.OnUnCheckAllClicked);
			// 
			// vc_InvertButton
			// 
			resources.ApplyResources(this.vc_InvertButton, "vc_InvertButton");
			this.vc_InvertButton.Name = "vc_InvertButton";
			this.vc_InvertButton.Click += new System.EventHandler(this.OnInvertClicked);
			// 
			// vc_CheckAllButton
			// 
			resources.ApplyResources(this.vc_CheckAllButton, "vc_CheckAllButton");
			this.vc_CheckAllButton.Name = "vc_CheckAllButton";
			this.vc_CheckAllButton.Click += new System.EventHandler(this.OnCheckAllClicked);
			// 
			// vc_CategoriesTree
			// 
			resources.ApplyResources(this.vc_CategoriesTree, "vc_CategoriesTree");
			this.vc_CategoriesTree.Name = "vc_CategoriesTree";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// vc_ColorSelector
			// 
			this.vc_ColorSelector.Color = System.Drawing.Color.White;
			resources.ApplyResources(this.vc_ColorSelector, "vc_ColorSelector");
			this.vc_ColorSelector.Name = "vc_ColorSelector";
			this.vc_ColorSelector.ColorChanged += new System.EventHandler(this.OnDialogPageChanged);
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// vc_NumericEditor
			// 
			this.vc_NumericEditor.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.vc_NumericEditor, "vc_NumericEditor");
			this.vc_NumericEditor.Name = "vc_NumericEditor";
			this.vc_NumericEditor.ValueChanged += new System.EventHandler(this.OnDialogPageChanged);
			this.vc_NumericEditor.Value = 1D;
			// 
			// SelectionSettingsPage
			// 
			this.Controls.Add(this.vc_NumericEditor);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.vc_ColorSelector);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.ultraGroupBox1);
			this.Controls.Add(this.vc_SelectionMethodGB);
			this.Controls.Add(this.vc_OptionSet);
			this.Controls.Add(this.Label);
			this.Name = "SelectionSettingsPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.vc_OptionSet)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
			this.ultraGroupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.vc_CategoriesTree)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.vc_NumericEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
