namespace Brivelin.CyGUI.Controls
{
	using System.ComponentModel;
	using System.Windows.Forms;
	using Brivelin.PrilaZo.Resources;

	/// <summary>
	/// Title combo box for supported layouts.
	/// </summary>
	[ToolboxItem(true)]
	public class TitleComboBox : System.Windows.Forms.ComboBox, ISupportInitialize
	{
		/// <summary>
		/// Initializes a new instance of the TitleComboBox class.
		/// </summary>
		public TitleComboBox()
		{
			// DropDown style lets the user type any title, not only the offered ones.
			this.DropDownStyle = ComboBoxStyle.DropDown;
		}

		/// <summary>
		/// Signals the object that initialization is starting.
		/// </summary>
		public void BeginInit()
		{
			// Clearing at BeginInit keeps repeated initialization from adding the two titles
			// twice.
			this.Items.Clear();
		}

		/// <summary>
		/// Signals the object that initialization is complete.
		/// </summary>
		public void EndInit()
		{
			InitBinding();
		}

		/// <summary>
		/// Sets up all bindings.
		/// </summary>
		private void InitBinding()
		{
			// The offered titles are resource strings, so they follow the current UI language.
			this.Items.Add(ResourceHelper.GetString(ResourceConstants.CaptionClassTitleName));
			this.Items.Add(ResourceHelper.GetString(ResourceConstants.CaptionClassIntersectorLabel));
		}
	}
}
