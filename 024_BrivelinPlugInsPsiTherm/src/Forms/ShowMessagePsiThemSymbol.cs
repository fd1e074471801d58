/*
 * Shows a fixed message with an OK button and a check box whose state lives in the static dontShow
 * field, so every instance of this dialog shares one setting.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using System.Resources;
using Brivelin.AECPlus.Tools;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements;
using A;
namespace Brivelin.PlugIns.PsiTherm.Forms
{
 public class ShowMessagePsiThemSymbol : Form
 {
  /// <summary>
  /// Static, so the choice outlasts each dialog; it is read when a form loads and written on every
  /// change of the box.
  /// </summary>
  public  static bool dontShow;
  private System.ComponentModel.IContainer components;
  private Infragistics.Win.UltraWinEditors.UltraCheckEditor checkDontShow;
  private Button buttonOk;
  private Infragistics.Win.Misc.UltraLabel labelMessage;
  public ShowMessagePsiThemSymbol() { InitializeComponent(); }
  /// <summary>
  /// Runs on Load, after InitializeComponent has built the box, so it opens showing the stored
  /// setting.
  /// </summary>
  private void FormLoad(object sender, System.EventArgs e){checkDontShow.Checked = dontShow;}
  private void DontShowCheckedChanged(object sender, System.EventArgs e) { dontShow = checkDontShow.Checked;}
  protected override void Dispose( bool disposing )
  { if( disposing )if( components != null )components.Dispose();base.Dispose( disposing );}
  private void InitializeComponent()
  { System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ShowMessagePsiThemSymbol));
   this.checkDontShow = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();this.buttonOk = new System.Windows.Forms.Button();this.labelMessage = new Infragistics.Win.Misc.UltraLabel();
   ((System.ComponentModel.ISupportInitialize)(this.checkDontShow)).BeginInit();this.SuspendLayout();
   this.checkDontShow.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));this.checkDontShow.Location = new System.Drawing.Point(12, 109);
   this.checkDontShow.Name = TF.L(34741);this.checkDontShow.Size = new System.Drawing.Size(345, 20);this.checkDontShow.TabIndex = 0;
   this.checkDontShow.Text = TF.L(51662);this.checkDontShow.CheckedChanged += new System.EventHandler(DontShowCheckedChanged);
   this.buttonOk.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
   this.buttonOk.Location = new System.Drawing.Point(382, 106);this.buttonOk.Name = TF.L(38170);this.buttonOk.Size = new System.Drawing.Size(75, 23);
   this.buttonOk.TabIndex = 1;this.buttonOk.Text = TF.L(51731); this.buttonOk.UseVisualStyleBackColor = true;
   this.labelMessage.Font = new Font(TF.L(33984), 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((Byte)(0)));
   this.labelMessage.Location = new System.Drawing.Point(13, 13);this.labelMessage.Name = TF.L(35943);
   this.labelMessage.Size = new System.Drawing.Size(444, 83);this.labelMessage.TabIndex = 2;
   this.labelMessage.Text = resources.GetString(TF.L(51744));
   this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);this.AutoScaleMode = ((AutoScaleMode)((AutoScaleMode.Font)));
   this.ClientSize = new System.Drawing.Size(460, 137);
   this.Controls.Add(this.labelMessage);this.Controls.Add(this.buttonOk);this.Controls.Add(this.checkDontShow);this.MaximizeBox = false;this.MinimizeBox = false;
   this.Name = TF.L(51777);this.ShowIcon = false;
   this.Text = TF.L(51826);this.Load += new System.EventHandler(FormLoad);((System.ComponentModel.ISupportInitialize)(this.checkDontShow)).EndInit();
   this.ResumeLayout(false); } } }
