/*
 * A dialog that lists caller-supplied start categories in a list box, shows the chosen one's view
 * name read-only, and sets a start scale. The scale comes either from a fixed combo of items or
 * from a numeric editor, which the designer limits to 1 through 1000. On load the list is filled
 * and its first entry selected. Each later selection copies the view name, shows the scale group
 * only for 2D entries, and reapplies that entry's scale through InitializeScale. InitializeScale
 * and m_CtrlScale share the switch, combo and editor: with the switch unchecked the combo value is
 * copied into the editor, and with it checked the editor is edited directly. The chosen list index
 * and the editor value are exposed through the two public properties.
 */
using Brivelin.PrilaZo;
using Infragistics.Win.Misc;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls;

using UA = A.UA;


namespace Brivelin.CyCore.Views {
    /// <summary>
    /// ProjectStart Dialogbox
    /// </summary>
    public class ProjectStartCategorieDlg : System.Windows.Forms.Form {
        /// <summary>
        /// ProjectStartCategorieDlg constructor
        /// </summary>
        /// <param name="projectStartCategorieList"></param>
        public ProjectStartCategorieDlg (List<PlugIn.ProjectStartCategorie> projectStartCategorieList, Document newDocument) {
            this.InitializeComponent ();
            m_ProjectStartCollections = projectStartCategorieList;
            m_CurrentDocument = newDocument;
        }

        /// <summary>
        /// overwrite the scale value
        /// </summary>
        /// <param name="scale"></param>
        private void InitializeScale (double scale) {
            // is it one of our own scales ?
            int iIndex = -1;
            // Finds the first combo item whose numeric value lies within 1e-05 of scale. For
            // example, 50.00002 matches an item that parses to 50.
            foreach (object item in this.m_Scale.Items) {
                string value = item as string;
                if (value == null) {
                    // no reason to do more
                    continue;
                }

                // The parse uses the current culture, and an item that does not parse throws;
                // InitializeScale has no catch of its own, so the exception reaches the try block
                // in the load or selection handler and is logged there.
                double comboScale = System.Convert.ToDouble (value);
                if (System.Math.Abs (scale - comboScale) < 1e-05) {
                    // this is the item
                    iIndex = this.m_Scale.Items.IndexOf (item);
                    break;
                }
            }

            // synchonize comboitem and editbox
            if (iIndex >= 0) {
                // start context sensitive scale
                this.m_Scale.Enabled = true;
                // Setting SelectedIndex raises the combo's change event, which runs m_CtrlScale.
                // Any later run with the switch unchecked overwrites the editor with the parsed
                // combo item, a value within 1e-05 of scale.
                this.m_Scale.SelectedIndex = iIndex;

                this.numericEditor1.Value = scale;
                this.m_ScaleSwitch.Checked = false;
            }
            else {
                // disable context sensitive scale
                this.m_ScaleSwitch.Checked = true;
                // No combo item matched, for example a scale of 75 that no item parses to, so the
                // switch is checked and the editor holds the exact value.
                this.m_Scale.Enabled = false;

                this.numericEditor1.Value = scale;
            }
        }

        /// <summary>
        /// ProjectStartCategorieDlg_Load. Init ScaleList
        /// </summary>
        private void ProjectStartCategorie_Load (object sender, EventArgs e) {
            try {
                // With no category list the dialog stays empty and the combo keeps its designer
                // state.
                if (null == this.m_ProjectStartCollections) {
                    return;
                }

                // Items are added in list order, so a list box index is also an index into
                // m_ProjectStartCollections; the selection handler and
                // SelectedStartProjectCategorie rely on this.
                foreach (PlugIn.ProjectStartCategorie projectStartCategorie in this.m_ProjectStartCollections) {
                    int iIndex = listBoxes.Items.Add (projectStartCategorie.StartViewName);
                }

                if (listBoxes.Items.Count > 0) {
                    // Selecting index 0 already raises SelectedIndexChanged, which applies this
                    // scale, so the next call repeats the same scale.
                    listBoxes.SelectedIndex = 0;
                    this.InitializeScale (m_ProjectStartCollections[0].StartScale);
                }
                else {
                    // With no categories, the scale falls back to the combo item matching this
                    // localized text.
                    this.m_Scale.SelectedItem = UA.L (32005)    /* 1 : 1 */;
                }
            }
            catch (Exception ex) {
                // Only the stack trace is logged, and the dialog opens with whatever was filled
                // before the failure.
                Logging.Log (this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// the changing of SelectedItem
        /// </summary>
        private void listBoxes_SelectedIndexChanged (object sender, EventArgs e) {
            // If the selection is cleared, SelectedIndex is -1 and the indexing throws; the catch
            // logs it and empties the name box.
            try {
                //文件名默认显示选中的项目名字
                this.m_NewViewName.Text = m_ProjectStartCollections[listBoxes.SelectedIndex].StartViewName;

                //是低版本的2D项目 只需要显示相应的初始比例
                if (m_ProjectStartCollections[listBoxes.SelectedIndex].Is2DView) {
                    this.nScaleGroup.Visible = true;
                }
                else {
                    // Non-2D entries hide the scale controls, but their scale is still applied
                    // below and dScale still reports it.
                    this.nScaleGroup.Visible = false;
                }

                double scale = m_ProjectStartCollections[listBoxes.SelectedIndex].StartScale;
                InitializeScale (scale);
            }
            catch (Exception ex) {
                Logging.Log (this, ex.StackTrace, LoggingType.Error);
                this.m_NewViewName.Clear ();
            }
        }

        /// <summary>
        /// to Get index of the selected project in the listbox
        /// </summary>
        public int SelectedStartProjectCategorie {
            get {
                if (listBoxes.SelectedIndex >= 0) {
                    // the selected source
                    return listBoxes.SelectedIndex;
                }
                else {
                    System.Diagnostics.Debug.Assert (null != m_ProjectStartCollections);
                    // With no selection this returns 0 even when the list is empty, so 0 alone
                    // does not prove that an entry exists.
                    return 0;
                }
            }
        }


        /// <summary>
        /// Get the chosen scale
        /// </summary>
        public double dScale {
            get {
                // This returns the editor in both modes, because with the switch unchecked
                // m_CtrlScale copies the combo choice into the editor.
                return numericEditor1.Value;
            }
        }

        /// <summary>
        /// the changing of OnCheckedChanged
        /// </summary>
        private void m_ScaleSwitch_CheckedChanged (object sender, EventArgs e) {
            this.m_CtrlScale ();
        }

        /// <summary>
        /// the changing of m_Scale_SelectedIndexChanged
        /// </summary>
        private void m_Scale_SelectedIndexChanged (object sender, EventArgs e) {
            this.m_CtrlScale ();
        }

        private void m_ScaleEdit_ValueChanged (object sender, EventArgs e) {
            // Editor changes also rerun m_CtrlScale; with the switch unchecked this resets the
            // editor to the combo value, so typing has no effect in that mode.
            this.m_CtrlScale ();
        }

        /// <summary>
        /// m_ScaleSwitch changing to Check or Uncheck
        /// </summary>
        private void m_CtrlScale () {
            try {
                // Unchecked means the combo drives the scale, so the editor is disabled and
                // refreshed from it; checked only swaps which control is enabled and leaves the
                // editor value as it is.
                if (this.m_ScaleSwitch.Checked == false) {
                    this.m_Scale.Enabled = true;
                    this.numericEditor1.Enabled = false;

                    this.numericEditor1.Value = System.Convert.ToDouble (this.m_Scale.SelectedItem);
                }
                else {
                    this.m_Scale.Enabled = false;
                    this.numericEditor1.Enabled = true;
                }
            }
            catch (Exception ex) {
                // Parse failures from a combo item end here and are logged, leaving the editor at
                // its previous value.
                Logging.Log (this, ex.StackTrace, LoggingType.Error);
            }
        }
  

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
        // The designer container is disposed only on an explicit dispose, not from a finalizer.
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
        /// Designer support method - do not modify the contents of this method using the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProjectStartCategorieDlg));
            this.startProjectCategorie = new Infragistics.Win.Misc.UltraGroupBox();
            this.listBoxes = new System.Windows.Forms.ListBox();
            this.buttonOk = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.viewName = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_NewViewName = new System.Windows.Forms.TextBox();
            this.nScaleGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_innerGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_ScaleSwitch = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.m_Scale = new System.Windows.Forms.ComboBox();
            this.m_ScaleLabel = new System.Windows.Forms.Label();
            this.numericEditor1 = new Brivelin.CyGUI.Controls.NumericEditor();
            ((System.ComponentModel.ISupportInitialize)(this.startProjectCategorie)).BeginInit();
            this.startProjectCategorie.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.viewName)).BeginInit();
            this.viewName.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nScaleGroup)).BeginInit();
            this.nScaleGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_innerGroup)).BeginInit();
            this.m_innerGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_ScaleSwitch)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).BeginInit();
            this.SuspendLayout();
            // 
            // startProjectCategorie
            // 
            this.startProjectCategorie.Controls.Add(this.listBoxes);
            resources.ApplyResources(this.startProjectCategorie, "startProjectCategorie");
            this.startProjectCategorie.Name = "startProjectCategorie";
            // 
            // listBoxes
            // 
            resources.ApplyResources(this.listBoxes, "listBoxes");
            this.listBoxes.FormattingEnabled = true;
            this.listBoxes.Name = "listBoxes";
            this.listBoxes.SelectedIndexChanged += new System.EventHandler(this.listBoxes_SelectedIndexChanged);
            // 
            // buttonOk
            // 
            resources.ApplyResources(this.buttonOk, "buttonOk");
            this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.UseVisualStyleBackColor = true;
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // viewName
            // 
            this.viewName.Controls.Add(this.m_NewViewName);
            resources.ApplyResources(this.viewName, "viewName");
            this.viewName.Name = "viewName";
            // 
            // m_NewViewName
            // 
            resources.ApplyResources(this.m_NewViewName, "m_NewViewName");
            this.m_NewViewName.Name = "m_NewViewName";
            this.m_NewViewName.ReadOnly = true;
            // 
            // nScaleGroup
            // 
            this.nScaleGroup.Controls.Add(this.m_innerGroup);
            resources.ApplyResources(this.nScaleGroup, "nScaleGroup");
            this.nScaleGroup.Name = "nScaleGroup";
            // 
            // m_innerGroup
            // 
            this.m_innerGroup.Controls.Add(this.m_ScaleSwitch);
            this.m_innerGroup.Controls.Add(this.m_Scale);
            this.m_innerGroup.Controls.Add(this.m_ScaleLabel);
            this.m_innerGroup.Controls.Add(this.numericEditor1);
            resources.ApplyResources(this.m_innerGroup, "m_innerGroup");
            this.m_innerGroup.Name = "m_innerGroup";
            // 
            // m_ScaleSwitch
            // 
            resources.ApplyResources(this.m_ScaleSwitch, "m_ScaleSwitch");
            this.m_ScaleSwitch.Name = "m_ScaleSwitch";
            this.m_ScaleSwitch.CheckedChanged += new System.EventHandler(this.m_ScaleSwitch_CheckedChanged);
            // 
            // m_Scale
            // 
            this.m_Scale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.m_Scale, "m_Scale");
            this.m_Scale.Items.AddRange(new object[] {
            resources.GetString("m_Scale.Items"),
            resources.GetString("m_Scale.Items1"),
            resources.GetString("m_Scale.Items2"),
            resources.GetString("m_Scale.Items3"),
            resources.GetString("m_Scale.Items4"),
            resources.GetString("m_Scale.Items5")});
            this.m_Scale.Name = "m_Scale";
            this.m_Scale.SelectedIndexChanged += new System.EventHandler(this.m_Scale_SelectedIndexChanged);
            // 
            // m_ScaleLabel
            // 
            resources.ApplyResources(this.m_ScaleLabel, "m_ScaleLabel");
            this.m_ScaleLabel.Name = "m_ScaleLabel";
            // 
            // numericEditor1
            // 
            this.numericEditor1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.numericEditor1, "numericEditor1");
            this.numericEditor1.MaxValue = 1000D;
            this.numericEditor1.MinValue = 1D;
            this.numericEditor1.Name = "numericEditor1";
            this.numericEditor1.Value = 1;
            this.numericEditor1.ValueChanged += new System.EventHandler(this.m_ScaleEdit_ValueChanged);
            // 
            // ProjectStartCategorieDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.nScaleGroup);
            this.Controls.Add(this.viewName);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOk);
            this.Controls.Add(this.startProjectCategorie);
            this.Name = "ProjectStartCategorieDlg";
            this.ShowIcon = false;
            this.Load += new System.EventHandler(this.ProjectStartCategorie_Load);
            ((System.ComponentModel.ISupportInitialize)(this.startProjectCategorie)).EndInit();
            this.startProjectCategorie.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.viewName)).EndInit();
            this.viewName.ResumeLayout(false);
            this.viewName.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nScaleGroup)).EndInit();
            this.nScaleGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_innerGroup)).EndInit();
            this.m_innerGroup.ResumeLayout(false);
            this.m_innerGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_ScaleSwitch)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).EndInit();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// List of default project
        /// </summary>
        private System.Collections.Generic.List<PlugIn.ProjectStartCategorie> m_ProjectStartCollections = null;

        /// <summary>
        /// current document
        /// </summary>
        private Document m_CurrentDocument = null;

        /// <summary>
        /// GroupBox that holds the default start categories
        /// </summary>
        private Infragistics.Win.Misc.UltraGroupBox startProjectCategorie;
        /// <summary>
        /// List box of the default start categories
        /// </summary>
        private ListBox listBoxes;
        /// <summary>
        /// Button to continue without closing the document
        /// </summary>
        private Button buttonOk;
        /// <summary>
        /// Button to close the document
        /// </summary>
        private Button buttonCancel;
        /// <summary>
        /// GroupBox where to show the view name
        /// </summary>
        private UltraGroupBox viewName;
        /// <summary>
        /// As a specified document name the view name must not be changed
        /// hence this control is a readonly text box
        /// </summary>
        private TextBox m_NewViewName;
        /// <summary>
        /// GroupBox to display the scale data
        /// </summary>
        private UltraGroupBox nScaleGroup;
        /// <summary>
        /// check box to control whether the default or the current scale is to be used
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor m_ScaleSwitch;
        /// <summary>
        /// combo-box that holds the predefined scale values
        /// </summary>
        private ComboBox m_Scale;
        /// <summary>
        /// GroupBox that contains the scale drop-down/numeric edit box and the corresponding description
        /// </summary>
        private UltraGroupBox m_innerGroup;
        /// <summary>
        /// label description for the scale controls
        /// </summary>
        private Label m_ScaleLabel;
        /// <summary>
        /// NumericEditor Control whether the scale data is to be entered manually
        /// </summary>
        private NumericEditor numericEditor1;
    }
}
