#region Using directives

using Infragistics.Win.UltraWinEditors;
using Brivelin.PlugIns.PsiTherm3D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Controls;

#endregion //using

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
	/// <summary>
	/// Summary description for ImportC1WBSettingsDilaog.
	/// </summary>
	public class ImportC1WBSettingsDilaog : Brivelin.CyGUI.Base.CyDialog
	{
        private System.ComponentModel.IContainer components;
        private Infragistics.Win.Misc.UltraGroupBox grbHolders;
        private UltraOptionSet rbtnHolderNumbers;
        private NumericEditor edNormSpacing;
        private Infragistics.Win.Misc.UltraLabel labelNumberRules;

		public ImportC1WBSettingsDilaog()
		{
			InitializeComponent();
            rbtnHolderNumbers.CheckedIndex = 0;
		}


        private void OnOk(object sender, System.EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        public int InsertionPlane
        {
            get { return this.rbtnHolderNumbers.CheckedIndex; }
        }

        public double ElementThickness
        {
            get { return this.edNormSpacing.Value; }
        }
		//
		//	private
		//
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImportC1WBSettingsDilaog));
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance appearance58 = new Infragistics.Win.Appearance();
            this.grbHolders = new Infragistics.Win.Misc.UltraGroupBox();
            this.rbtnHolderNumbers = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.edNormSpacing = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelNumberRules = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.grbHolders)).BeginInit();
            this.grbHolders.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rbtnHolderNumbers)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.edNormSpacing)).BeginInit();
            this.SuspendLayout();
            // 
            // grbHolders
            // 
            this.grbHolders.Controls.Add(this.rbtnHolderNumbers);
            resources.ApplyResources(this.grbHolders, "grbHolders");
            this.grbHolders.Name = "grbHolders";
            // 
            // rbtnHolderNumbers
            // 
            this.rbtnHolderNumbers.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.rbtnHolderNumbers.ItemOrigin = new System.Drawing.Point(8, 4);
            valueListItem1.DataValue = ((short)(1));
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem1.ForceApplyResources = "";
            valueListItem2.DataValue = ((short)(2));
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem2.ForceApplyResources = "";
            valueListItem3.CheckState = System.Windows.Forms.CheckState.Checked;
            valueListItem3.DataValue = ((short)(0));
            resources.ApplyResources(valueListItem3, "valueListItem3");
            valueListItem3.ForceApplyResources = "";
            this.rbtnHolderNumbers.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
            resources.ApplyResources(this.rbtnHolderNumbers, "rbtnHolderNumbers");
            this.rbtnHolderNumbers.Name = "rbtnHolderNumbers";
            // 
            // edNormSpacing
            // 
            this.edNormSpacing.BackColor = System.Drawing.Color.Transparent;
            this.edNormSpacing.DecimalPlaces = 2;
            this.edNormSpacing.LabelWidth = 40;
            resources.ApplyResources(this.edNormSpacing, "edNormSpacing");
            this.edNormSpacing.MaxValue = 1000D;
            this.edNormSpacing.Name = "edNormSpacing";
            this.edNormSpacing.Value = 1D;
            this.edNormSpacing.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Float;
            // 
            // labelNumberRules
            // 
            resources.ApplyResources(appearance58, "appearance58");
            resources.ApplyResources(appearance58.FontData, "appearance58.FontData");
            appearance58.ForceApplyResources = "";
            this.labelNumberRules.Appearance = appearance58;
            resources.ApplyResources(this.labelNumberRules, "labelNumberRules");
            this.labelNumberRules.Name = "labelNumberRules";
            // 
            // ImportC1WBSettingsDilaog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.labelNumberRules);
            this.Controls.Add(this.edNormSpacing);
            this.Controls.Add(this.grbHolders);
            this.Name = "ImportC1WBSettingsDilaog";
            ((System.ComponentModel.ISupportInitialize)(this.grbHolders)).EndInit();
            this.grbHolders.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.rbtnHolderNumbers)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.edNormSpacing)).EndInit();
            this.ResumeLayout(false);

		}

        #endregion
	} //ClassEnd
} //NameSpaceEnd
