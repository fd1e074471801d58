/*
 * Help dialog for the second selection step; DontShowAgain returns the checkbox state.
 */
using System.Windows.Forms;

namespace DortaRo.Elements.Edit
{
	public partial class FormDiffSolidsMsg002 : Form
	{
		#region constructor/destructor

		public FormDiffSolidsMsg002()
		{
			InitializeComponent();
		}

		#endregion

		#region properties

		public  bool DontShowAgain { get { return checkBox1.Checked; } }
		#endregion

	}
}
