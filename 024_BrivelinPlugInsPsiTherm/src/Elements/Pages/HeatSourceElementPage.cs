/*
 * Edits a heat source element held in Data as HeatSourceProperties: temperature, reference name,
 * thermal conductivity (lambda) and the auto-lettering flag. UpdateDialogData moves values between
 * the properties and the controls in either direction. OnInitDialogPage points the material
 * selector at the element's material list. The material-selected handler copies conductivity and
 * fill styles from the first material, then reloads the controls through UpdateDialogData(false).
 * The updatingDialogData flag is shared by these paths to block nested reloads.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using Brivelin.AECPlus.Tools;

    using Brivelin.CyAEC.Materials;

    using Brivelin.CyCore.Graphics2D;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Controls;
    using Brivelin.PrilaZo;
    using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

    using Infragistics.Win.Misc;
    public class HeatSourceElementPage : CyUserDialogPage
    {
        private AECMaterialSelectorExt materialSelector = new AECMaterialSelectorExt();
        private System.ComponentModel.IContainer components;
        private UltraLabel lblTemperature;
        private BatiNumericBox editTemperature;
        private System.Windows.Forms.TextBox edit_Reference;
        private UltraLabel lblReference;
        private UltraGroupBox grpHeatSource;
        private UltraGroupBox grpLambda;
        private System.Windows.Forms.Label lblHintLambda;
        private System.Windows.Forms.Label lblHintHeatSource;
        private NumericEditor editLambda;
        private UltraLabel lblLambda;
        private System.Windows.Forms.CheckBox chkBoxAutoLettering;

        /// <summary>
        /// With false, copies the properties into the controls and returns Reset. With true, writes
        /// temperature, name and auto-lettering back and returns Updated. Lambda is only displayed,
        /// never written back, and its editor is disabled after each successful call. Returns Error
        /// when Data is not HeatSourceProperties, and NothingDone when a load is already running or
        /// an exception occurs.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // The load branch sets the flag before filling controls, so a call arriving while
                // it runs returns at once.
                if (updatingDialogData) 
                    return UpdateDialogDataResult.NothingDone;

                HeatSourceProperties propElement = Data as HeatSourceProperties;
                if (null == propElement)
                    return UpdateDialogDataResult.Error;

                UpdateDialogDataResult updateResult = UpdateDialogDataResult.NothingDone;

                if (!updateDialogData)
                {
                    updatingDialogData = true;

                    this.editTemperature.Value = propElement.Temperature;
                    this.edit_Reference.Text = propElement.Name;
                    this.editLambda.Value = propElement.Lambda;
                    this.chkBoxAutoLettering.Checked = propElement.WithAutoLettering;

                    updateResult = UpdateDialogDataResult.Reset;
                }
                else
                {
                    propElement.Temperature = this.editTemperature.Value;
                    propElement.Name = this.edit_Reference.Text;
                    propElement.WithAutoLettering = this.chkBoxAutoLettering.Checked;

                    updateResult = UpdateDialogDataResult.Updated;
                }

                this.editLambda.Enabled = false;
                // The flag is reset here on the success path and in the catch block after an
                // exception.
                updatingDialogData = false;
                return updateResult;
            }
            catch (Exception exc)
            {
                updatingDialogData = false;
                Logging.Log(this, exc.StackTrace, LoggingType.Debug);
                return UpdateDialogDataResult.NothingDone;
            }
        }

        /// <summary>
        /// Selects index 0 of the element's materials, or disables the selector when the list is
        /// empty. The base handler runs in finally, so it is reached even when Data is not
        /// HeatSourceProperties or initialization throws.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            try
            {
                //initialize MaterialSelector
                HeatSourceProperties heatSourceProps = Data as HeatSourceProperties;
                if (null == heatSourceProps)
                    return;

                if (0 < heatSourceProps.Materials.Count)

                    this.materialSelector.InitializeSelection(heatSourceProps.Materials, 0);

                else

                    materialSelector.Enabled = false;
            }
            catch
            {
            }
            finally
            {
                base.OnInitDialogPage(sender, e);
            }
        }

        /// <summary>
        /// Uses the material at index 0 and assigns its thermal conductivity to both LambdaMaterial
        /// and LambdaY, marking the element isotropic. The schematic fill style goes to the
        /// element's own FillProps. The normal fill style goes to the first Filled2DProperties
        /// among the dialog data objects, and the loop stops after that match. The page is then
        /// refilled from the changed properties.
        /// </summary>
        private void m_HeatSourceElementPage_MaterialSelected(object sender, EventArgs e)
        {
            try
            {
                HeatSourceProperties heatSourceProps = Data as HeatSourceProperties;
                if (null == heatSourceProps)
                    return;

                AECMaterial material = heatSourceProps.Materials[0] as AECMaterial;

                heatSourceProps.LambdaMaterial = material.ThermalConductivity;
                heatSourceProps.LambdaY = material.ThermalConductivity;

                //fill material settings
                heatSourceProps.FillProps.CopyValuesFrom(material.FillStyleSchematicRep);
                heatSourceProps.IsOrthotropic = false;

                foreach (object data in heatSourceProps.DialogDataObjects)
                {
                    if (data is Filled2DProperties)
                    {
                        Filled2DProperties filledProps = data as Filled2DProperties;
                        if (null != filledProps)
                        {
                            filledProps.FillProps.CopyValuesFrom(material.FillStyle);
                        }
                        break;
                    }
                }

                //update complete page
                UpdateDialogDataResult updateResult = this.UpdateDialogData(false);
            }
            catch
            {
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Temperature is limited to -9999..9999 and lambda to at most 500, both with three
        /// decimals. Texts, fonts and positions come from the page's resources.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HeatSourceElementPage));
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            this.lblTemperature = new Infragistics.Win.Misc.UltraLabel();
            this.editTemperature = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.edit_Reference = new System.Windows.Forms.TextBox();
            this.lblReference = new Infragistics.Win.Misc.UltraLabel();
            this.grpHeatSource = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblHintHeatSource = new System.Windows.Forms.Label();
            this.grpLambda = new Infragistics.Win.Misc.UltraGroupBox();
            this.editLambda = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lblLambda = new Infragistics.Win.Misc.UltraLabel();
            this.lblHintLambda = new System.Windows.Forms.Label();
            this.chkBoxAutoLettering = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.editTemperature)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.grpHeatSource)).BeginInit();
            this.grpHeatSource.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpLambda)).BeginInit();
            this.grpLambda.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editLambda)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // lblTemperature
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            this.lblTemperature.Appearance = appearance1;
            resources.ApplyResources(this.lblTemperature, "lblTemperature");
            this.lblTemperature.Name = "lblTemperature";
            // 
            // editTemperature
            // 
            this.editTemperature.BackColor = System.Drawing.Color.Transparent;
            this.editTemperature.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Temperature;
            this.editTemperature.DecimalPlaces = 3;
            this.editTemperature.LabelWidth = 40;
            resources.ApplyResources(this.editTemperature, "editTemperature");
            this.editTemperature.MaxValue = 9999D;
            this.editTemperature.MinValue = -9999D;
            this.editTemperature.Name = "editTemperature";
            this.editTemperature.Value = 1D;
            // 
            // edit_Reference
            // 
            resources.ApplyResources(this.edit_Reference, "edit_Reference");
            this.edit_Reference.Name = "edit_Reference";
            // 
            // lblReference
            // 
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            appearance2.ForceApplyResources = "FontData|";
            this.lblReference.Appearance = appearance2;
            resources.ApplyResources(this.lblReference, "lblReference");
            this.lblReference.Name = "lblReference";
            // 
            // grpHeatSource
            // 
            this.grpHeatSource.Controls.Add(this.lblHintHeatSource);
            this.grpHeatSource.Controls.Add(this.lblTemperature);
            this.grpHeatSource.Controls.Add(this.editTemperature);
            this.grpHeatSource.Controls.Add(this.edit_Reference);
            this.grpHeatSource.Controls.Add(this.lblReference);
            resources.ApplyResources(this.grpHeatSource, "grpHeatSource");
            this.grpHeatSource.Name = "grpHeatSource";
            // 
            // lblHintHeatSource
            // 
            resources.ApplyResources(this.lblHintHeatSource, "lblHintHeatSource");
            this.lblHintHeatSource.ForeColor = System.Drawing.Color.Red;
            this.lblHintHeatSource.Name = "lblHintHeatSource";
            // 
            // grpLambda
            // 
            this.grpLambda.Controls.Add(this.editLambda);
            this.grpLambda.Controls.Add(this.lblLambda);
            this.grpLambda.Controls.Add(this.lblHintLambda);
            resources.ApplyResources(this.grpLambda, "grpLambda");
            this.grpLambda.Name = "grpLambda";
            // 
            // editLambda
            // 
            this.editLambda.BackColor = System.Drawing.Color.Transparent;
            this.editLambda.DecimalPlaces = 3;
            this.editLambda.LabelWidth = 55;
            resources.ApplyResources(this.editLambda, "editLambda");
            this.editLambda.MaxValue = 500D;
            this.editLambda.Name = "editLambda";
            this.editLambda.Value = 1D;
            this.editLambda.ValueType = Brivelin.CyGUI.Controls.NumericValueType.ThermalConductivity;
            // 
            // lblLambda
            // 
            resources.ApplyResources(appearance3, "appearance3");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            appearance3.ForceApplyResources = "FontData|";
            this.lblLambda.Appearance = appearance3;
            resources.ApplyResources(this.lblLambda, "lblLambda");
            this.lblLambda.Name = "lblLambda";
            // 
            // lblHintLambda
            // 
            resources.ApplyResources(this.lblHintLambda, "lblHintLambda");
            this.lblHintLambda.ForeColor = System.Drawing.Color.Red;
            this.lblHintLambda.Name = "lblHintLambda";
            // 
            // chkBoxAutoLettering
            // 
            resources.ApplyResources(this.chkBoxAutoLettering, "chkBoxAutoLettering");
            this.chkBoxAutoLettering.Name = "chkBoxAutoLettering";
            this.chkBoxAutoLettering.UseVisualStyleBackColor = true;
            // 
            // HeatSourceElementPage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chkBoxAutoLettering);
            this.Controls.Add(this.grpLambda);
            this.Controls.Add(this.grpHeatSource);
            this.Name = "HeatSourceElementPage";
            ((System.ComponentModel.ISupportInitialize)(this.editTemperature)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.grpHeatSource)).EndInit();
            this.grpHeatSource.ResumeLayout(false);
            this.grpHeatSource.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpLambda)).EndInit();
            this.grpLambda.ResumeLayout(false);
            this.grpLambda.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editLambda)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
