using System;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.Preview
{
	/// <summary>
	/// Asks for the size of the image to save, whether it is raytraced, and its antialiasing.
	/// The caller sets the values shown; after OK they hold the user's choice.
	/// </summary>
	public class SaveImageDialog : Form
	{
		private readonly NumericUpDown widthBox = new NumericUpDown();
		private readonly NumericUpDown heightBox = new NumericUpDown();
		private readonly CheckBox raytraceBox = new CheckBox();
		private readonly ComboBox aaBox = new ComboBox();

		public SaveImageDialog()
		{
			Text = "Save image";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			ClientSize = new Size(260, 170);
			widthBox.Maximum = heightBox.Maximum = 16384;
			widthBox.Minimum = heightBox.Minimum = 1;
			widthBox.SetBounds(100, 12, 140, 20);
			heightBox.SetBounds(100, 40, 140, 20);
			raytraceBox.Text = "Raytrace";
			raytraceBox.SetBounds(12, 70, 228, 20);
			aaBox.DropDownStyle = ComboBoxStyle.DropDownList;
			foreach (AntialiasMode mode in Enum.GetValues(typeof(AntialiasMode)))
				aaBox.Items.Add(mode);
			aaBox.SetBounds(100, 96, 140, 20);
			Label w = new Label(); w.Text = "Width"; w.SetBounds(12, 14, 80, 20);
			Label h = new Label(); h.Text = "Height"; h.SetBounds(12, 42, 80, 20);
			Label a = new Label(); a.Text = "Antialias"; a.SetBounds(12, 98, 80, 20);
			Button ok = new Button(); ok.Text = "OK"; ok.DialogResult = DialogResult.OK; ok.SetBounds(84, 134, 75, 24);
			Button cancel = new Button(); cancel.Text = "Cancel"; cancel.DialogResult = DialogResult.Cancel; cancel.SetBounds(165, 134, 75, 24);
			AcceptButton = ok;
			CancelButton = cancel;
			Controls.AddRange(new Control[] { w, widthBox, h, heightBox, raytraceBox, a, aaBox, ok, cancel });
		}

		/// <summary>The preview whose view is saved.</summary>
		public BrivelinPreview Preview { get; set; }

		/// <summary>The target file; its extension selects the image writer.</summary>
		public string Filename { get; set; }

		public bool Raytrace
		{
			get { return raytraceBox.Checked; }
			set { raytraceBox.Checked = value; }
		}

		public int ImageWidth
		{
			get { return (int)widthBox.Value; }
			set { widthBox.Value = Math.Max(widthBox.Minimum, Math.Min(widthBox.Maximum, value)); }
		}

		public int ImageHeight
		{
			get { return (int)heightBox.Value; }
			set { heightBox.Value = Math.Max(heightBox.Minimum, Math.Min(heightBox.Maximum, value)); }
		}

		public AntialiasMode AAMode
		{
			get { return aaBox.SelectedItem == null ? AntialiasMode.None : (AntialiasMode)aaBox.SelectedItem; }
			set { aaBox.SelectedItem = value; }
		}
	}
}
