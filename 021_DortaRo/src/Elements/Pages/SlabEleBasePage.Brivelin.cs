/*
 * Builds and tears down the controls of the slab base page: a length editor for the thickness and
 * its label in one group box, a two-choice option set for the sweep direction in a second group
 * box, and a button whose click goes to the handler in the other part of the class. Texts, sizes
 * and positions come from the page's resource file, keyed by each control's name. The order of the
 * two option items is the index order that UpdateDialogData maps to sweep directions, so
 * reordering them changes what gets saved.
 */
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyGUI.Controls;
using DortaRo.Elements;
using DortaRo.Elements.SlabElements;

namespace DortaRo.Elements.Pages
{
    partial class SlabEleBasePage
    {
        ///<summary>
        ///Required designer variable.
        ///</summary>
        private System.ComponentModel.IContainer components;

        ///<summary>
        ///Clean up any resources being used.
        ///</summary>
        protected override void Dispose(bool disposing)
        {
            // Child components are released only on an explicit Dispose call; components can stay
            // null because InitializeComponents does not assign it, so the check is needed.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            // Runs for both values of disposing, so the base page always gets to release its own
            // resources.
            base.Dispose(disposing);
        }

        #region Designer generated code

        ///<summary>
        ///Required method for Designer support - do not modify
        ///the contents of this method with the code editor.
        ///</summary>
        private void InitializeComponents()
        {
            // Every lookup below uses this page type's resource file, so each key passed to
            // ApplyResources, including "$this", must exist there; the pre-initialize constructor
            // reads the same "$this" entries.
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SlabEleBasePage));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            // The controls are created first, then BeginInit and SuspendLayout hold back
            // initialization and layout until the matching EndInit and ResumeLayout calls at the
            // end.
            numericEditor_SlabThickness = new NumericEditor();
            label1 = new System.Windows.Forms.Label();
            ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            optionSet_Direction = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor_SlabThickness)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            ((System.Windows.Forms.Control)this.ultraGroupBox2).SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.optionSet_Direction)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            ((System.Windows.Forms.Control)this.ultraGroupBox1).SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this).BeginInit();
            ((System.Windows.Forms.Control)this).SuspendLayout();
            // 
            // numericEditor_SlabThickness
            // 
            ((System.Windows.Forms.Control)this.numericEditor_SlabThickness).BackColor = Color.Transparent;
            // These values are set before ApplyResources, so a matching entry in the resource file
            // still overrides them.
            this.numericEditor_SlabThickness.DecimalPlaces = -4;
            this.numericEditor_SlabThickness.LabelWidth = 40;
            resources.ApplyResources((object)this.numericEditor_SlabThickness, "numericEditor_SlabThickness");
            // The editor accepts -1000 to 1000 and shows 1.0 until UpdateDialogData copies the
            // slab thickness in.
            this.numericEditor_SlabThickness.MaxValue = 1000.0;
            this.numericEditor_SlabThickness.MinValue = -1000.0;
            ((System.Windows.Forms.Control)this.numericEditor_SlabThickness).Name = "numericEditor_SlabThickness";
            this.numericEditor_SlabThickness.Value = 1.0;
            this.numericEditor_SlabThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            resources.ApplyResources((object)this.label1, "label1");
            this.label1.Name = "label1";
            ((System.Windows.Forms.Control)this.ultraGroupBox2).Controls.Add((System.Windows.Forms.Control)this.optionSet_Direction);
            resources.ApplyResources((object)this.ultraGroupBox2, "ultraGroupBox2");
            ((System.Windows.Forms.Control)this.ultraGroupBox2).Name = "ultraGroupBox2";
            this.optionSet_Direction.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            // Item index 0 carries "Bottom" and index 1 "Middle"; UpdateDialogData maps index 0 to
            // local_angled and index 1 to global_verticalmiddle by position only, while the
            // visible text comes from the resources.
            valueListItem1.DataValue = "Bottom";
            resources.ApplyResources((object)valueListItem1, "valueListItem1");
            ((Infragistics.Shared.SubObjectBase)valueListItem1).ForceApplyResources = "";
            valueListItem2.DataValue = "Middle";
            resources.ApplyResources((object)valueListItem2, "valueListItem2");
            ((Infragistics.Shared.SubObjectBase)valueListItem2).ForceApplyResources = "";
            this.optionSet_Direction.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2});
            this.optionSet_Direction.ItemSpacingVertical = 3;
            resources.ApplyResources((object)this.optionSet_Direction, "optionSet_Direction");
            ((System.Windows.Forms.Control)this.optionSet_Direction).Name = "optionSet_Direction";
            ((System.Windows.Forms.Control)this.ultraGroupBox1).Controls.Add((System.Windows.Forms.Control)this.label1);
            ((System.Windows.Forms.Control)this.ultraGroupBox1).Controls.Add((System.Windows.Forms.Control)this.numericEditor_SlabThickness);
            resources.ApplyResources((object)this.ultraGroupBox1, "ultraGroupBox1");
            ((System.Windows.Forms.Control)this.ultraGroupBox1).Name = "ultraGroupBox1";
            // 
            // ultraButton1
            // 
            resources.ApplyResources((object)this.ultraButton1, "ultraButton1");
            ((System.Windows.Forms.Control)this.ultraButton1).Name = "ultraButton1";
            // The handler asks the slab element to remove its edits; OnInitDialogPage enables this
            // button only when the element reports edits.
            this.ultraButton1.Click += new System.EventHandler(ultraButton1_Click);
            // 
            // SlabEleBasePage
            // 
            resources.ApplyResources((object)this, "$this");
            ((System.Windows.Forms.ContainerControl)this).AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ((System.Windows.Forms.Control)this).Controls.Add((System.Windows.Forms.Control)this.ultraButton1);
            ((System.Windows.Forms.Control)this).Controls.Add((System.Windows.Forms.Control)this.ultraGroupBox1);
            ((System.Windows.Forms.Control)this).Controls.Add((System.Windows.Forms.Control)this.ultraGroupBox2);
            ((System.Windows.Forms.Control)this).Name = "SlabEleBasePage";
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor_SlabThickness)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            ((System.Windows.Forms.Control)this.ultraGroupBox2).ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.optionSet_Direction)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            ((System.Windows.Forms.Control)this.ultraGroupBox1).ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this).EndInit();
            ((System.Windows.Forms.Control)this).ResumeLayout(false);

        }
        #endregion
        /// <summary>
        /// Filled from props.Thickness and written back to it in UpdateDialogData.
        /// </summary>
        private Brivelin.CyGUI.Controls.NumericEditor numericEditor_SlabThickness;
        private System.Windows.Forms.Label label1;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        /// <summary>
        /// Its checked index, 0 or 1, encodes the sweep direction.
        /// </summary>
        private UltraOptionSet optionSet_Direction;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        /// <summary>
        /// Enabled state is set in OnInitDialogPage from slabNcBaseElement.HasEdits().
        /// </summary>
        private Infragistics.Win.Misc.UltraButton ultraButton1;
    }
}
