/*
 * Shows a color as a button with a 16×12 swatch and the color's name or RGB values. A click builds
 * a drop-down hosting a WelneRelColorControl on first use, then reuses it, preset to the current
 * color. Picking a non-empty color sets Color, which redraws the button, raises ColorChanged and
 * closes the drop-down.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.ColorSelection
{
	/// <summary>
	/// Shows the selected color as a swatch with its name; a click drops down the color control
	/// (known, named and system colors) to choose another one.
	/// </summary>
	[ToolboxItem(true)]
	[DefaultEvent("ColorChanged")]
	public class ColorSelector : UserControl
	{
		private Button button;
		private ToolStripDropDown dropDown;
		private WelneRelColorControl colorControl;
		private Color color = Color.Black;

		/// <summary>
		/// Raised when Color changes, by code or by a choice in the drop-down.
		/// </summary>
		public event EventHandler ColorChanged;

		public ColorSelector()
		{
			this.button = new Button();
			this.button.Dock = DockStyle.Fill;
			this.button.TextAlign = ContentAlignment.MiddleLeft;
			this.button.ImageAlign = ContentAlignment.MiddleLeft;
			this.button.TextImageRelation = TextImageRelation.ImageBeforeText;
			this.button.Click += new EventHandler(this.Button_Click);
			this.Controls.Add(this.button);
			this.Size = new Size(150, 23);
			this.UpdateButton();
		}

		/// <summary>
		/// The selected color.
		/// </summary>
		public Color Color
		{
			get { return this.color; }
			set
			{
				// Color equality also compares names, so Color.Red and Color.FromArgb(255, 0, 0)
				// count as different and the second assignment still redraws and raises the event.
				if (this.color == value)
				{
					return;
				}
				this.color = value;
				this.UpdateButton();
				if (this.ColorChanged != null)
				{
					this.ColorChanged(this, EventArgs.Empty);
				}
			}
		}

		private void UpdateButton()
		{
			Bitmap swatch = new Bitmap(16, 12);
			using (Graphics g = Graphics.FromImage(swatch))
			{
				using (SolidBrush brush = new SolidBrush(this.color))
				{
					g.FillRectangle(brush, 0, 0, 16, 12);
				}
				// The border is drawn at 15×11 because DrawRectangle's outline reaches one pixel
				// past its width and height.
				g.DrawRectangle(Pens.Black, 0, 0, 15, 11);
			}
			// The old swatch is disposed only after the button holds the new one, so the button
			// never shows a disposed image.
			Image old = this.button.Image;
			this.button.Image = swatch;
			if (old != null)
			{
				old.Dispose();
			}
			// An unnamed color such as FromArgb(255, 128, 0) shows as "255, 128, 0", and alpha is
			// not shown.
			this.button.Text = this.color.IsNamedColor ? this.color.Name
				: string.Format("{0}, {1}, {2}", this.color.R, this.color.G, this.color.B);
		}

		private void Button_Click(object sender, EventArgs e)
		{
			if (this.dropDown == null)
			{
				this.colorControl = new WelneRelColorControl();
				this.colorControl.ColorChanged += new ColorChangedEventHandler(this.ColorControl_ColorChanged);
				ToolStripControlHost host = new ToolStripControlHost(this.colorControl);
				// With AutoSize off, the host keeps exactly the color control's size.
				host.AutoSize = false;
				host.Size = this.colorControl.Size;
				this.dropDown = new ToolStripDropDown();
				this.dropDown.Items.Add(host);
			}
			this.colorControl.SelectedColor = this.color;
			this.dropDown.Show(this, new Point(0, this.Height));
		}

		private void ColorControl_ColorChanged(object sender, ColorChangedEventArgs e)
		{
			// An empty color means nothing is selected, so the drop-down stays open and Color is
			// unchanged.
			if (e.CurrentColor.IsEmpty)
			{
				return;
			}
			this.Color = e.CurrentColor;
			this.dropDown.Close();
		}

		protected override void Dispose(bool disposing)
		{
			// The drop-down is not in Controls, so base.Dispose would not dispose it.
			if (disposing && this.dropDown != null)
			{
				this.dropDown.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
