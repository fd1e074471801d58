/*
 * Dialog page that shows and edits a super element's settings: mesh density, the hole flag, the
 * Window4108 flag, and either the material's thermal conductivity or separate orthotropic X and Y
 * conductivities. UpdateDialogData moves values between the controls and the
 * SuperElementBaseProperties held in Data, in either direction. The shared updatingDialogData flag
 * makes any call made while the controls are being filled stop early. OnInitDialogPage fills the
 * hole checkbox and the material selector. OnValueChanged copies conductivity and fill styles from
 * the first material and then refreshes the controls.
 */
#region Using directives...
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Materials;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PrilaZo;
using Infragistics.Win;
using Brivelin.CyGUI.Controls;
#endregion Us

namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
	/// <summary>
	/// class SuperElementPage
	/// </summary>
    public class SuperElementPage : CyUserDialogPage
    {
        #region members...

        /// <summary>
        /// Material picker, initialized with properties.Materials at index 0, or disabled when that
        /// list is empty.
        /// </summary>
        private AECMaterialSelectorExt materialSelector;
        private System.ComponentModel.IContainer components;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor checkWindow4108;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        /// <summary>
        /// Holds four items with data values 0 to 3. Its CheckedIndex is cast directly to and from
        /// eSuperEleMeshDensity, so the item order must match that enum's order.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraOptionSet meshOptionSet;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbIsHole;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        /// <summary>
        /// Y conductivity editor with three decimals and a maximum of 500. It is enabled only while
        /// the properties are orthotropic.
        /// </summary>
        private NumericEditor numEleConductivityY;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private System.Windows.Forms.CheckBox checkOrthotropic;
        private NumericEditor numEleConductivity;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;

        #region lctr


        #endregion Members

        #endregion Members

        #region event handlers...

        private void OnInitDialog(object sender, CyInitDialogEventArgs e)
        {
        }

        private void OnPageLoad(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Resets the element to its first material: LambdaMaterial and LambdaY both take that
        /// material's thermal conductivity, orthotropy is switched off, fill styles are copied, and
        /// the controls are refreshed from the properties.
        /// </summary>
        private void OnValueChanged(object sender, EventArgs e)
        {
            try
            {
                SuperElementBaseProperties properties = Data as SuperElementBaseProperties;

                if (properties == null)
                {
                    return;
                }

                // Relies on Materials having a first entry that is an AECMaterial. Any exception
                // leaves the method before the controls are refreshed, and the assignments already
                // made remain.
                AECMaterial mat = properties.Materials[0] as AECMaterial;
                properties.LambdaMaterial = mat.ThermalConductivity;
                properties.LambdaY = mat.ThermalConductivity;
                // The properties receive the material's schematic fill style, while the matching
                // dialog object below receives the plain FillStyle.
                properties.FillProps.CopyValuesFrom(mat.FillStyleSchematicRep);

                // a new edf should be imported (for a new setup)
                properties.IsOrthotropic = false;

                // Only the first Filled2DProperties found among the dialog data objects is
                // updated, because the loop breaks right after it.
                foreach (Object o in properties.DialogDataObjects)
                {
                    Filled2DProperties filled2DProperties = o as Filled2DProperties;
                    if (filled2DProperties != null)
                    {
                        filled2DProperties.FillProps.CopyValuesFrom(mat.FillStyle);
                        break;
                    }
                }

                // Passing false pulls the reset properties into the controls. The editors then
                // show LambdaMaterial and are disabled.
                UpdateDialogData(false);
            }
            catch
            {
            }
        }

        // Provide an area for the material selector to draw into.
        private void GetMaterialPreviewDataHandler(object sender, AECMaterialSelectorExt.ObjectEventArgs e)
        {
            try
            {
                SuperElementBaseProperties properties = Data as SuperElementBaseProperties;

                if (properties == null)
                {
                    return;
                }

                ISuperElement superElement = properties.Parent as ISuperElement;
                if (superElement != null)
                {
                    // The preview area is the first contour of the element's first bounding
                    // polygon. A failure, such as an empty list, sets Arguments to null; a parent
                    // that is not an ISuperElement leaves Arguments unchanged.
                    e.Arguments = superElement.BoundPolys[0].Contours[0];
                }
            }
            catch
            {
                e.Arguments = null;
            }
            
        }

        #endregion event handlers

		#region overridden methods...

        /// <summary>
        /// Handle the initialization of the page - display the current properties of the SuperElement...
        /// </summary>
        /// <param name="sender">event sender</param>
        /// <param name="e">event argument</param>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            // Starts disabled. UpdateDialogData later sets both conductivity editors from
            // IsOrthotropic.
            numEleConductivity.Enabled = false;

            SuperElementBaseProperties properties = Data as SuperElementBaseProperties;

            if (properties == null)
            {
                return;
            }

            cbIsHole.Checked = properties.IsHole;

            // Fill Material type combobox...
            if (properties.Materials.Count > 0)
            {
                materialSelector.InitializeSelection(properties.Materials, 0);
            }
            else
            {
                materialSelector.Enabled = false;
            }

            // this removes the "(20x20)" text from the button bar since we don't have
            // defined mesh sizes for modules, and can use user defined mesh sizes
            if (properties.IsModule)
            {
                foreach (Infragistics.Win.ValueListItem item in meshOptionSet.Items)
                {
                    // Keeps the text before the first '('. Split always returns at least one
                    // element, so "Text (20x20)" becomes "Text " with its trailing space, and text
                    // without '(' stays as it is.
                    string[] splits = item.DisplayText.Split(new Char[] { '(' });
                    if (splits.Length > 0)
                    {
                        item.DisplayText = splits[0];
                    }
                }

            }
            // Call Base
            base.OnInitDialogPage(sender, e);
        }

        /// <summary>
        /// With false it copies properties into the controls and returns UPDATED. With true it
        /// writes the controls back and returns UPDATED_AND_APPLIED. Missing properties give
        /// ACCEPTED; a nested call or an exception gives QUIT.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // Do not discard changes
                if(updatingDialogData)
                {
                    // A call made while the controls are being filled returns here, so the partly
                    // filled controls are never written back.
                    return UpdateDialogDataResult.QUIT;
                }

                SuperElementBaseProperties properties = Data as SuperElementBaseProperties;

                if(properties == null)
                {
                    return UpdateDialogDataResult.ACCEPTED;
                }

                UpdateDialogDataResult retVal = UpdateDialogDataResult.QUIT;

                // Transfer data
                if(!updateDialogData)
                {
                    // Set before any control value changes, so a nested call stops at the guard
                    // above.
                    updatingDialogData = true;

                    // The cast relies on the option items matching the eSuperEleMeshDensity
                    // values.
                    meshOptionSet.CheckedIndex = (int)properties.MeshDensity;
                    cbIsHole.Checked = properties.IsHole;
                    checkWindow4108.Checked = properties.IsWindow4108;

                    checkOrthotropic.Checked = properties.IsOrthotropic;
                    if (properties.IsOrthotropic)
                    {
                        numEleConductivity.Value = properties.Lambda;
                        numEleConductivityY.Value = properties.LambdaY;
                    }
                    else
                    {
                        // A non-orthotropic element shows the material value in both editors:
                        // LambdaMaterial 0.035 shows 0.035 for X and for Y.
                        numEleConductivity.Value = properties.LambdaMaterial;
                        numEleConductivityY.Value = properties.LambdaMaterial;
                    }

                    retVal = UpdateDialogDataResult.UPDATED;
                }
                else // Update backing store
                {
                    properties.MeshDensity = (eSuperEleMeshDensity)meshOptionSet.CheckedIndex;
                    properties.IsHole = cbIsHole.Checked;
                    properties.IsWindow4108 = checkWindow4108.Checked;

                    properties.IsOrthotropic = checkOrthotropic.Checked;

                    // Lambda and LambdaY are written only when orthotropic is checked; otherwise
                    // the stored values are kept.
                    if (checkOrthotropic.Checked)
                    {
                        properties.Lambda = numEleConductivity.Value;
                        properties.LambdaY = numEleConductivityY.Value;
                    }

                    retVal = UpdateDialogDataResult.UPDATED_AND_APPLIED;
                }
        
                // Enabled follows the stored flag, which the write-back branch has just taken from
                // the checkbox.
                numEleConductivity.Enabled = properties.IsOrthotropic;
                numEleConductivityY.Enabled = properties.IsOrthotropic;
                updatingDialogData = false;

                return retVal;
            }
            catch (Exception ex)
            {
                // Cleared here too, so a failed call does not block every later transfer. Only the
                // stack trace is logged.
                updatingDialogData = false;
                Logging.Log(this, ex.StackTrace, LoggingType.DEBUG);
                return UpdateDialogDataResult.QUIT;
            }        
        }

        #endregion Overridden methods

        #region IDispose stuff...
        /// <summary>
        ///  Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Designer components are disposed only on explicit disposal, not during finalization.
            if(disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }
        #endregion IDispose stuff

		#region Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SuperElementPage));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.checkWindow4108 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.meshOptionSet = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.cbIsHole = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.numEleConductivityY = new NumericEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.checkOrthotropic = new System.Windows.Forms.CheckBox();
            this.numEleConductivity = new NumericEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.checkWindow4108)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.meshOptionSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbIsHole)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEleConductivityY)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEleConductivity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // checkWindow4108
            // 
            resources.ApplyResources(this.checkWindow4108, "checkWindow4108");
            this.checkWindow4108.Name = "checkWindow4108";
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.meshOptionSet);
            this.ultraGroupBox1.Controls.Add(this.cbIsHole);
            resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            // 
            // meshOptionSet
            // 
            this.meshOptionSet.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched;
            valueListItem1.DataValue = "0";
            resources.ApplyResources(valueListItem1, "resource1");
            valueListItem1.ForceApplyResources = "";
            valueListItem2.DataValue = "1";
            resources.ApplyResources(valueListItem2, "resource2");
            valueListItem2.ForceApplyResources = "";
            valueListItem3.DataValue = "2";
            resources.ApplyResources(valueListItem3, "resource3");
            valueListItem3.ForceApplyResources = "";
            valueListItem4.DataValue = "3";
            resources.ApplyResources(valueListItem4, "resource4");
            valueListItem4.ForceApplyResources = "";
            this.meshOptionSet.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4});
            resources.ApplyResources(this.meshOptionSet, "meshOptionSet");
            this.meshOptionSet.Name = "meshOptionSet";
            // 
            // cbIsHole
            // 
            resources.ApplyResources(this.cbIsHole, "cbIsHole");
            this.cbIsHole.Name = "cbIsHole";
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.numEleConductivityY);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel1);
            this.ultraGroupBox2.Controls.Add(this.checkOrthotropic);
            this.ultraGroupBox2.Controls.Add(this.numEleConductivity);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel2);
            resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            // 
            // numEleConductivityY
            // 
            this.numEleConductivityY.BackColor = System.Drawing.Color.Transparent;
            this.numEleConductivityY.DecimalPlaces = 3;
            this.numEleConductivityY.LabelWidth = 55;
            resources.ApplyResources(this.numEleConductivityY, "numEleConductivityY");
            this.numEleConductivityY.MaxValue = 500F;
            this.numEleConductivityY.Name = "numEleConductivityY";
            this.numEleConductivityY.Value = 1F;
            this.numEleConductivityY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.ThermalConductivity;
            // 
            // ultraLabel1
            // 
            resources.ApplyResources(appearance3, "appearance3");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            appearance3.ForceApplyResources = "";
            this.ultraLabel1.Appearance = appearance3;
            resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
            this.ultraLabel1.Name = "ultraLabel1";
            // 
            // checkOrthotropic
            // 
            resources.ApplyResources(this.checkOrthotropic, "checkOrthotropic");
            this.checkOrthotropic.Name = "checkOrthotropic";
            this.checkOrthotropic.UseVisualStyleBackColor = true;
            // 
            // numEleConductivity
            // 
            this.numEleConductivity.BackColor = System.Drawing.Color.Transparent;
            this.numEleConductivity.DecimalPlaces = 3;
            this.numEleConductivity.LabelWidth = 55;
            resources.ApplyResources(this.numEleConductivity, "numEleConductivity");
            this.numEleConductivity.MaxValue = 500F;
            this.numEleConductivity.Name = "numEleConductivity";
            this.numEleConductivity.Value = 1F;
            this.numEleConductivity.ValueType = Brivelin.CyGUI.Controls.NumericValueType.ThermalConductivity;
            // 
            // ultraLabel2
            // 
            resources.ApplyResources(appearance4, "appearance4");
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            appearance4.ForceApplyResources = "";
            this.ultraLabel2.Appearance = appearance4;
            resources.ApplyResources(this.ultraLabel2, "ultraLabel2");
            this.ultraLabel2.Name = "ultraLabel2";
            // 
            // SuperElementPage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.checkWindow4108);
            this.Controls.Add(this.ultraGroupBox1);
            this.Controls.Add(this.ultraGroupBox2);
            this.Name = "SuperElementPage";
            this.Load += new System.EventHandler(this.OnPageLoad);
            this.InitDialogPage += new Brivelin.CyGUI.Base.CyInitDialogEventHandler(this.OnInitDialog);
            ((System.ComponentModel.ISupportInitialize)(this.checkWindow4108)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.meshOptionSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbIsHole)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            this.ultraGroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEleConductivityY)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numEleConductivity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion Designer generated code
    }
}
