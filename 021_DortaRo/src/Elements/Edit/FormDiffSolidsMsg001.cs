/*
 * Help dialog for the first selection step. DontShowAgain gives the checkbox state, which
 * EleToolDiffSolids reads after OK to stop showing the dialog.
 */
using System;
using System.Windows.Forms;

namespace DortaRo.Elements.Edit
{
	public partial class FormDiffSolidsMsg001 : Form
	{
		#region constructor/destructor

		public FormDiffSolidsMsg001()
		{
			InitializeComponent();
		}

		#endregion

		#region properties

		public  bool DontShowAgain { get { return checkBox1.Checked; } }
		#endregion

		private void Form1_Load(object sender, EventArgs e)
		{

		}
	}
}
