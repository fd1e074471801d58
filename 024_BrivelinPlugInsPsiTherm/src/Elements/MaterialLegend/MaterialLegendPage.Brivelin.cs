/*
 * Dialog page that edits a material legend's column header size, text size, material column width
 * and lambda column width through four numeric editors. UpdateDialogData moves values in either
 * direction between those editors and the MaterialLegendProperties object held in Data. A flag
 * blocks reentrant calls while a transfer runs. Each editor takes lengths with three decimal
 * places, up to 500.
 */
using System;
using Infragistics.Win.Misc;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend
{
    public class MaterialLegendPage : CyUserDialogPage
    {
        public MaterialLegendPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private UltraGroupBox groupBox2;
        private UltraLabel label2;
        private NumericEditor numEditTextSize;
        private UltraLabel MaterialCol;
        private NumericEditor numEdit_ColumnHeaderSize;
        private UltraGroupBox groupBox1;
        private UltraLabel label4;
        private NumericEditor numEditMaterialColumnWidth;
        private UltraLabel LamdaCol;
        private Brivelin.CyGUI.Controls.NumericEditor numEditLambdaColumnWidth;

        /// <summary>
        /// The argument sets the direction: false loads the four property values into the editors,
        /// and true writes the editor values back into the properties. Returns Wrong when Data is
        /// not a MaterialLegendProperties or when any step throws.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // A call that arrives while a transfer is in progress returns Ok at once without
                // touching any values, so the transfer never runs nested inside itself.
                if (this.updatingDialogData)
                {
                    return UpdateDialogDataResult.Ok;
                }

                MaterialLegendProperties materialLegendProperties = this.Data as MaterialLegendProperties;
                if (materialLegendProperties == null)
                {
                    return UpdateDialogDataResult.Wrong;
                }

                UpdateDialogDataResult result = UpdateDialogDataResult.Ok;
                this.updatingDialogData = true;

                if (!updateDialogData)
                {
                    this.numEdit_ColumnHeaderSize.Value = materialLegendProperties.ColumnHeaderSize;
                    this.numEditTextSize.Value = materialLegendProperties.TextSize;
                    this.numEditMaterialColumnWidth.Value = materialLegendProperties.MaterialColumnWidth;
                    this.numEditLambdaColumnWidth.Value = materialLegendProperties.LambdaColWidth;
                    // The result keeps Ok and adds a flag that names which side changed:
                    // UpdateControls here, UpdateData in the other branch.
                    result = UpdateDialogDataResult.Ok | UpdateDialogDataResult.UpdateControls;
                }
                else
                {
                    materialLegendProperties.ColumnHeaderSize = this.numEdit_ColumnHeaderSize.Value;
                    materialLegendProperties.TextSize = this.numEditTextSize.Value;
                    materialLegendProperties.MaterialColumnWidth = this.numEditMaterialColumnWidth.Value;
                    materialLegendProperties.LambdaColWidth = this.numEditLambdaColumnWidth.Value;
                    result = UpdateDialogDataResult.Ok | UpdateDialogDataResult.UpdateData;
                }
                
                this.updatingDialogData = false;

                return result;
            }
            catch (System.Exception ex)
            {
                // The flag is cleared here too; otherwise one failure would leave every later call
                // returning Ok without transferring anything.
                this.updatingDialogData = false;
                Logging.Log(this, ex.StackTrace, LoggingType.Output);
                return UpdateDialogDataResult.Wrong;
            }
        }
        /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			// Base disposal runs whatever the value of disposing, after the container's components
			// are released.
			base.Dispose( disposing );
		}
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MaterialLegendPage));
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            this.groupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.label2 = new Infragistics.Win.Misc.UltraLabel();
            this.numEditTextSize = new Brivelin.CyGUI.Controls.NumericEditor();
            this.MaterialCol = new Infragistics.Win.Misc.UltraLabel();
            this.numEdit_ColumnHeaderSize = new Brivelin.CyGUI.Controls.NumericEditor();
            this.groupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.label4 = new Infragistics.Win.Misc.UltraLabel();
            this.numEditMaterialColumnWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this.LamdaCol = new Infragistics.Win.Misc.UltraLabel();
            this.numEditLambdaColumnWidth = new Brivelin.CyGUI.Controls.NumericEditor();

            ((System.ComponentModel.ISupportInitialize)(this.groupBox2)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEditTextSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEdit_ColumnHeaderSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupBox1)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEditMaterialColumnWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEditLambdaColumnWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.numEditTextSize);
            this.groupBox2.Controls.Add(this.MaterialCol);
            this.groupBox2.Controls.Add(this.numEdit_ColumnHeaderSize);
            resources.ApplyResources(this.groupBox2, "dBgW");
            this.groupBox2.Name = "dBgW";
            // 
            // label2
            // 
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            this.label2.Appearance = appearance1;
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // numEditTextSize
            // 
            this.numEditTextSize.BackColor = System.Drawing.Color.Transparent;
            this.numEditTextSize.DecimalPlaces = 3;
            this.numEditTextSize.LabelWidth = 50;
            resources.ApplyResources(this.numEditTextSize, "numEditTextSize");
            this.numEditTextSize.MaxValue = 500;
            this.numEditTextSize.Name = "numEditTextSize";
            this.numEditTextSize.Value = 1;
            this.numEditTextSize.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // MaterialCol
            // 
            resources.ApplyResources(appearance16, "appearance16");
            appearance16.ForceApplyResources = "";
            this.MaterialCol.Appearance = appearance16;
            resources.ApplyResources(this.MaterialCol, "MaterialCol");
            this.MaterialCol.Name = "MaterialCol";
            // 
            // numEdit_ColumnHeaderSize
            // 
            this.numEdit_ColumnHeaderSize.BackColor = System.Drawing.Color.Transparent;
            this.numEdit_ColumnHeaderSize.DecimalPlaces = 3;
            this.numEdit_ColumnHeaderSize.LabelWidth = 50;
            resources.ApplyResources(this.numEdit_ColumnHeaderSize, "numEdit_ColumnHeaderSize");
            this.numEdit_ColumnHeaderSize.MaxValue = 500;
            this.numEdit_ColumnHeaderSize.Name = "numEdit_ColumnHeaderSize";
            this.numEdit_ColumnHeaderSize.Value = 1;
            this.numEdit_ColumnHeaderSize.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.numEditMaterialColumnWidth);
            this.groupBox1.Controls.Add(this.LamdaCol);
            this.groupBox1.Controls.Add(this.numEditLambdaColumnWidth);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            // 
            // label4
            // 
            appearance17.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance17, "appearance17");
            resources.ApplyResources(appearance17.FontData, "resource.BoldAsString19");
            appearance17.ForceApplyResources = "";
            this.label4.Appearance = appearance17;
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // numEditMaterialColumnWidth
            // 
            this.numEditMaterialColumnWidth.BackColor = System.Drawing.Color.Transparent;
            this.numEditMaterialColumnWidth.DecimalPlaces = 3;
            this.numEditMaterialColumnWidth.LabelWidth = 50;
            resources.ApplyResources(this.numEditMaterialColumnWidth, "numEditMaterialColumnWidth");
            this.numEditMaterialColumnWidth.MaxValue = 500;
            this.numEditMaterialColumnWidth.Name = "numEditMaterialColumnWidth";
            this.numEditMaterialColumnWidth.Value = 1;
            this.numEditMaterialColumnWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // LamdaCol
            // 
            resources.ApplyResources(appearance6, "appearance6");
            resources.ApplyResources(appearance6.FontData, "resource.BoldAsString20");
            appearance6.ForceApplyResources = "";
            this.LamdaCol.Appearance = appearance6;
            resources.ApplyResources(this.LamdaCol, "LamdaCol");
            this.LamdaCol.Name = "LamdaCol";
            // 
            // numEditLambdaColumnWidth
            // 
            this.numEditLambdaColumnWidth.BackColor = System.Drawing.Color.Transparent;
            this.numEditLambdaColumnWidth.DecimalPlaces = 3;
            this.numEditLambdaColumnWidth.LabelWidth = 50;
            resources.ApplyResources(this.numEditLambdaColumnWidth, "numEditLambdaColumnWidth");
            this.numEditLambdaColumnWidth.MaxValue = 500;
            this.numEditLambdaColumnWidth.Name = "numEditLambdaColumnWidth";
            this.numEditLambdaColumnWidth.Value = 1;
            this.numEditLambdaColumnWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // MaterialLegendPage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox2); this.Name = "MaterialLegendPage";

            ((System.ComponentModel.ISupportInitialize)(this.groupBox2)).EndInit();
            this.groupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numEditTextSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEdit_ColumnHeaderSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupBox1)).EndInit();
            this.groupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numEditMaterialColumnWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEditLambdaColumnWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
