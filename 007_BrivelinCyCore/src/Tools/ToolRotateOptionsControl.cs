/*
 * Options panel shared by both rotation tools: a numeric angle editor in radians and six preset
 * buttons. Editing the angle writes it into the parent tool through IRotationTool.CurrentAngle.
 * The finish button, each preset, and a window closed other than by the user call the tool's
 * Finish(false). Presets set the editor, push the value and finish in one step.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls;
using UA = A;

namespace Brivelin.CyCore.Tools
{
	public class ToolRotateOptionsControl : ToolOptionsControl
	{
		private Button _finishButton;
		private Button _plus90Button;
		private Button _plus30Button;
		private Button _minus90Button;
		private Button _plus45Button;
		private Button _minus30Button;
		private Button _minus45Button;
		private NumericEditor _angleEditor;
		/// <summary>
		/// With no parent tool, RotationTool and ParentTool are null and every handler does
		/// nothing.
		/// </summary>
		public ToolRotateOptionsControl()
			: this(null)
		{
		}

		public ToolRotateOptionsControl(Tool parentTool)
			: base(parentTool)
		{
			InitializeComponent();
		}

		public double CurrentAngle
		{
			set { _angleEditor.Value = value; }
		}

		private IRotationTool RotationTool
		{
			get { return ParentTool as IRotationTool; }
		}

		private void OnAngleValueChanging(object sender, EventArgs e)
		{
			if (RotationTool != null)
			{
				RotationTool.CurrentAngle = _angleEditor.Value;
			}
		}

		private void OnAngleValueChanged(object sender, EventArgs e)
		{
			if (RotationTool != null)
			{
				RotationTool.CurrentAngle = _angleEditor.Value;
			}
		}

		private void OnFinish(object sender, EventArgs e)
		{
			if (ParentTool != null)
			{
				Tool.Result result = ParentTool.Finish(false);
			}
		}

		private void OnPlus90(object sender, EventArgs e)
		{
			// π/2 radians; the other presets are ±π/4 and ±π/6. The value is pushed to the tool
			// explicitly before Finish, so the tool holds the new angle when Finish applies it.
			_angleEditor.Value = 1.5707963267948966;
			OnAngleValueChanged(this, EventArgs.Empty);
			OnFinish(this, EventArgs.Empty);
		}

		private void OnPlus45(object sender, EventArgs e)
		{
			_angleEditor.Value = 0.7853981633974483;
			OnAngleValueChanged(this, EventArgs.Empty);
			OnFinish(this, EventArgs.Empty);
		}

		private void OnPlus30(object sender, EventArgs e)
		{
			_angleEditor.Value = 0.5235987755982988;
			OnAngleValueChanged(this, EventArgs.Empty);
			OnFinish(this, EventArgs.Empty);
		}

		private void OnMinus30(object sender, EventArgs e)
		{
			_angleEditor.Value = -0.5235987755982988;
			OnAngleValueChanged(this, EventArgs.Empty);
			OnFinish(this, EventArgs.Empty);
		}

		private void OnMinus45(object sender, EventArgs e)
		{
			_angleEditor.Value = -0.7853981633974483;
			OnAngleValueChanged(this, EventArgs.Empty);
			OnFinish(this, EventArgs.Empty);
		}

		private void OnMinus90(object sender, EventArgs e)
		{
			_angleEditor.Value = -1.5707963267948966;
			OnAngleValueChanged(this, EventArgs.Empty);
			OnFinish(this, EventArgs.Empty);
		}

		public override void OnBeforeCloseControl(object sender)
		{
            base.OnBeforeCloseControl(sender);
			// Finish runs only when the window was not closed by the user; a user close doesn't
			// finish the tool from here.
			if (!(sender as ToolOptionsWindow).UserClosed)
			{   
				OnFinish(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Builds the angle editor, limited to ±2π radians (one full turn either way) with
		/// unrounded values, plus six preset buttons and the finish button, each wired to its
		/// handler.
		/// </summary>
		private void InitializeComponent()
		{
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ToolRotateOptionsControl));
			this._angleEditor = new NumericEditor();
			this._finishButton = new Button();
			this._plus90Button = new Button();
			this._plus30Button = new Button();
			this._minus90Button = new Button();
			this._plus45Button = new Button();
			this._minus30Button = new Button();
			this._minus45Button = new Button();
			((ISupportInitialize)(this._angleEditor)).BeginInit();
			SuspendLayout();
			this._angleEditor.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this._angleEditor, UA.UA.L(10143));
			this._angleEditor.MaxValue = 6.283185307179586;
			this._angleEditor.MinValue = -6.283185307179586;
			this._angleEditor.Name = UA.UA.L(10143);
			this._angleEditor.RoundValue = false;
			this._angleEditor.Value = 1.0;
			this._angleEditor.ValueType = NumericValueType.Common;
			this._angleEditor.ValueChanging += new EventHandler(this.OnAngleValueChanging);
			this._angleEditor.ValueChanged += new EventHandler(this.OnAngleValueChanged);
            resources.ApplyResources(this._finishButton, UA.UA.L(38868));
			this._finishButton.Name = UA.UA.L(38868);
			this._finishButton.Click += new EventHandler(this.OnFinish);
            resources.ApplyResources(this._plus90Button, UA.UA.L(40225));
			this._plus90Button.Name = UA.UA.L(40225);
			this._plus90Button.UseVisualStyleBackColor = true;
			this._plus90Button.Click += new EventHandler(this.OnPlus90);
            resources.ApplyResources(this._plus30Button, UA.UA.L(40250));
			this._plus30Button.Name = UA.UA.L(40250);
			this._plus30Button.UseVisualStyleBackColor = true;
			this._plus30Button.Click += new EventHandler(this.OnPlus30);
            resources.ApplyResources(this._minus90Button, UA.UA.L(40275));
			this._minus90Button.Name = UA.UA.L(40275);
			this._minus90Button.UseVisualStyleBackColor = true;
			this._minus90Button.Click += new EventHandler(this.OnMinus90);
            resources.ApplyResources(this._plus45Button, UA.UA.L(40302));
			this._plus45Button.Name = UA.UA.L(40302);
			this._plus45Button.UseVisualStyleBackColor = true;
			this._plus45Button.Click += new EventHandler(this.OnPlus45);
            resources.ApplyResources(this._minus30Button, UA.UA.L(40327));
			this._minus30Button.Name = UA.UA.L(40327);
			this._minus30Button.UseVisualStyleBackColor = true;
			this._minus30Button.Click += new EventHandler(this.OnMinus30);
            resources.ApplyResources(this._minus45Button, UA.UA.L(40354));
			this._minus45Button.Name = UA.UA.L(40354);
			this._minus45Button.UseVisualStyleBackColor = true;
			this._minus45Button.Click += new EventHandler(this.OnMinus45);
			Controls.Add(this._minus45Button);
			Controls.Add(this._minus30Button);
			Controls.Add(this._plus45Button);
			Controls.Add(this._minus90Button);
			Controls.Add(this._plus30Button);
			Controls.Add(this._plus90Button);
			Controls.Add(this._finishButton);
			Controls.Add(this._angleEditor);
			Name = UA.UA.L(40381);
            resources.ApplyResources(this, UA.UA.L(7918));
			((ISupportInitialize)(this._angleEditor)).EndInit();
			ResumeLayout(false);
		}
	}
}
