/*
 * Shows the fingerprint from FingerPrint.Value() in a label when the dialog loads. It can copy
 * that text to the clipboard or open a MAPI mail popup with a recipient and subject taken from
 * resources and the fingerprint as the body.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyCore.Licensing
{
    /// <summary>
    /// Shows the fingerprint of this machine and lets the user copy it to the
    /// clipboard or send it by e-mail.
    /// </summary>
    public class MachineFingerPrint : CyDialog
    {
        #region Members

        private System.ComponentModel.IContainer components;        
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label lblFingerPrint;
        private System.Windows.Forms.Button btnCopyFingerPrint;
        private System.Windows.Forms.Button btnEmailFingerPrint;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.RichTextBox rtbInstructions;

        #endregion Members

        #region CrC

        ///  <summary>
        /// Default constructor.
        ///  </summary>
        public MachineFingerPrint()
		{
			InitializeComponent();
		}      
        
        #endregion CrC

        #region Messages

        private void OnLoad(object sender, System.EventArgs e)
        {
            // The value is read once at load. Copy and e-mail both use the label text, so they
            // send exactly what is displayed.
            lblFingerPrint.Text = FingerPrint.Value();
        }
     
        private void OnCopy(object sender, System.EventArgs e)
        {
            Clipboard.SetText(lblFingerPrint.Text);
        }

        private void OnEmail(object sender, System.EventArgs e)
        {
			// The results of AddRecipientTo and SendMailPopup are ignored, so a failed popup gives
			// no feedback here.
			MAPI mail = new MAPI();              
            
            bool hw = mail.AddRecipientTo(ResourceHelper.GetString(A.UA.L(70844)));
            
            int hm = mail.SendMailPopup(ResourceHelper.GetString(A.UA.L(70891)), lblFingerPrint.Text);
        }

        #endregion Messages

        #region Helpers

        protected override void Dispose( bool disposing )
		{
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
        /// SetChildIndex with 0, called in order, leaves rtbInstructions at the front of the
        /// z-order.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MachineFingerPrint));
            this.label1 = new System.Windows.Forms.Label();
            this.lblFingerPrint = new System.Windows.Forms.Label();
            this.btnCopyFingerPrint = new System.Windows.Forms.Button();
            this.btnEmailFingerPrint = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.rtbInstructions = new System.Windows.Forms.RichTextBox();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, A.UA.L(124227));
            this.label1.Name = A.UA.L(124227);
            // 
            // lblFingerPrint
            // 
            resources.ApplyResources(this.lblFingerPrint, A.UA.L(124252));
            this.lblFingerPrint.Name = A.UA.L(124252);
            // 
            // btnCopyFingerPrint
            // 
            resources.ApplyResources(this.btnCopyFingerPrint, A.UA.L(124277));
            this.btnCopyFingerPrint.Name = A.UA.L(124277);
            this.btnCopyFingerPrint.UseVisualStyleBackColor = true;
            this.btnCopyFingerPrint.Click += new System.EventHandler(this.OnCopy);
            // 
            // btnEmailFingerPrint
            // 
            resources.ApplyResources(this.btnEmailFingerPrint, A.UA.L(124290));
            this.btnEmailFingerPrint.Name = A.UA.L(124290);
            this.btnEmailFingerPrint.UseVisualStyleBackColor = true;
            this.btnEmailFingerPrint.Click += new System.EventHandler(this.OnEmail);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, A.UA.L(124311));
            this.label2.Name = A.UA.L(124311);
            // 
            // rtbInstructions
            // 
            this.rtbInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.rtbInstructions, A.UA.L(124324));
            this.rtbInstructions.Name = A.UA.L(124324);
            this.rtbInstructions.ReadOnly = true;
            // 
            // MachineFingerPrint
            // 
            resources.ApplyResources(this, A.UA.L(7918));
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.rtbInstructions);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.btnEmailFingerPrint);
            this.Controls.Add(this.btnCopyFingerPrint);
            this.Controls.Add(this.lblFingerPrint);
            this.Controls.Add(this.label1);
            this.Name = A.UA.L(124349);
            this.Load += new System.EventHandler(this.OnLoad);
            this.Controls.SetChildIndex(this.label1, 0);
            this.Controls.SetChildIndex(this.lblFingerPrint, 0);
            this.Controls.SetChildIndex(this.btnCopyFingerPrint, 0);
            this.Controls.SetChildIndex(this.btnEmailFingerPrint, 0);
            this.Controls.SetChildIndex(this.label2, 0);
            this.Controls.SetChildIndex(this.rtbInstructions, 0);
            this.ResumeLayout(false);

        }
        #endregion Helpers
	}
}
