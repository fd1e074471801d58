/*
 * Shows and edits the settings of one Casement. Adjust copies the casement's values into the
 * editors and check boxes and lays out the rows according to whether it is a CasementArch, a
 * CasementArchHalf or a CasementPolygon. AdjustEditors then shows only the controls that fit that
 * subtype. Each change handler writes one value back to the same Casement object and raises
 * ParameterChanged. The shared updating flag keeps these handlers quiet while Adjust and
 * AdjustEditors fill the controls. A casement must be assigned before Adjust, because Adjust reads
 * its CreateFrame, OpensFirst and IsDoor without checking for null.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	/// <summary>
	/// Used as the popup content of CasementParameterEditor, which creates it when the popup first
	/// opens.
	/// </summary>
	public class CasementParameterControl : System.Windows.Forms.UserControl
	{
		private Brivelin.CyAEC.Elements.OpeningConstruction.Casement casement;

		/// <summary>
		/// Set to true while Adjust or AdjustEditors assign control values; every change handler
		/// returns at once while it is set, so filling the controls neither writes back nor raises
		/// ParameterChanged.
		/// </summary>
		private bool updating;

		/// <summary>
		/// Backing delegate for ParameterChanged; the add and remove accessors combine handlers
		/// into it and remove them from it.
		/// </summary>
		private EventHandler ParameterChangedEvent;

		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.CheckBox createFrame;
		private System.Windows.Forms.Label label1;
		private Brivelin.CyGUI.Controls.NumericEditor endBottomRiseEditor;
		private Brivelin.CyGUI.Controls.NumericEditor endTopRiseEditor;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.CheckBox opensFirstCheckBox;
		private System.Windows.Forms.CheckBox isDoorCheckBox;
		private System.Windows.Forms.CheckBox flatArchCheckBox;
		private System.Windows.Forms.CheckBox mirrorCheckBox;
		private System.Windows.Forms.Label label3;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP1;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP4;
		private System.Windows.Forms.Label labelX1;
		private System.Windows.Forms.Label labelX4;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP5;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP8;
		private System.Windows.Forms.Label labelX5;
		private System.Windows.Forms.Label labelX8;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP9;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP12;
		private System.Windows.Forms.Label labelX9;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP13;
		private Brivelin.CyGUI.Controls.NumericEditor EditorP16;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label labelX13;

		public CasementParameterControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Notifies the client that the parameters have been changed.
		/// </summary>
		[Description("Occurs when the user changed one of the parameters.")]
		public event EventHandler ParameterChanged
		{
			add{ParameterChangedEvent = (EventHandler)System.Delegate.Combine(ParameterChangedEvent, value);}
			remove{ParameterChangedEvent = (EventHandler)System.Delegate.Remove(ParameterChangedEvent, value);}
		}

		/// <summary>
		/// Hidden from designer serialization and the property grid; the setter only stores the
		/// reference and refreshes no controls, so Adjust must follow it.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Brivelin.CyAEC.Elements.OpeningConstruction.Casement Casement
		{
			get
			{
				return casement;
			}
			set
			{
				casement = value;
			}
		}

		/// <summary>
		/// Loads values first and then lays out the rows: arch rises and flat and mirror state for
		/// arches, the four translation points for polygons, then the three common check boxes
		/// stacked below whichever block applies.
		/// </summary>
		internal void Adjust()
		{
			updating = true;
			try
			{
				if (casement is CasementArch)
				{
					CasementArch arch = (CasementArch)casement;

					endTopRiseEditor.Value = arch.ArchRiseTop;
					endBottomRiseEditor.Value = arch.ArchRiseBottom;
					flatArchCheckBox.Checked = arch.ArchType == ArchType.Flat;

					CasementArchHalf half = casement as CasementArchHalf;
					// Only a CasementArchHalf has Mirrored; other arches show the box unchecked.
					mirrorCheckBox.Checked = half != null ? half.Mirrored : false;
				}

				if (casement is Brivelin.CyAEC.Elements.OpeningConstruction.CasementPolygon)
				{
					CasementPolygon polygon = (CasementPolygon)casement;

					EditorP1.Value = polygon.Translation.p1.x;
					EditorP5.Value = polygon.Translation.p1.y;

					EditorP4.Value = polygon.Translation.p2.x;
					EditorP8.Value = polygon.Translation.p2.y;

					EditorP9.Value = polygon.Translation.p3.x;
					EditorP13.Value = polygon.Translation.p3.y;

					EditorP12.Value = polygon.Translation.p4.x;
					EditorP16.Value = polygon.Translation.p4.y;

					// Both offsets are measured before anything moves: dx is an editor's offset
					// from its row label, and w is the distance from the left column to the right
					// column. For example, labelX1 at 10, EditorP1 at 40, labelX8 at 110 and
					// label1 at 5 give dx 30 and w 100. labelX1 then moves to 5, labelX8 to 105,
					// EditorP1 to 35 and EditorP5 to 135.
					int dx = EditorP1.Left - labelX1.Left;
					int w = labelX8.Left - labelX1.Left;

					labelX1.Left = label1.Left;
					labelX8.Left = labelX1.Left + w;

					labelX4.Left = label1.Left;
					labelX5.Left = labelX4.Left + w;

					label3.Left = label1.Left;
					labelX9.Left = label3.Left + w;

					label13.Left = label1.Left;
					labelX13.Left = label13.Left + w;

					EditorP1.Left = labelX1.Left + dx;
					EditorP5.Left = labelX8.Left + dx;

					EditorP4.Left = labelX4.Left + dx;
					EditorP8.Left = labelX5.Left + dx;

					EditorP9.Left = label3.Left + dx;
					EditorP13.Left = labelX9.Left + dx;

					EditorP12.Left = label13.Left + dx;
					EditorP16.Left = labelX13.Left + dx;
				}

				createFrame.Checked = casement.CreateFrame;
				opensFirstCheckBox.Checked = casement.OpensFirst;
				isDoorCheckBox.Checked = casement.IsDoor;

				// The check boxes start under the last visible block, with a gap equal to that
				// block's top margin. If no arch or polygon block applies, they start at the arch
				// editor's top.
				int top = endTopRiseEditor.Top;

				if (casement is CasementArch)
					top = endBottomRiseEditor.Bottom + endTopRiseEditor.Top;

				if (casement is CasementPolygon)
					top = EditorP12.Bottom + EditorP1.Top;

				// The row spacing comes from the current gap between the first two check boxes.
				// Later rows are placed with that same spacing, so calling Adjust again gives the
				// same result.
				int dy = opensFirstCheckBox.Top - createFrame.Top;

				int y = top;

				// For example, top 80 and dy 24 place createFrame at 80, opensFirst at 104 and
				// isDoor at 128, and leave y at 152.
				createFrame.Top = y; y += dy;
				opensFirstCheckBox.Top = y; y += dy;
				isDoorCheckBox.Top = y; y += dy;

				if (casement is CasementArch)
				{
					// A half-circle arch gets no flat-arch row, in line with AdjustEditors hiding
					// that box for this type.
					if (((CasementArch)casement).ArchType != ArchType.Halfcircle)
					{
						flatArchCheckBox.Top = y; y += dy;
					}
				}

				if (casement is CasementArch)
				{
					if (casement is CasementArchHalf)
					{
						mirrorCheckBox.Top = y; y += dy;
					}
				}

				// The right margin is made equal to the left margin of the widest row.
				if (casement is CasementPolygon)
					Width = EditorP5.Right + labelX1.Left;
				else
					Width = endTopRiseEditor.Right + label1.Left;

				// The height ends just below the last placed row, including its spacing.
				Height = y;
			}
			finally
			{
				updating = false;
			}
		}

		/// <summary>
		/// A casement of neither arch nor polygon type, or a null one, hides both blocks and leaves
		/// only the three common check boxes.
		/// </summary>
		internal void AdjustEditors()
		{
			updating = true;
			try
			{
				if (casement is CasementArch)
				{
					CasementArch arch = (CasementArch)casement;

					label1.Visible = true;
					label2.Visible = true;
					endTopRiseEditor.Visible = true;
					endBottomRiseEditor.Visible = true;
					flatArchCheckBox.Visible = arch.ArchType != ArchType.Halfcircle;
					mirrorCheckBox.Visible = casement is CasementArchHalf;
				}

				else
				{
					label1.Visible = false;
					label2.Visible = false;
					endTopRiseEditor.Visible = false;
					endBottomRiseEditor.Visible = false;
					flatArchCheckBox.Visible = false;
					mirrorCheckBox.Visible = false;
				}

				labelX1.Visible = casement is CasementPolygon;
				labelX5.Visible = casement is CasementPolygon;
				labelX4.Visible = casement is CasementPolygon;
				labelX8.Visible = casement is CasementPolygon;

				labelX9.Visible = casement is CasementPolygon;
				labelX13.Visible = casement is CasementPolygon;
				label13.Visible = casement is CasementPolygon;
				label3.Visible = casement is CasementPolygon;

				EditorP1.Visible = casement is CasementPolygon;
				EditorP5.Visible = casement is CasementPolygon;
				EditorP4.Visible = casement is CasementPolygon;
				EditorP8.Visible = casement is CasementPolygon;

				EditorP9.Visible = casement is CasementPolygon;
				EditorP13.Visible = casement is CasementPolygon;
				EditorP12.Visible = casement is CasementPolygon;
				EditorP16.Visible = casement is CasementPolygon;
			}
			finally
			{
				updating = false;
			}
		}

		/// <summary>
		/// Notifies the client that the parameters have been changed.
		/// </summary>
		protected virtual void FireParameterChanged()
		{
			// Raised only when there are subscribers, with this control as the sender.
			if (ParameterChangedEvent != null)
				ParameterChangedEvent(this, EventArgs.Empty);
		}

		private void endRiseTop_ValueChanged(object sender, System.EventArgs e)
		{
			CasementArch arch = casement as CasementArch;

			if (updating || arch == null)
				return;

			arch.ArchRiseTop = endTopRiseEditor.Value;

			FireParameterChanged();
		}

		private void endRiseBottom_ValueChanged(object sender, System.EventArgs e)
		{
			CasementArch arch = casement as CasementArch;

			if (updating || arch == null)
				return;

			arch.ArchRiseBottom = endBottomRiseEditor.Value;

			FireParameterChanged();
		}

		/// <summary>
		/// All eight polygon editors are wired to this handler, and it copies all eight values back
		/// on every change, not only the edited one. By the designer settings, EditorP4, EditorP5,
		/// EditorP8 and EditorP12 range from -10 to 0, and the others are capped at 10.
		/// </summary>
		private void EditorP1_ValueChanged(object sender, System.EventArgs e)
		{
			CasementPolygon polygon = casement as CasementPolygon;

			if (updating || polygon == null)
				return;

			polygon.Translation.p1.x = EditorP1.Value;
			polygon.Translation.p1.y = EditorP5.Value;

			polygon.Translation.p2.x = EditorP4.Value;
			polygon.Translation.p2.y = EditorP8.Value;

			polygon.Translation.p3.x = EditorP9.Value;
			polygon.Translation.p3.y = EditorP13.Value;

			polygon.Translation.p4.x = EditorP12.Value;
			polygon.Translation.p4.y = EditorP16.Value;

			FireParameterChanged();
		}

		private void createFrame_CheckedChanged(object sender, System.EventArgs e)
		{
			if (updating || casement == null)
				return;

			casement.CreateFrame = createFrame.Checked;

			FireParameterChanged();
		}

		private void opensFirstCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			if (updating || casement == null)
				return;

			casement.OpensFirst = opensFirstCheckBox.Checked;

			FireParameterChanged();
		}

		private void isDoorCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			if (updating || casement == null)
				return;

			casement.IsDoor = isDoorCheckBox.Checked;

			FireParameterChanged();
		}

		/// <summary>
		/// Checking the box sets Flat. Unchecking it sets Halfcircle, whatever the type was before
		/// Flat. The event fires only when the type actually changes. The row layout is not rebuilt
		/// here, only on the next Adjust.
		/// </summary>
		private void flatArchCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			CasementArch arch = casement as CasementArch;

			if (updating || arch == null)
				return;

			if (flatArchCheckBox.Checked)
			{
				if (arch.ArchType != ArchType.Flat)
				{
					arch.ArchType = ArchType.Flat;
					FireParameterChanged();
				}
			}
			else
			{
				if (arch.ArchType == ArchType.Flat)
				{
					arch.ArchType = ArchType.Halfcircle;
					FireParameterChanged();
				}
			}
		}

		/// <summary>
		/// Has an effect only on a CasementArchHalf; the mirror box is shown for no other type.
		/// </summary>
		private void mirrorCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			CasementArchHalf arch = casement as CasementArchHalf;

			if (updating || arch == null)
				return;

			arch.Mirrored = mirrorCheckBox.Checked;

			FireParameterChanged();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CasementParameterControl));
			this.createFrame = new System.Windows.Forms.CheckBox();
			this.label1 = new System.Windows.Forms.Label();
			this.endBottomRiseEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.endTopRiseEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.label2 = new System.Windows.Forms.Label();
			this.opensFirstCheckBox = new System.Windows.Forms.CheckBox();
			this.isDoorCheckBox = new System.Windows.Forms.CheckBox();
			this.flatArchCheckBox = new System.Windows.Forms.CheckBox();
			this.mirrorCheckBox = new System.Windows.Forms.CheckBox();
			this.label3 = new System.Windows.Forms.Label();
			this.EditorP13 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.EditorP1 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelX1 = new System.Windows.Forms.Label();
			this.labelX4 = new System.Windows.Forms.Label();
			this.EditorP12 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.EditorP5 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelX5 = new System.Windows.Forms.Label();
			this.labelX8 = new System.Windows.Forms.Label();
			this.EditorP16 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.EditorP9 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelX9 = new System.Windows.Forms.Label();
			this.EditorP8 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.EditorP4 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.label13 = new System.Windows.Forms.Label();
			this.labelX13 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.endBottomRiseEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.endTopRiseEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP13)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP12)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP5)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP16)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP9)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP8)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP4)).BeginInit();
			this.SuspendLayout();
			// 
			// createFrame
			// 
			resources.ApplyResources(this.createFrame, "createFrame");
			this.createFrame.Name = "createFrame";
			this.createFrame.UseVisualStyleBackColor = true;
			this.createFrame.CheckedChanged += new System.EventHandler(this.createFrame_CheckedChanged);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// endBottomRiseEditor
			// 
			this.endBottomRiseEditor.BackColor = System.Drawing.Color.Transparent;
			this.endBottomRiseEditor.LabelWidth = 24;
			resources.ApplyResources(this.endBottomRiseEditor, "endBottomRiseEditor");
			this.endBottomRiseEditor.MaxValue = 10;
			this.endBottomRiseEditor.Name = "endBottomRiseEditor";
			this.endBottomRiseEditor.Value = 1;
			this.endBottomRiseEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.endBottomRiseEditor.ValueChanged += new System.EventHandler(this.endRiseBottom_ValueChanged);
			// 
			// endTopRiseEditor
			// 
			this.endTopRiseEditor.BackColor = System.Drawing.Color.Transparent;
			this.endTopRiseEditor.LabelWidth = 24;
			resources.ApplyResources(this.endTopRiseEditor, "endTopRiseEditor");
			this.endTopRiseEditor.MaxValue = 10;
			this.endTopRiseEditor.Name = "endTopRiseEditor";
			this.endTopRiseEditor.Value = 1;
			this.endTopRiseEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.endTopRiseEditor.ValueChanged += new System.EventHandler(this.endRiseTop_ValueChanged);
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// opensFirstCheckBox
			// 
			resources.ApplyResources(this.opensFirstCheckBox, "opensFirstCheckBox");
			this.opensFirstCheckBox.Name = "opensFirstCheckBox";
			this.opensFirstCheckBox.UseVisualStyleBackColor = true;
			this.opensFirstCheckBox.CheckedChanged += new System.EventHandler(this.opensFirstCheckBox_CheckedChanged);
			// 
			// isDoorCheckBox
			// 
			resources.ApplyResources(this.isDoorCheckBox, "isDoorCheckBox");
			this.isDoorCheckBox.Name = "isDoorCheckBox";
			this.isDoorCheckBox.UseVisualStyleBackColor = true;
			this.isDoorCheckBox.CheckedChanged += new System.EventHandler(this.isDoorCheckBox_CheckedChanged);
			// 
			// flatArchCheckBox
			// 
			resources.ApplyResources(this.flatArchCheckBox, "flatArchCheckBox");
			this.flatArchCheckBox.Name = "flatArchCheckBox";
			this.flatArchCheckBox.UseVisualStyleBackColor = true;
			this.flatArchCheckBox.CheckedChanged += new System.EventHandler(this.flatArchCheckBox_CheckedChanged);
			// 
			// mirrorCheckBox
			// 
			resources.ApplyResources(this.mirrorCheckBox, "mirrorCheckBox");
			this.mirrorCheckBox.Name = "mirrorCheckBox";
			this.mirrorCheckBox.UseVisualStyleBackColor = true;
			this.mirrorCheckBox.CheckedChanged += new System.EventHandler(this.mirrorCheckBox_CheckedChanged);
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// EditorP13
			// 
			this.EditorP13.BackColor = System.Drawing.Color.Transparent;
			this.EditorP13.LabelWidth = 24;
			resources.ApplyResources(this.EditorP13, "EditorP13");
			this.EditorP13.MaxValue = 10D;
			this.EditorP13.Name = "EditorP13";
			this.EditorP13.Value = 1D;
			this.EditorP13.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP13.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// EditorP1
			// 
			this.EditorP1.BackColor = System.Drawing.Color.Transparent;
			this.EditorP1.LabelWidth = 24;
			resources.ApplyResources(this.EditorP1, "EditorP1");
			this.EditorP1.MaxValue = 10D;
			this.EditorP1.Name = "EditorP1";
			this.EditorP1.Value = 1D;
			this.EditorP1.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP1.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// labelX1
			// 
			resources.ApplyResources(this.labelX1, "labelX1");
			this.labelX1.Name = "labelX1";
			// 
			// labelX4
			// 
			resources.ApplyResources(this.labelX4, "labelX4");
			this.labelX4.Name = "labelX4";
			// 
			// EditorP12
			// 
			this.EditorP12.BackColor = System.Drawing.Color.Transparent;
			this.EditorP12.LabelWidth = 24;
			resources.ApplyResources(this.EditorP12, "EditorP12");
			this.EditorP12.MaxValue = 0D;
			this.EditorP12.MinValue = -10D;
			this.EditorP12.Name = "EditorP12";
			this.EditorP12.Value = 1D;
			this.EditorP12.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP12.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// EditorP5
			// 
			this.EditorP5.BackColor = System.Drawing.Color.Transparent;
			this.EditorP5.LabelWidth = 24;
			resources.ApplyResources(this.EditorP5, "EditorP5");
			this.EditorP5.MaxValue = 0D;
			this.EditorP5.MinValue = -10D;
			this.EditorP5.Name = "EditorP5";
			this.EditorP5.Value = 1D;
			this.EditorP5.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP5.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// labelX5
			// 
			resources.ApplyResources(this.labelX5, "labelX5");
			this.labelX5.Name = "labelX5";
			// 
			// labelX8
			// 
			resources.ApplyResources(this.labelX8, "labelX8");
			this.labelX8.Name = "labelX8";
			// 
			// EditorP16
			// 
			this.EditorP16.BackColor = System.Drawing.Color.Transparent;
			this.EditorP16.LabelWidth = 24;
			resources.ApplyResources(this.EditorP16, "EditorP16");
			this.EditorP16.MaxValue = 10D;
			this.EditorP16.Name = "EditorP16";
			this.EditorP16.Value = 1D;
			this.EditorP16.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP16.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// EditorP9
			// 
			this.EditorP9.BackColor = System.Drawing.Color.Transparent;
			this.EditorP9.LabelWidth = 24;
			resources.ApplyResources(this.EditorP9, "EditorP9");
			this.EditorP9.MaxValue = 10D;
			this.EditorP9.Name = "EditorP9";
			this.EditorP9.Value = 1D;
			this.EditorP9.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP9.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// labelX9
			// 
			resources.ApplyResources(this.labelX9, "labelX9");
			this.labelX9.Name = "labelX9";
			// 
			// EditorP8
			// 
			this.EditorP8.BackColor = System.Drawing.Color.Transparent;
			this.EditorP8.LabelWidth = 24;
			resources.ApplyResources(this.EditorP8, "EditorP8");
			this.EditorP8.MaxValue = 0D;
			this.EditorP8.MinValue = -10D;
			this.EditorP8.Name = "EditorP8";
			this.EditorP8.Value = 1D;
			this.EditorP8.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP8.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// EditorP4
			// 
			this.EditorP4.BackColor = System.Drawing.Color.Transparent;
			this.EditorP4.LabelWidth = 24;
			resources.ApplyResources(this.EditorP4, "EditorP4");
			this.EditorP4.MaxValue = 0D;
			this.EditorP4.MinValue = -10D;
			this.EditorP4.Name = "EditorP4";
			this.EditorP4.Value = 1D;
			this.EditorP4.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.EditorP4.ValueChanged += new System.EventHandler(this.EditorP1_ValueChanged);
			// 
			// label13
			// 
			resources.ApplyResources(this.label13, "label13");
			this.label13.Name = "label13";
			// 
			// labelX13
			// 
			resources.ApplyResources(this.labelX13, "labelX13");
			this.labelX13.Name = "labelX13";
			// 
			// CasementParameterControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.labelX9);
			this.Controls.Add(this.EditorP16);
			this.Controls.Add(this.EditorP13);
			this.Controls.Add(this.labelX13);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.EditorP12);
			this.Controls.Add(this.EditorP9);
			this.Controls.Add(this.label13);
			this.Controls.Add(this.labelX8);
			this.Controls.Add(this.EditorP8);
			this.Controls.Add(this.EditorP5);
			this.Controls.Add(this.labelX5);
			this.Controls.Add(this.labelX1);
			this.Controls.Add(this.EditorP4);
			this.Controls.Add(this.EditorP1);
			this.Controls.Add(this.labelX4);
			this.Controls.Add(this.mirrorCheckBox);
			this.Controls.Add(this.flatArchCheckBox);
			this.Controls.Add(this.isDoorCheckBox);
			this.Controls.Add(this.opensFirstCheckBox);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.endBottomRiseEditor);
			this.Controls.Add(this.endTopRiseEditor);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.createFrame);
			this.Name = "CasementParameterControl";
			((System.ComponentModel.ISupportInitialize)(this.endBottomRiseEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.endTopRiseEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP13)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP12)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP5)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP16)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP9)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP8)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EditorP4)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
