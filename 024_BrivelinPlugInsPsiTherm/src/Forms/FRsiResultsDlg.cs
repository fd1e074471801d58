/*
 * Plain fixed tool-window form whose layout comes entirely from resources.
 */
namespace Brivelin.PlugIns.PsiTherm.Forms
{
	public partial class FRsiResultsDlg : System.Windows.Forms.Form
	{
		public FRsiResultsDlg ()
		{
			this.InitializeComponent ();
		}
	}
}
