/*
 * Builds and tears down the controls of the slab position page: one group box holding a length
 * editor for the distance, a three-choice option set for the reference position and a label.
 * Texts, sizes and placement come from the page's resource file, keyed by the control names. The
 * item order Top, Middle, Bottom is the index order that UpdateDialogData maps to eSlabLocation
 * values.
 */
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyGUI.Controls;
using DortaRo.Elements;

namespace DortaRo.Elements.Pages
{
    partial class SlabElePositionPage
    {
        ///<summary>
        ///Required designer variable.
        ///</summary>
        private System.ComponentModel.IContainer components = null;

        ///<summary>
        ///Clean up any resources being used.
        ///</summary>
        protected override void Dispose(bool disposing)
        {
            // Child components are released only on an explicit Dispose; components starts null
            // and InitializeComponents does not assign it, so the check is needed.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            // Runs for both values of disposing, so the base page always releases its own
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
            // Every lookup uses this page type's resource file; each key handed to ApplyResources,
            // and the "$this" entries read by the pre-initialize constructor, must exist there.
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SlabElePositionPage));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            // Controls are created first; BeginInit and SuspendLayout then hold back
            // initialization and layout until the matching EndInit and ResumeLayout at the end.
            ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            numericEditor_SlabThickness = new NumericEditor();
            optionSet_Position = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            label1 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)this.ultraGroupBox1).BeginInit();
            ((System.Windows.Forms.Control)this.ultraGroupBox1).SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor_SlabThickness)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.optionSet_Position)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this).BeginInit();
            ((System.Windows.Forms.Control)this).SuspendLayout();
            // 
            // ultraGroupBox1
            // 
            ((System.Windows.Forms.Control)this.ultraGroupBox1).Controls.Add((System.Windows.Forms.Control)this.numericEditor_SlabThickness);
            ((System.Windows.Forms.Control)this.ultraGroupBox1).Controls.Add((System.Windows.Forms.Control)this.optionSet_Position);
            ((System.Windows.Forms.Control)this.ultraGroupBox1).Controls.Add((System.Windows.Forms.Control)this.label1);
            // All three child controls live in this single group box, and the page itself holds
            // only the box.
            resources.ApplyResources((object)this.ultraGroupBox1, "ultraGroupBox1");
            ((System.Windows.Forms.Control)this.ultraGroupBox1).Name = "ultraGroupBox1";
            // 
            // numericEditor_SlabThickness
            // 
            ((System.Windows.Forms.Control)this.numericEditor_SlabThickness).BackColor = Color.Transparent;
            // Set before ApplyResources, so a matching resource entry can still override these
            // values.
            this.numericEditor_SlabThickness.DecimalPlaces = -4;
            this.numericEditor_SlabThickness.LabelWidth = 40;
            resources.ApplyResources((object)this.numericEditor_SlabThickness, "numericEditor_SlabThickness");
            // This editor holds the slab distance, not a thickness: values from -1000 to 1000,
            // showing 1.0 until UpdateDialogData copies props.Distance in.
            this.numericEditor_SlabThickness.MaxValue = 1000.0;
            this.numericEditor_SlabThickness.MinValue = -1000.0;
            ((System.Windows.Forms.Control)this.numericEditor_SlabThickness).Name = "numericEditor_SlabThickness";
            this.numericEditor_SlabThickness.Value = 1.0;
            this.numericEditor_SlabThickness.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            this.optionSet_Position.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            // Item indexes 0, 1 and 2 carry "Top", "Middle" and "Bottom"; UpdateDialogData maps
            // them to eSlabLocation top, middle and bottom by index only, so this order must stay
            // in step with that switch.
            valueListItem1.DataValue = "Top";
            resources.ApplyResources((object)valueListItem1, "valueListItem1");
            ((Infragistics.Shared.SubObjectBase)valueListItem1).ForceApplyResources = "";
            valueListItem2.DataValue = "Middle";
            resources.ApplyResources((object)valueListItem2, "valueListItem2");
            ((Infragistics.Shared.SubObjectBase)valueListItem2).ForceApplyResources = "";
            valueListItem3.DataValue = "Bottom";
            resources.ApplyResources((object)valueListItem3, "valueListItem3");
            ((Infragistics.Shared.SubObjectBase)valueListItem3).ForceApplyResources = "";
            this.optionSet_Position.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
            this.optionSet_Position.ItemSpacingVertical = 3;
            resources.ApplyResources((object)this.optionSet_Position, "optionSet_Position");
            ((System.Windows.Forms.Control)this.optionSet_Position).Name = "optionSet_Position";
            // The label receives only its resource values and a name.
            resources.ApplyResources((object)this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // SlabElePositionPage
            // 
            resources.ApplyResources((object)this, "$this");
            ((System.Windows.Forms.ContainerControl)this).AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ((System.Windows.Forms.Control)this).Controls.Add((System.Windows.Forms.Control)this.ultraGroupBox1);
            ((System.Windows.Forms.Control)this).Name = "SlabElePositionPage";
            ((System.ComponentModel.ISupportInitialize)this.ultraGroupBox1).EndInit();
            ((System.Windows.Forms.Control)this.ultraGroupBox1).ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor_SlabThickness)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.optionSet_Position)).EndInit();
            ((System.ComponentModel.ISupportInitialize)this).EndInit();
            ((System.Windows.Forms.Control)this).ResumeLayout(false);

        }
        #endregion
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        /// <summary>
        /// Bound to props.Distance in UpdateDialogData.
        /// </summary>
        private NumericEditor numericEditor_SlabThickness;
        /// <summary>
        /// Its checked index, 0 to 2, encodes the slab location.
        /// </summary>
        private UltraOptionSet optionSet_Position;
        private System.Windows.Forms.Label label1;
    }
}
