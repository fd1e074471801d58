/*
 * Creates and lays out the snap page's controls; PostInitialize calls InitializeComponent, so a
 * page built with preInitialize true has no controls until then. All four check boxes and the
 * radius editor raise OnDialogPageChanged, and the three buttons check, uncheck or invert the
 * category tree.
 */
using System;
using System.Windows.Forms;

using Infragistics.Win.Misc;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ControlListView;

namespace Brivelin.CyCore.Settings
{
    partial class SnapSettingsPage
    {
        /// <summary>
        /// Required designer variable
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.CheckBox enabledCheckBox;
        private UltraGroupBox snapSettingsGroupBox;
        private System.Windows.Forms.CheckBox snapHelperCheckbox;
        private System.Windows.Forms.CheckBox snapPointsCheckbox;
        private System.Windows.Forms.CheckBox snapLinesCheckbox;
        private System.Windows.Forms.Label snapRadiusLabel;
        private System.Windows.Forms.Button selectAllButton;
        private System.Windows.Forms.Button deselectAllButton;
        private System.Windows.Forms.Button invertSelButton;
        /// <summary>
        /// UpdateDialogData casts its Value to int, and the SnapRadius setter then clamps it to
        /// 1..100.
        /// </summary>
        private NumericEditor snapRadiusEditor;
        private CategoriesTree categoriesTree;


        #region Methods

        /// <summary>
        /// Creates and lays out the controls of the page.
        /// </summary>        
        private void InitializeComponent()
        {
            this.snapSettingsGroupBox = 
                new UltraGroupBox();

            this.categoriesTree = 
                new CategoriesTree();

            this.snapHelperCheckbox = 
                new System.Windows.Forms.CheckBox();

            this.snapPointsCheckbox = 
                new System.Windows.Forms.CheckBox();

            this.snapLinesCheckbox = 
                new System.Windows.Forms.CheckBox();

            this.selectAllButton = 
                new System.Windows.Forms.Button();

            this.invertSelButton = 
                new System.Windows.Forms.Button();

            this.deselectAllButton = 
                new System.Windows.Forms.Button();

            this.enabledCheckBox = 
                new System.Windows.Forms.CheckBox();

            this.snapRadiusLabel = 
                new System.Windows.Forms.Label();

            this.snapRadiusEditor = 
                new NumericEditor();

            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(
                    typeof(SnapSettingsPage));

            // begin of code block
            ((System.ComponentModel.ISupportInitialize)
                (this.snapSettingsGroupBox)).BeginInit();
            
            this.snapSettingsGroupBox.SuspendLayout();
            
            ((System.ComponentModel.ISupportInitialize)
                (this.categoriesTree)).BeginInit();
            
            ((System.ComponentModel.ISupportInitialize)
                (this.snapRadiusEditor)).BeginInit();
            
            ((System.ComponentModel.ISupportInitialize)
                (this)).BeginInit();
            
            this.SuspendLayout();

            // snapSettingsGroupBox
            this.snapSettingsGroupBox.Controls.Add(
                this.categoriesTree);
            
            this.snapSettingsGroupBox.Controls.Add(
                this.snapHelperCheckbox);
            
            this.snapSettingsGroupBox.Controls.Add(
                this.snapPointsCheckbox);
            
            this.snapSettingsGroupBox.Controls.Add(
                this.snapLinesCheckbox);
            
            this.snapSettingsGroupBox.Controls.Add(
                this.selectAllButton);
            
            this.snapSettingsGroupBox.Controls.Add(
                this.invertSelButton);
            
            this.snapSettingsGroupBox.Controls.Add(
                this.deselectAllButton);
            
            resources.ApplyResources(
                this.snapSettingsGroupBox, 
                "snapSettingsGroupBox");
            
            this.snapSettingsGroupBox.Name = 
                "snapSettingsGroupBox";

            // categoriesTree
            resources.ApplyResources(
                this.categoriesTree, 
                "categoriesTree");
            
            this.categoriesTree.Name = 
                "categoriesTree";

            // snapHelperCheckbox
            this.snapHelperCheckbox.Checked = true;
            this.snapHelperCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            
            resources.ApplyResources(
                this.snapHelperCheckbox, 
                "snapHelperCheckbox");
            
            this.snapHelperCheckbox.Name = 
                "snapHelperCheckbox";
            this.snapHelperCheckbox.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);

            // snapPointsCheckbox
            this.snapPointsCheckbox.Checked = true;
            this.snapPointsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            
            resources.ApplyResources(
                this.snapPointsCheckbox, 
                "snapPointsCheckbox");
            
            this.snapPointsCheckbox.Name = 
                "snapPointsCheckbox";
            this.snapPointsCheckbox.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);

            // snapLinesCheckbox
            this.snapLinesCheckbox.Checked = true;
            
            this.snapLinesCheckbox.CheckState = 
                System.Windows.Forms.CheckState.Checked;
            
            resources.ApplyResources(
                this.snapLinesCheckbox, 
                "snapLinesCheckbox");
            
            this.snapLinesCheckbox.Name = 
                "snapLinesCheckbox";
            this.snapLinesCheckbox.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);

            // selectAllButton
            resources.ApplyResources(
                this.selectAllButton, 
                "selectAllButton");
            
            this.selectAllButton.Name = 
                "selectAllButton";
            
            this.selectAllButton.Click 
                += new System.EventHandler(this.selectAllButton_Click);

            // invertSelButton
            resources.ApplyResources(
                this.invertSelButton, 
                "invertSelButton");
            
            this.invertSelButton.Name = 
                "invertSelButton";
            
            this.invertSelButton.Click 
                += new System.EventHandler(this.invertSelButton_Click);

            // deselectAllButton
            resources.ApplyResources(
                this.deselectAllButton, 
                "deselectAllButton");
            
            this.deselectAllButton.Name = 
                "deselectAllButton";
            
            this.deselectAllButton.Click 
                += new System.EventHandler(this.deselectAllButton_Click);

            // enabledCheckBox
            this.enabledCheckBox.Checked = true;
            this.enabledCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
            
            resources.ApplyResources(
                this.enabledCheckBox, 
                "enabledCheckBox");
            
            this.enabledCheckBox.Name = 
                "enabledCheckBox";
            this.enabledCheckBox.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);

            // snapRadiusLabel
            resources.ApplyResources(
                this.snapRadiusLabel, 
                "snapRadiusLabel");
            
            this.snapRadiusLabel.Name = 
                "snapRadiusLabel";

            // snapRadiusEditor
            this.snapRadiusEditor.BackColor = 
                System.Drawing.Color.Transparent;
            
            resources.ApplyResources(
                this.snapRadiusEditor, 
                "snapRadiusEditor");
            
            this.snapRadiusEditor.Name = 
                "snapRadiusEditor";
            this.snapRadiusEditor.ValueChanged += new System.EventHandler(this.OnDialogPageChanged);
             
            this.snapRadiusEditor.Value = 1;

            // SnapSettingsPage
            this.Controls.Add(
                this.snapRadiusEditor);
            
            this.Controls.Add(
                this.snapRadiusLabel);
            
            this.Controls.Add(
                this.enabledCheckBox);
            
            this.Controls.Add(
                this.snapSettingsGroupBox);
            
            this.Name = 
                "SnapSettingsPage";
            
            resources.ApplyResources(
                this, 
                "$this");

            // end of code block
            ((System.ComponentModel.ISupportInitialize)
                (this.snapSettingsGroupBox)).EndInit();
            
            this.snapSettingsGroupBox.ResumeLayout(false);
           
           ((System.ComponentModel.ISupportInitialize)
                (this.categoriesTree)).EndInit();
            
            ((System.ComponentModel.ISupportInitialize)
                (this.snapRadiusEditor)).EndInit();
            
            ((System.ComponentModel.ISupportInitialize)
                (this)).EndInit();
            
            this.ResumeLayout(false);
        }
        #endregion
    }
}
