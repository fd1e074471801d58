/*
 * Designer-generated layout that creates the drop-down button and its popup container, loads
 * appearance from resources, and wires the button's Click and the popup's Opening handlers.
 */
namespace Brivelin.CyCore.Graphics3D {
    
    
    partial class VisuMaterialSelector {
        
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        
        #region Component Designer generated code
        
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(VisuMaterialSelector));
            this.ultraDropDownButton = new Infragistics.Win.Misc.UltraDropDownButton();
            this.ultraPopupControlContainer = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.SuspendLayout();
            // 
            // ultraDropDownButton
            // 
            this.ultraDropDownButton.AccessibleDescription = resources.GetString("ultraDropDownButton.AccessibleDescription");
            this.ultraDropDownButton.AccessibleName = resources.GetString("ultraDropDownButton.AccessibleName");
            this.ultraDropDownButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("ultraDropDownButton.Anchor")));
            this.ultraDropDownButton.AutoSize = ((bool)(resources.GetObject("ultraDropDownButton.AutoSize")));
            this.ultraDropDownButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ultraDropDownButton.BackgroundImage")));
            this.ultraDropDownButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("ultraDropDownButton.Dock")));
            this.ultraDropDownButton.Enabled = ((bool)(resources.GetObject("ultraDropDownButton.Enabled")));
            this.ultraDropDownButton.Font = ((System.Drawing.Font)(resources.GetObject("ultraDropDownButton.Font")));
            this.ultraDropDownButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("ultraDropDownButton.ImeMode")));
            this.ultraDropDownButton.Location = ((System.Drawing.Point)(resources.GetObject("ultraDropDownButton.Location")));
            this.ultraDropDownButton.Name = "ultraDropDownButton";
            this.ultraDropDownButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("ultraDropDownButton.RightToLeft")));
            this.ultraDropDownButton.Size = ((System.Drawing.Size)(resources.GetObject("ultraDropDownButton.Size")));
            this.ultraDropDownButton.TabIndex = ((int)(resources.GetObject("ultraDropDownButton.TabIndex")));
            this.ultraDropDownButton.Text = resources.GetString("ultraDropDownButton.Text");
            this.ultraDropDownButton.Visible = ((bool)(resources.GetObject("ultraDropDownButton.Visible")));
            this.ultraDropDownButton.WrapText = false;
            this.ultraDropDownButton.Click += new System.EventHandler(this.ultraDropDownButton_Click);
            // 
            // ultraPopupControlContainer
            // 
            this.ultraPopupControlContainer.Opening += new System.ComponentModel.CancelEventHandler(this.ultraPopupControlContainer_Opening);
            // 
            // VisuMaterialSelector
            // 
            this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
            this.AccessibleName = resources.GetString("$this.AccessibleName");
            this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
            this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
            this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
            this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
            this.Controls.Add(this.ultraDropDownButton);
            this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
            this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
            this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
            this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
            this.Name = "VisuMaterialSelector";
            this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
            this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraDropDownButton ultraDropDownButton;
        private Infragistics.Win.Misc.UltraPopupControlContainer ultraPopupControlContainer;
    }
}
