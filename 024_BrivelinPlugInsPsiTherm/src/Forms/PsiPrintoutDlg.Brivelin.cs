/*
 * Lays out the print options dialog. There are three check boxes for which sections to print, a
 * start-number editor (whole numbers, at most 1999, starting at 1), a page-unit text box, and a
 * print button.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
   partial class PsiPrintoutDlg
   {
      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiPrintoutDlg));
         Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
         this._ultraCheckEditor1 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
         this._ultraCheckEditor2 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
         this._ultraCheckEditor3 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
         this._ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
         this._ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
         this._ultraTextEditor2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
         this._numericEditor1 = new Brivelin.CyGUI.Controls.NumericEditor();
         this._ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraButton1 = new Infragistics.Win.Misc.UltraButton();
         ((System.ComponentModel.ISupportInitialize)(this._ultraCheckEditor1)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this._ultraCheckEditor2)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this._ultraCheckEditor3)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox1)).BeginInit();
         this._ultraGroupBox1.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox2)).BeginInit();
         this._ultraGroupBox2.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._ultraTextEditor2)).BeginInit();
         ((System.ComponentModel.ISupportInitialize)(this._numericEditor1)).BeginInit();
         this.SuspendLayout();
         // 
         // _ultraCheckEditor1
         // 
         resources.ApplyResources(this._ultraCheckEditor1, "_ultraCheckEditor1");
         this._ultraCheckEditor1.Name = "_ultraCheckEditor1";
         // 
         // _ultraCheckEditor2
         // 
         resources.ApplyResources(this._ultraCheckEditor2, "_ultraCheckEditor2");
         this._ultraCheckEditor2.Name = "_ultraCheckEditor2";
         // 
         // _ultraCheckEditor3
         // 
         resources.ApplyResources(this._ultraCheckEditor3, "_ultraCheckEditor3");
         this._ultraCheckEditor3.Name = "_ultraCheckEditor3";
         // 
         // _ultraGroupBox1
         // 
         this._ultraGroupBox1.Controls.Add(this._ultraCheckEditor1);
         this._ultraGroupBox1.Controls.Add(this._ultraCheckEditor3);
         this._ultraGroupBox1.Controls.Add(this._ultraCheckEditor2);
         resources.ApplyResources(this._ultraGroupBox1, "_ultraGroupBox1");
         this._ultraGroupBox1.Name = "_ultraGroupBox1";
         // 
         // _ultraGroupBox2
         // 
         this._ultraGroupBox2.Controls.Add(this._ultraTextEditor2);
         this._ultraGroupBox2.Controls.Add(this._numericEditor1);
         this._ultraGroupBox2.Controls.Add(this._ultraLabel2);
         this._ultraGroupBox2.Controls.Add(this._ultraLabel1);
         resources.ApplyResources(this._ultraGroupBox2, "_ultraGroupBox2");
         this._ultraGroupBox2.Name = "_ultraGroupBox2";
         // 
         // _ultraTextEditor2
         // 
         resources.ApplyResources(this._ultraTextEditor2, "_ultraTextEditor2");
         this._ultraTextEditor2.Name = "_ultraTextEditor2";
         // 
         // _numericEditor1
         // 
         this._numericEditor1.BackColor = System.Drawing.Color.Transparent;
         this._numericEditor1.DecimalPlaces = 0;
         this._numericEditor1.LabelWidth = 40;
         resources.ApplyResources(this._numericEditor1, "_numericEditor1");
         this._numericEditor1.MaxValue = 1999;
         this._numericEditor1.Name = "_numericEditor1";
         this._numericEditor1.Value = 1;
         // 
         // _ultraLabel2
         // 
         resources.ApplyResources(appearance1, "appearance1");
         resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
         appearance1.ForceApplyResources = "appearance1";
         this._ultraLabel2.Appearance = appearance1;
         resources.ApplyResources(this._ultraLabel2, "_ultraLabel2");
         this._ultraLabel2.Name = "_ultraLabel2";
         // 
         // _ultraLabel1
         // 
         resources.ApplyResources(appearance3, "appearance3");
         resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
         appearance3.ForceApplyResources = "appearance1";
         this._ultraLabel1.Appearance = appearance3;
         resources.ApplyResources(this._ultraLabel1, "_ultraLabel1");
         this._ultraLabel1.Name = "_ultraLabel1";
         // 
         // _ultraButton1
         // 
         resources.ApplyResources(this._ultraButton1, "_ultraButton1");
         this._ultraButton1.Name = "_ultraButton1";
         this._ultraButton1.Click += new System.EventHandler(this._ultraButton1_Click);
         // 
         // PsiPrintoutDlg
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Controls.Add(this._ultraButton1);
         this.Controls.Add(this._ultraGroupBox2);
         this.Controls.Add(this._ultraGroupBox1);
         this.MaximizeBox = false;
         this.MinimizeBox = false;
         this.Name = "PsiPrintoutDlg";
         this.ShowIcon = false;
         this.Load += new System.EventHandler(this.PsiPrintoutDlg_Load);
         ((System.ComponentModel.ISupportInitialize)(this._ultraCheckEditor1)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this._ultraCheckEditor2)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this._ultraCheckEditor3)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox1)).EndInit();
         this._ultraGroupBox1.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox2)).EndInit();
         this._ultraGroupBox2.ResumeLayout(false);
         this._ultraGroupBox2.PerformLayout();
         ((System.ComponentModel.ISupportInitialize)(this._ultraTextEditor2)).EndInit();
         ((System.ComponentModel.ISupportInitialize)(this._numericEditor1)).EndInit();
         this.ResumeLayout(false);

      }

      /// <summary>
      /// Stays false unless the print button is clicked, so closing the dialog any other way leaves
      /// it false.
      /// </summary>
      private bool _continueToPrint;

      private IContainer components = null;

      private UltraCheckEditor _ultraCheckEditor1;
      private UltraCheckEditor _ultraCheckEditor2;
      private UltraCheckEditor _ultraCheckEditor3;
      private UltraGroupBox _ultraGroupBox1;
      private UltraGroupBox _ultraGroupBox2;
      private UltraLabel _ultraLabel2;
      private UltraLabel _ultraLabel1;
      private UltraButton _ultraButton1;
      private CyGUI.Controls.NumericEditor _numericEditor1;
      private UltraTextEditor _ultraTextEditor2;

   }
}
