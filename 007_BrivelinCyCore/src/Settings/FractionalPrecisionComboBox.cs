using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Settings
{
	/// <summary>
	/// A drop-down list of the fractional precisions (1/2 to 1/64) that inch values are rounded
	/// to; each entry is drawn as its fraction.
	/// </summary>
	public class FractionalPrecisionComboBox : ComboBox, ISupportInitialize
	{
		public FractionalPrecisionComboBox()
		{
			foreach (FractionalPrecision precision in Enum.GetValues(typeof(FractionalPrecision)))
				Items.Add(precision);
		}

		/// <summary>
		/// The selected precision; setting a value selects its entry.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public FractionalPrecision SelectedPrecision
		{
			get { return SelectedItem is FractionalPrecision ? (FractionalPrecision)SelectedItem : FractionalPrecision.SixtyFourth; }
			set { SelectedItem = value; }
		}

		public void BeginInit()
		{
		}

		public void EndInit()
		{
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			e.DrawBackground();
			if (e.Index >= 0)
			{
				string text = "1/" + ((int)Items[e.Index]).ToString();
				using (Brush brush = new SolidBrush(e.ForeColor))
					e.Graphics.DrawString(text, e.Font, brush, e.Bounds);
			}
			e.DrawFocusRectangle();
			base.OnDrawItem(e);
		}
	}
}
