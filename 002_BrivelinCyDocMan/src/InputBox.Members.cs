namespace Brivelin.CyDocMan
{
	public partial class InputBox
	{
		/// <summary>
		/// Once the controls exist: the entry field has the focus, its text selected.
		/// </summary>
		private void Initializing()
		{
			this.ActiveControl = this.textBoxString;
			this.textBoxString.SelectAll();
		}
	}
}
