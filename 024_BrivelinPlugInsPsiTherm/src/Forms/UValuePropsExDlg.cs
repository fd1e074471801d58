/*
 * Dialog with four numeric boxes for an offset, a length and two widths, each exposed as a double
 * property that reads or writes the box's Value directly. Every box starts at 1, is capped at 9999
 * and uses the Factor value type, while labels and layout come from the form's resources.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.AECPlus.Tools;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using System.Resources;
using A;
namespace Brivelin.PlugIns.PsiTherm.Forms
{
 public class UValuePropsExDlg : CyDialog
 {
  private System.ComponentModel.IContainer components;
  private Infragistics.Win.Misc.UltraGroupBox groupBox;
  private Infragistics.Win.Misc.UltraLabel label1;
  private BatiNumericBox numLength;
  private Infragistics.Win.Misc.UltraLabel label2;
  private Infragistics.Win.Misc.UltraLabel label3;
  private BatiNumericBox numWidth2;
  private BatiNumericBox numWidth1;
  private Infragistics.Win.Misc.UltraLabel label4;
  private BatiNumericBox numOffset;
  /// <summary>
  /// Nothing is buffered: these properties go straight to the boxes, so they work only once the
  /// constructor's InitializeComponent call has created them.
  /// </summary>
  public double Offs {get { return numOffset.Value; } set { numOffset.Value = value; } }
  public double Len1 {get { return numLength.Value; } set { numLength.Value = value; } }
  public double W1 {get { return numWidth1.Value; } set { numWidth1.Value = value; } }
  public double W2 {get { return numWidth2.Value; } set {numWidth2.Value = value;} }
  public UValuePropsExDlg() : base(0) { InitializeComponent();}
  private void FormLoad(object sender, System.EventArgs e){}
  protected override void Dispose( bool disposing ){if( disposing )if( this.components != null )this.components.Dispose();base.Dispose( disposing );}
  private void InitializeComponent()
  {Infragistics.Win.Appearance appearance1=new Infragistics.Win.Appearance();System.ComponentModel.ComponentResourceManager resources=new System.ComponentModel.ComponentResourceManager(typeof(UValuePropsExDlg));
this.groupBox = new Infragistics.Win.Misc.UltraGroupBox();Infragistics.Win.Appearance appearance2=new Infragistics.Win.Appearance();
   this.label1 = new Infragistics.Win.Misc.UltraLabel();this.numLength = new Brivelin.AECPlus.Tools.BatiNumericBox();
   Infragistics.Win.Appearance appearance3=new Infragistics.Win.Appearance();this.label2 = new Infragistics.Win.Misc.UltraLabel();
   Infragistics.Win.Appearance appearance4=new Infragistics.Win.Appearance();this.label3 = new Infragistics.Win.Misc.UltraLabel();
   this.label4 = new Infragistics.Win.Misc.UltraLabel();
   this.numOffset = new BatiNumericBox();this.numWidth2 = new BatiNumericBox();this.numWidth1 = new BatiNumericBox();
   ((System.ComponentModel.ISupportInitialize)(this.groupBox)).BeginInit();this.groupBox.SuspendLayout();
   ((System.ComponentModel.ISupportInitialize)(this.numLength)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.numOffset)).BeginInit();
   ((System.ComponentModel.ISupportInitialize)(this.numWidth2)).BeginInit();((System.ComponentModel.ISupportInitialize)(this.numWidth1)).BeginInit();
   this.SuspendLayout();
   this.groupBox.Controls.Add(this.label1);this.groupBox.Controls.Add(this.numLength);this.groupBox.Controls.Add(this.label2);this.groupBox.Controls.Add(this.label3);this.groupBox.Controls.Add(this.label4);
   this.groupBox.Controls.Add(this.numOffset);this.groupBox.Controls.Add(this.numWidth2);this.groupBox.Controls.Add(this.numWidth1);
   resources.ApplyResources(this.groupBox, TF.L(42346));this.groupBox.Name = TF.L(42346);this.groupBox.ViewStyle = ((Infragistics.Win.Misc.GroupBoxViewStyle)(( Infragistics.Win.Misc.GroupBoxViewStyle.Office2003)));
   appearance1.BackColor = Color.Transparent;resources.ApplyResources(appearance1, TF.L(37171));
   resources.ApplyResources(appearance1.FontData, TF.L(37194));appearance1.ForceApplyResources = TF.L(37235);
   ((Infragistics.Win.Misc.ControlBase)(this.label1)).Appearance = appearance1;resources.ApplyResources(this.label1, TF.L(35943));this.label1.Name = TF.L(35943);
   this.numLength.BackColor = Color.Transparent;this.numLength.BatiValueType = ((Brivelin.AECPlus.Tools.eBatiNumericValueType)(( Brivelin.AECPlus.Tools.eBatiNumericValueType.Factor)));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numLength)).LabelWidth = 40;resources.ApplyResources(this.numLength, TF.L(51887));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numLength)).MaxValue = 9999;this.numLength.Name = TF.L(51887);
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numLength)).Value = 1;
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numLength)).ValueType = ((Brivelin.CyGUI.Controls.NumericValueType)(( Brivelin.CyGUI.Controls.NumericValueType.Factor)));
   appearance2.BackColor = Color.Transparent;resources.ApplyResources(appearance2, TF.L(38085));
   resources.ApplyResources(appearance2.FontData, TF.L(38969));appearance2.ForceApplyResources = TF.L(37235);
   ((Infragistics.Win.Misc.ControlBase)(this.label2)).Appearance = appearance2;resources.ApplyResources(this.label2, TF.L(39933));this.label2.Name = TF.L(39933);
   appearance3.BackColor = Color.Transparent;resources.ApplyResources(appearance3, TF.L(37573));
   resources.ApplyResources(appearance3.FontData, TF.L(37596));appearance3.ForceApplyResources = TF.L(37235);
   ((Infragistics.Win.Misc.ControlBase)(this.label3)).Appearance = appearance3;resources.ApplyResources(this.label3, TF.L(38108));this.label3.Name = TF.L(38108);
   appearance4.BackColor = Color.Transparent;resources.ApplyResources(appearance4, TF.L(37447));
   resources.ApplyResources(appearance4.FontData, TF.L(37470));appearance4.ForceApplyResources = TF.L(37235);
   ((Infragistics.Win.Misc.ControlBase)(this.label4)).Appearance = appearance4;resources.ApplyResources(this.label4, TF.L(51902));this.label4.Name = TF.L(51902);
   this.numOffset.BackColor = Color.Transparent;this.numOffset.BatiValueType = ((Brivelin.AECPlus.Tools.eBatiNumericValueType)(( Brivelin.AECPlus.Tools.eBatiNumericValueType.Factor)));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numOffset)).LabelWidth = 40;resources.ApplyResources(this.numOffset, TF.L(51915));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numOffset)).MaxValue = 9999;this.numOffset.Name = TF.L(51915);
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numOffset)).Value = 1;
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numOffset)).ValueType = ((Brivelin.CyGUI.Controls.NumericValueType)(( Brivelin.CyGUI.Controls.NumericValueType.Factor)));
   this.numWidth2.BackColor = Color.Transparent;this.numWidth2.BatiValueType = ((Brivelin.AECPlus.Tools.eBatiNumericValueType)(( Brivelin.AECPlus.Tools.eBatiNumericValueType.Factor)));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth2)).LabelWidth = 40;resources.ApplyResources(this.numWidth2, TF.L(51930));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth2)).MaxValue = 9999;this.numWidth2.Name = TF.L(51930);
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth2)).Value = 1;
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth2)).ValueType = ((Brivelin.CyGUI.Controls.NumericValueType)(( Brivelin.CyGUI.Controls.NumericValueType.Factor)));
   this.numWidth1.BackColor = Color.Transparent;this.numWidth1.BatiValueType = ((Brivelin.AECPlus.Tools.eBatiNumericValueType)(( Brivelin.AECPlus.Tools.eBatiNumericValueType.Factor)));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth1)).LabelWidth = 40;resources.ApplyResources(this.numWidth1, TF.L(51941));
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth1)).MaxValue = 9999;this.numWidth1.Name = TF.L(51941);
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth1)).Value = 1;
   ((Brivelin.CyGUI.Controls.NumericEditor)(this.numWidth1)).ValueType = ((Brivelin.CyGUI.Controls.NumericValueType)(( Brivelin.CyGUI.Controls.NumericValueType.Factor)));
   resources.ApplyResources(this, TF.L(37666));this.AutoScaleMode = ((AutoScaleMode)((AutoScaleMode.Font)));
   this.Controls.Add(this.groupBox);this.Name = TF.L(51952);
   this.Load += new System.EventHandler(FormLoad);this.Controls.SetChildIndex(this.groupBox, 0);
   ((System.ComponentModel.ISupportInitialize)(this.groupBox)).EndInit();this.groupBox.ResumeLayout(false);
   ((System.ComponentModel.ISupportInitialize)(this.numLength)).EndInit();((System.ComponentModel.ISupportInitialize)(this.numOffset)).EndInit();
   ((System.ComponentModel.ISupportInitialize)(this.numWidth2)).EndInit();((System.ComponentModel.ISupportInitialize)(this.numWidth1)).EndInit();
   this.ResumeLayout(false); } } }
