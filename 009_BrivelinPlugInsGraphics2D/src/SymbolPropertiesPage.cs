/*
 * Provides a dialog page for editing a symbol's width, height, angle and aspect-ratio settings.
 * UpdateDialogData either loads a SymbolProperties object into the editors or writes the editors
 * back into it. If the aspect ratio is kept, it then recomputes the dependent dimension and shows
 * it, and finally showEntries sets which controls are enabled. The updatingDialogData flag stops
 * programmatic control changes from re-entering UpdateDialogData or the radio-button handlers. The
 * two hold radio buttons are kept as mirror images of each other by hand.
 */
#region Using directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;

#endregion

//*****************************************************************************

namespace Brivelin.PlugIns.Graphics2D
{
	/// <summary>
	/// Summary description for SymbolPropertiesPage.
	/// </summary>
	public class SymbolPropertiesPage : CyUserDialogPage
	{
        public SymbolPropertiesPage()
        {
            // Must run first, because the editor and check box fields are null until the designer
            // code creates them.
            InitializeComponent();

            // edits reach the data (Changed), so OK writes them back, as the point page's colour does
            this.numericEditorWidth.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
            this.numericEditorHeight.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
            this.numericEditorAngle.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
            this.checkBoxSymbolRatio.CheckedChanged += new EventHandler(this.OnNonVisualParamChanged);
        }

		//******
        private System.Windows.Forms.GroupBox groupBoxScaling;
        private System.Windows.Forms.RadioButton radioButtonHoldHeight;
        private System.Windows.Forms.RadioButton radioButtonHoldWidth;
        private System.Windows.Forms.CheckBox checkBoxSymbolRatio;
        private System.Windows.Forms.Label labelAngle;
        private Brivelin.CyGUI.Controls.NumericEditor numericEditorAngle;
        private System.Windows.Forms.Label labelHeight;
        private Brivelin.CyGUI.Controls.NumericEditor numericEditorHeight;
        private Brivelin.CyGUI.Controls.NumericEditor numericEditorWidth;
        private System.Windows.Forms.Label labelWidth;
        /// <summary>
        /// Stays null unless the designer adds components, which is why Dispose checks it.
        /// </summary>
        private System.ComponentModel.Container components = null;

        //******
		#region Construction/Destruction

		//-------------------------------------------------------------------------
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Methods

		//-------------------------------------------------------------------------
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Setting editor values below raises ValueChanged and CheckedChanged, so a nested call
			// made while this flag is set does nothing.
			if (updatingDialogData) 
				return UpdateDialogDataResult.NoOperation;

            // A Data object of any other type is rejected before any control is touched.
            Brivelin.CyCore.Graphics2D.SymbolProperties data = Data as Brivelin.CyCore.Graphics2D.SymbolProperties;
			if (data == null) 
				return UpdateDialogDataResult.DataTypeInvalid;

			updatingDialogData = true;

			UpdateDialogDataResult result;

			// False loads the data into the controls. True writes the controls into the data.
			if (!updateDialogData) 
			{
				numericEditorWidth.Value = data.Width;
				numericEditorHeight.Value = data.Height;
				numericEditorAngle.Value = data.Angle;
				checkBoxSymbolRatio.Checked = data.KeepAspectRatio;

                radioButtonHoldWidth.Checked = data.KeepWidth;
                // Both buttons are set explicitly because the CheckedChanged handlers skip their
                // mirroring while updatingDialogData is true.
                radioButtonHoldHeight.Checked = !data.KeepWidth;

                result = UpdateDialogDataResult.DialogUpdated;
			}
			else
			{
				data.Width = numericEditorWidth.Value;
				data.Height = numericEditorHeight.Value;
                data.Angle = numericEditorAngle.Value;

                data.KeepAspectRatio = checkBoxSymbolRatio.Checked;

                data.KeepWidth = this.radioButtonHoldWidth.Checked;
                
                result = UpdateDialogDataResult.DataValidated;
			}

			// Runs in both directions, so a width or height just written is corrected at once. For
			// example, with KeepWidth, Width 4 and ratio 2, Height becomes 2, and the editors are
			// refreshed to show it.
			if (keepAspectRatio(data))
			{
				numericEditorWidth.Value = data.Width;
				numericEditorHeight.Value = data.Height;
			}

			showEntries(data);

			updatingDialogData = false;
			return result;
		}

		//-------------------------------------------------------------------------
        private void HoldWidth_CheckedChanged(object sender, EventArgs e)
		{
			// A user click sets the other button to the opposite state. The flag keeps the other
			// handler from answering that change, and then the page reports itself as changed.
			if (updatingDialogData) 
				return;

			updatingDialogData = true;
            this.radioButtonHoldHeight.Checked = !this.radioButtonHoldWidth.Checked;
			updatingDialogData = false;

			OnDialogPageChanged(this.radioButtonHoldWidth, null);
		}

		//-------------------------------------------------------------------------
        private void HoldHeight_CheckedChanged(object sender, EventArgs e)
		{
			// Mirror of HoldWidth_CheckedChanged, with the roles of the two buttons swapped.
			if (updatingDialogData) 
				return;

			updatingDialogData = true;
            this.radioButtonHoldWidth.Checked = !this.radioButtonHoldHeight.Checked;
			updatingDialogData = false;

			OnDialogPageChanged(this.radioButtonHoldHeight, null);		
		}

		

		//-------------------------------------------------------------------------
        private void showEntries(Brivelin.CyCore.Graphics2D.SymbolProperties prop)
		{
            // WithScaling decides whether the whole scaling group can be used.
            if (prop != null)
                this.groupBoxScaling.Enabled = prop.WithScaling;

            // With a kept ratio and an enabled group, only the held dimension can be edited, since
            // the other one is derived from it. If the group is disabled, the inner controls are
            // left as they are.
            if (prop != null && prop.KeepAspectRatio)
            {
                if (this.groupBoxScaling.Enabled)
                {
                    this.numericEditorWidth.Enabled = prop.KeepWidth;
                    this.numericEditorHeight.Enabled = !prop.KeepWidth;
                
                    this.radioButtonHoldWidth.Enabled     = true;
                    this.radioButtonHoldHeight.Enabled   = true;
                }
            }
            else
            {
                // With no ratio kept or no data, both sizes are free and the hold buttons have no
                // effect, so they are disabled.
                this.numericEditorWidth.Enabled = true;
                this.numericEditorHeight.Enabled = true;

                this.radioButtonHoldWidth.Enabled = false;
                this.radioButtonHoldHeight.Enabled = false;

            }
		}
		
		//-------------------------------------------------------------------------
		private static bool keepAspectRatio(
            Brivelin.CyCore.Graphics2D.SymbolProperties prop)
		{
			// Returns false and leaves the data unchanged when there is nothing to keep.
			if ((prop == null)  || (!prop.KeepAspectRatio)) 
				return false;
            
            // The ratio is used as width divided by height. With KeepWidth, Width 10 and ratio
            // 2.5, Height becomes 4. Otherwise, Height 4 gives Width 10.
            if (prop.KeepWidth)
                prop.Height = prop.Width / prop.GetSymbolAspectRatio();
            else
                prop.Width = prop.Height * prop.GetSymbolAspectRatio();
            
			return true;
		}

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SymbolPropertiesPage));
            this.groupBoxScaling = new System.Windows.Forms.GroupBox();
            this.radioButtonHoldHeight = new System.Windows.Forms.RadioButton();
            this.radioButtonHoldWidth = new System.Windows.Forms.RadioButton();
            this.checkBoxSymbolRatio = new System.Windows.Forms.CheckBox();
            this.labelAngle = new System.Windows.Forms.Label();
            this.numericEditorAngle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelHeight = new System.Windows.Forms.Label();
            this.numericEditorHeight = new Brivelin.CyGUI.Controls.NumericEditor();
            this.numericEditorWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelWidth = new System.Windows.Forms.Label();
            this.groupBoxScaling.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorAngle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBoxScaling
            // 
            this.groupBoxScaling.Controls.Add(this.radioButtonHoldHeight);
            this.groupBoxScaling.Controls.Add(this.radioButtonHoldWidth);
            this.groupBoxScaling.Controls.Add(this.checkBoxSymbolRatio);
            this.groupBoxScaling.Controls.Add(this.labelAngle);
            this.groupBoxScaling.Controls.Add(this.numericEditorAngle);
            this.groupBoxScaling.Controls.Add(this.labelHeight);
            this.groupBoxScaling.Controls.Add(this.numericEditorHeight);
            this.groupBoxScaling.Controls.Add(this.numericEditorWidth);
            this.groupBoxScaling.Controls.Add(this.labelWidth);
            resources.ApplyResources(this.groupBoxScaling, "groupBoxScaling");
            this.groupBoxScaling.Name = "groupBoxScaling";
            this.groupBoxScaling.TabStop = false;
            // 
            // radioButtonHoldHeight
            // 
            resources.ApplyResources(this.radioButtonHoldHeight, "radioButtonHoldHeight");
            this.radioButtonHoldHeight.Name = "radioButtonHoldHeight";
            this.radioButtonHoldHeight.TabStop = true;
            this.radioButtonHoldHeight.UseVisualStyleBackColor = true;
            this.radioButtonHoldHeight.CheckedChanged += new System.EventHandler(this.HoldHeight_CheckedChanged);
            // 
            // radioButtonHoldWidth
            // 
            resources.ApplyResources(this.radioButtonHoldWidth, "radioButtonHoldWidth");
            this.radioButtonHoldWidth.Name = "radioButtonHoldWidth";
            this.radioButtonHoldWidth.TabStop = true;
            this.radioButtonHoldWidth.UseVisualStyleBackColor = true;
            this.radioButtonHoldWidth.CheckedChanged += new System.EventHandler(this.HoldWidth_CheckedChanged);
            // 
            // checkBoxSymbolRatio
            // 
            resources.ApplyResources(this.checkBoxSymbolRatio, "checkBoxSymbolRatio");
            this.checkBoxSymbolRatio.Name = "checkBoxSymbolRatio";
            this.checkBoxSymbolRatio.UseVisualStyleBackColor = true;
            // 
            // labelAngle
            // 
            resources.ApplyResources(this.labelAngle, "labelAngle");
            this.labelAngle.Name = "labelAngle";
            // 
            // numericEditorAngle
            // 
            this.numericEditorAngle.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.numericEditorAngle, "numericEditorAngle");
            this.numericEditorAngle.MaxValue = 6.2831853071795862D;
            this.numericEditorAngle.MinValue = -6.2831853071795862D;
            this.numericEditorAngle.Name = "numericEditorAngle";
            this.numericEditorAngle.Value = 1;
            this.numericEditorAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            // 
            // labelHeight
            // 
            resources.ApplyResources(this.labelHeight, "labelHeight");
            this.labelHeight.Name = "labelHeight";
            // 
            // numericEditorHeight
            // 
            this.numericEditorHeight.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.numericEditorHeight, "numericEditorHeight");
            this.numericEditorHeight.MaxValue = 100000D;
            this.numericEditorHeight.MinValue = 0.001D;
            this.numericEditorHeight.Name = "numericEditorHeight";
            this.numericEditorHeight.Value = 1;
            this.numericEditorHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // numericEditorWidth
            // 
            this.numericEditorWidth.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.numericEditorWidth, "numericEditorWidth");
            this.numericEditorWidth.MaxValue = 100000D;
            this.numericEditorWidth.MinValue = 0.001D;
            this.numericEditorWidth.Name = "numericEditorWidth";
            this.numericEditorWidth.Value = 1;
            this.numericEditorWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // labelWidth
            // 
            resources.ApplyResources(this.labelWidth, "labelWidth");
            this.labelWidth.Name = "labelWidth";
            // 
            // SymbolPropertiesPage
            // 
            this.Controls.Add(this.groupBoxScaling);
            this.Name = "SymbolPropertiesPage";
            resources.ApplyResources(this, "$this");
            this.groupBoxScaling.ResumeLayout(false);
            this.groupBoxScaling.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorAngle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}

		#endregion
    }
}
