/*
 * Provides a dialog page that edits only the marker colour of Point2DProperties through a colour
 * selector. UpdateDialogData copies the colour from the data into the selector or back again,
 * guarded by updatingDialogData against re-entry. Each selector change is forwarded to
 * OnDialogPageChanged.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Controls.ColorSelection;

namespace Brivelin.PlugIns.Graphics2D
{
    /// <summary>
    /// Dialog Page for Point2D properties.
    /// </summary>
    public class Point2DPropertyPage : CyUserDialogPage
    {
        private System.Windows.Forms.GroupBox PropertiesGroup;
        private Brivelin.CyGUI.Controls.ColorSelection.ColorSelector PropColorSelector;
        private System.Windows.Forms.Label labelPropertiesColor;
        private System.ComponentModel.Container components = null;

        public Point2DPropertyPage()
        {
            this.InitializeComponent();

            // Subscribed after InitializeComponent, so the designer's initial white colour raises
            // no page change.
            this.PropColorSelector.ColorChanged += new EventHandler(this.OnColorSelectorChanged);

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
        /// False fills the selector from the data and true writes it back. Data other than
        /// Point2DProperties returns DataTypeInvalid, and a nested call during a transfer returns
        /// NoOperation.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if(updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }

            Point2DProperties props = this.Data as Point2DProperties;
            if (props == null)
            {
                return UpdateDialogDataResult.DataTypeInvalid;
            }
            updatingDialogData = true;
            UpdateDialogDataResult result;

            if (!updateDialogData)
            {
                this.PropColorSelector.Color = props.MarkerProps.MarkerColor;

                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                props.MarkerProps.MarkerColor = this.PropColorSelector.Color;

                result = UpdateDialogDataResult.DataValidated;
            }
            updatingDialogData = false;

            return result;
        }
        /// <summary>
        /// Wraps the selector's event args in a change notice whose reason is Unknown.
        /// </summary>
        private void OnColorSelectorChanged(object sender, EventArgs e)
        {
            OnDialogPageChanged(sender, new CyDialogChangeEventArgs(DialogChangeReason.Unknown, e));
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Point2DPropertyPage));
            this.PropertiesGroup = new System.Windows.Forms.GroupBox();
            this.PropColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
            this.labelPropertiesColor = new System.Windows.Forms.Label();
            this.PropertiesGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // PropertiesGroup
            // 
            this.PropertiesGroup.Controls.Add(this.PropColorSelector);
            this.PropertiesGroup.Controls.Add(this.labelPropertiesColor);
            resources.ApplyResources(this.PropertiesGroup, "PropertiesGroup");
            this.PropertiesGroup.Name = "PropertiesGroup";
            this.PropertiesGroup.TabStop = false;
            // 
            // PropColorSelector
            // 
            this.PropColorSelector.Color = System.Drawing.Color.White;
            resources.ApplyResources(this.PropColorSelector, "PropColorSelector");
            this.PropColorSelector.Name = "PropColorSelector";
            // 
            // labelPropertiesColor
            // 
            resources.ApplyResources(this.labelPropertiesColor, "labelPropertiesColor");
            this.labelPropertiesColor.Name = "labelPropertiesColor";
            // 
            // Point2DPropertyPage
            // 
            this.Controls.Add(this.PropertiesGroup);
            this.Name = "textLinkPropertyPage";
            resources.ApplyResources(this, "$this");
            this.PropertiesGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
