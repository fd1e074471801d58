namespace Brivelin.CyCore.Text
{
	using System.Windows.Forms;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Controls;


	/// <summary>
	/// Owner-drawn combo box that shows one bitmap per label type.
	/// </summary>
	public class LabelTypeComboBox : ImageComboBox
	{
		public LabelTypeComboBox()
		{}

		/// <summary>
		/// Must be called before SelectedIndex is set; the page casts the index straight to the
		/// enum, so this list has to follow enum order.
		/// </summary>
		public void InitializeContent()
		{
			// clear current items
			Items.Clear();

			// label type
			ChildTextLabelType[] labelTypes = new ChildTextLabelType[]
			{
				ChildTextLabelType.PlainText,
				ChildTextLabelType.BaseLine,
				ChildTextLabelType.RoundBoxItemText,
				ChildTextLabelType.RoundBox,
				ChildTextLabelType.Rect
			};

			AddLabelEntries(labelTypes);
		}

		private void AddLabelEntries(ChildTextLabelType[] labelTypes)
		{
			Items.Clear();
			const string path = "Images.TextLabelType.";
			for (int l = 0; l < labelTypes.Length; l++)
			{
				// Each bitmap resource name is the path prefix with the enum name and extension appended.
				int index = Items.Add(new ImageComboBoxItem("",
						ResourceHelper.LoadBitmap(path + labelTypes[l] + ".bmp"), labelTypes[l]));
			}
		}
	}
}
