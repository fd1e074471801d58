/*
 * Dialog for entering a rotation angle that reads and writes the angle straight on the move/copy
 * tool it is given. Each committed change of the numeric box is written to the tool's Angle and
 * the tool's cursor is redrawn in all views, so the preview follows the typed value. Every layout
 * pass copies the tool's angle back into the box, and OK closes the dialog with DialogResult.OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.AECPlus.Tools;
using Brivelin.CyGUI.Controls;
using System.Diagnostics;
using A;

namespace DortaRo.Elements.MoveAndCopy
{
	public class DlgRotation : Form
	{
        private Tool3DMoveCopyBase tool;

		private IContainer components;

		private Label labelAngle;
		private BatiNumericBox numAngle;
		private Button buttonOk;
		public DlgRotation(Tool3DMoveCopyBase theTool)
		{
			tool = theTool;
			InitializeComponent();
		}
		/// <summary>
		/// Runs on a committed value: the tool, not the dialog, holds the angle, and redrawing the
		/// cursor right away keeps the preview in step with the box.
		/// </summary>
		private void NumAngle_ValueChanged(object sender, EventArgs e)
		{
			tool.Angle = ((NumericEditor)numAngle).Value;
			tool.ShowCursorInAllViews();
		}
		/// <summary>
		/// Only traces the angle in degrees while it is still being edited; the tool is not updated
		/// until ValueChanged.
		/// </summary>
		private void NumAngle_ValueChanging(object sender, EventArgs e)
		{
			Trace.WriteLine(VN.L(5251)+ Brivelin.CyMath.Util.RadiansToDegrees(((NumericEditor)numAngle).Value).ToString());
		}
		public double Angle
		{
			get
			{
				return tool.Angle;
			}
		}
		/// <summary>
		/// Each layout pass sets the box from the tool, so an angle already held by the tool is
		/// shown when the dialog opens.
		/// </summary>
		private void DlgRotation_Layout(object sender, LayoutEventArgs e)
		{
			((NumericEditor)numAngle).Value = tool.Angle;
		}
		private void ButtonOk_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.OK;
			Close();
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
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(DlgRotation));
			labelAngle = new Label();
			numAngle = new BatiNumericBox();
			buttonOk = new Button();
			((ISupportInitialize)numAngle).BeginInit();
			SuspendLayout();
			resources.ApplyResources(labelAngle, VN.L(5266));
			labelAngle.Name = VN.L(5266);
			((Control)numAngle).BackColor = Color.Transparent;
			numAngle.BatiValueType = eBatiNumericValueType.Angle;
			((NumericEditor)numAngle).DecimalPlaces = 5;
			((NumericEditor)numAngle).LabelWidth = 40;
			resources.ApplyResources(numAngle, VN.L(5287));
			((NumericEditor)numAngle).MaxValue = 1000.0;
			((NumericEditor)numAngle).MinValue = -1000.0;
			((Control)numAngle).Name = VN.L(5287);
			((NumericEditor)numAngle).RoundValue = false;
			((NumericEditor)numAngle).Value = 1.0;
			((NumericEditor)numAngle).ValueType = NumericValueType.Angle;
			((NumericEditor)numAngle).ValueChanging += new EventHandler(NumAngle_ValueChanging);
			((NumericEditor)numAngle).ValueChanged += new EventHandler(NumAngle_ValueChanged);
			resources.ApplyResources(buttonOk, VN.L(5203));
			buttonOk.Name = VN.L(5203);
			buttonOk.UseVisualStyleBackColor = true;
			buttonOk.Click += new EventHandler(ButtonOk_Click);
			resources.ApplyResources(this, VN.L(3650));
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(buttonOk);
			Controls.Add(numAngle);
			Controls.Add(labelAngle);
			MaximizeBox = false;
			MinimizeBox = false;
			Name = VN.L(5300);
			ShowIcon = false;
			Layout += new LayoutEventHandler(DlgRotation_Layout);
			((ISupportInitialize)numAngle).EndInit();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
namespace A
{
	internal class MyFormGroup
    {
		public MyFormGroup() { }
    }
}
