using System.Windows.Forms;

namespace Brivelin.CyDocMan
{
	/// <summary>
	/// Asks where a new story goes: next to the current story, or at the top (above) or the
	/// bottom (below) of the building.
	/// </summary>
	public class InsertStoryDialog : Form
	{
		private readonly RadioButton fromCurrent = new RadioButton { Checked = true, AutoSize = true, Top = 12, Left = 12 };
		private readonly RadioButton fromEnd = new RadioButton { AutoSize = true, Top = 40, Left = 12 };

		public InsertStoryDialog(bool above)
		{
			Text = ResourceHelper.GetString("insertstory");
			fromCurrent.Text = ResourceHelper.GetString("fromcurrent");
			fromEnd.Text = ResourceHelper.GetString(above ? "fromtop" : "frombottom");
			Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Top = 72, Left = 12 };
			Button cancel = new Button { Text = ResourceHelper.GetString("cancel"), DialogResult = DialogResult.Cancel, Top = 72, Left = 100 };
			AcceptButton = ok; CancelButton = cancel;
			FormBorderStyle = FormBorderStyle.FixedDialog; StartPosition = FormStartPosition.CenterParent;
			ClientSize = new System.Drawing.Size(200, 108);
			Controls.AddRange(new Control[] { fromCurrent, fromEnd, ok, cancel });
		}

		/// <summary>Whether the new story follows the current story.</summary>
		public bool InsertFromCurrent { get { return fromCurrent.Checked; } }
	}
}
