/*
 * Lays out the template-choice dialog: three group boxes, each holding a description label, a
 * file-name label and a button that picks another template, plus a button that resets all three to
 * their defaults and an OK button. Text, sizes and positions come from the form's resource file.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
   partial class PsiPrintoutChoseTemplate
   {
      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      /// <summary>
      /// Each click handler and the Load handler are wired here. The OK button has no handler; it
      /// only closes the dialog with DialogResult.OK.
      /// </summary>
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiPrintoutChoseTemplate));
         Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
         Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
         this._ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
         this._ultraButton1 = new Infragistics.Win.Misc.UltraButton();
         this._ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
         this._ultraButton5 = new Infragistics.Win.Misc.UltraButton();
         this._ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraGroupBox4 = new Infragistics.Win.Misc.UltraGroupBox();
         this._ultraButton6 = new Infragistics.Win.Misc.UltraButton();
         this._ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraLabel9 = new Infragistics.Win.Misc.UltraLabel();
         this._ultraButton4 = new Infragistics.Win.Misc.UltraButton();
         this._ultraButton7 = new Infragistics.Win.Misc.UltraButton();
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox1)).BeginInit();
         this._ultraGroupBox1.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox3)).BeginInit();
         this._ultraGroupBox3.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox4)).BeginInit();
         this._ultraGroupBox4.SuspendLayout();
         this.SuspendLayout();
         // 
         // _ultraGroupBox1
         // 
         this._ultraGroupBox1.Controls.Add(this._ultraButton1);
         this._ultraGroupBox1.Controls.Add(this._ultraLabel5);
         this._ultraGroupBox1.Controls.Add(this._ultraLabel4);
         resources.ApplyResources(this._ultraGroupBox1, "_ultraGroupBox1");
         this._ultraGroupBox1.Name = "_ultraGroupBox1";
         // 
         // _ultraButton1
         // 
         resources.ApplyResources(this._ultraButton1, "_ultraButton1");
         this._ultraButton1.Name = "_ultraButton1";
         this._ultraButton1.Click += new System.EventHandler(this._ultraButton1_Click);
         // 
         // _ultraLabel5
         // 
         appearance1.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacterWithLineLimit;
         resources.ApplyResources(appearance1, "appearance1");
         resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
         appearance1.ForceApplyResources = "appearance1";
         this._ultraLabel5.Appearance = appearance1;
         resources.ApplyResources(this._ultraLabel5, "_ultraLabel5");
         this._ultraLabel5.Name = "_ultraLabel5";
         // 
         // _ultraLabel4
         // 
         resources.ApplyResources(appearance4, "appearance4");
         resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
         appearance4.ForceApplyResources = "appearance1";
         this._ultraLabel4.Appearance = appearance4;
         resources.ApplyResources(this._ultraLabel4, "_ultraLabel4");
         this._ultraLabel4.Name = "_ultraLabel4";
         // 
         // _ultraGroupBox3
         // 
         this._ultraGroupBox3.Controls.Add(this._ultraButton5);
         this._ultraGroupBox3.Controls.Add(this._ultraLabel7);
         this._ultraGroupBox3.Controls.Add(this._ultraLabel6);
         resources.ApplyResources(this._ultraGroupBox3, "_ultraGroupBox3");
         this._ultraGroupBox3.Name = "_ultraGroupBox3";
         // 
         // _ultraButton5
         // 
         resources.ApplyResources(this._ultraButton5, "_ultraButton5");
         this._ultraButton5.Name = "_ultraButton5";
         this._ultraButton5.Click += new System.EventHandler(this._ultraButton5_Click);
         // 
         // _ultraLabel7
         // 
         appearance6.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacterWithLineLimit;
         resources.ApplyResources(appearance6, "appearance6");
         resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
         appearance6.ForceApplyResources = "appearance1";
         this._ultraLabel7.Appearance = appearance6;
         resources.ApplyResources(this._ultraLabel7, "_ultraLabel7");
         this._ultraLabel7.Name = "_ultraLabel7";
         // 
         // _ultraLabel6
         // 
         resources.ApplyResources(appearance2, "appearance2");
         resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
         appearance2.ForceApplyResources = "appearance1";
         this._ultraLabel6.Appearance = appearance2;
         resources.ApplyResources(this._ultraLabel6, "_ultraLabel6");
         this._ultraLabel6.Name = "_ultraLabel6";
         // 
         // _ultraGroupBox4
         // 
         this._ultraGroupBox4.Controls.Add(this._ultraButton6);
         this._ultraGroupBox4.Controls.Add(this._ultraLabel8);
         this._ultraGroupBox4.Controls.Add(this._ultraLabel9);
         resources.ApplyResources(this._ultraGroupBox4, "_ultraGroupBox4");
         this._ultraGroupBox4.Name = "_ultraGroupBox4";
         // 
         // _ultraButton6
         // 
         resources.ApplyResources(this._ultraButton6, "_ultraButton6");
         this._ultraButton6.Name = "_ultraButton6";
         this._ultraButton6.Click += new System.EventHandler(this._ultraButton6_Click);
         // 
         // _ultraLabel8
         // 
         appearance3.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacterWithLineLimit;
         resources.ApplyResources(appearance3, "appearance3");
         resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
         appearance3.ForceApplyResources = "appearance1";
         this._ultraLabel8.Appearance = appearance3;
         resources.ApplyResources(this._ultraLabel8, "_ultraLabel8");
         this._ultraLabel8.Name = "_ultraLabel8";
         // 
         // _ultraLabel9
         // 
         resources.ApplyResources(appearance5, "appearance5");
         resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
         appearance5.ForceApplyResources = "appearance1";
         this._ultraLabel9.Appearance = appearance5;
         resources.ApplyResources(this._ultraLabel9, "_ultraLabel9");
         this._ultraLabel9.Name = "_ultraLabel9";
         // 
         // _ultraButton4
         // 
         this._ultraButton4.DialogResult = System.Windows.Forms.DialogResult.OK;
         resources.ApplyResources(this._ultraButton4, "_ultraButton4");
         this._ultraButton4.Name = "_ultraButton4";
         // 
         // _ultraButton7
         // 
         resources.ApplyResources(this._ultraButton7, "_ultraButton7");
         this._ultraButton7.Name = "_ultraButton7";
         this._ultraButton7.Click += new System.EventHandler(this._ultraButton7_Click);
         // 
         // PsiPrintoutChoseTemplate
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Controls.Add(this._ultraButton7);
         this.Controls.Add(this._ultraButton4);
         this.Controls.Add(this._ultraGroupBox4);
         this.Controls.Add(this._ultraGroupBox3);
         this.Controls.Add(this._ultraGroupBox1);
         this.MaximizeBox = false;
         this.MinimizeBox = false;
         this.Name = "PsiPrintoutChoseTemplate";
         this.ShowIcon = false;
         this.Load += new System.EventHandler(this.PsiPrintoutChoseTemplate_Load);
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox1)).EndInit();
         this._ultraGroupBox1.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox3)).EndInit();
         this._ultraGroupBox3.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox4)).EndInit();
         this._ultraGroupBox4.ResumeLayout(false);
         this.ResumeLayout(false);

      }

      private IContainer components = null;

      /// <summary>
      /// The dialog's own copy of the settings. The event handlers change it in place, and the
      /// PsiDetailProps property returns it.
      /// </summary>
      private PsiDetailProperties _psiDetailProps;

      private UltraGroupBox _ultraGroupBox1;
      private UltraLabel _ultraLabel5;
      private UltraLabel _ultraLabel4;
      private UltraButton _ultraButton1;
      private UltraGroupBox _ultraGroupBox3;
      private UltraButton _ultraButton5;
      private UltraLabel _ultraLabel7;
      private UltraLabel _ultraLabel6;
      private UltraGroupBox _ultraGroupBox4;
      private UltraButton _ultraButton6;
      private UltraLabel _ultraLabel8;
      private UltraLabel _ultraLabel9;
      private UltraButton _ultraButton4;
      private UltraButton _ultraButton7;

   }
}
