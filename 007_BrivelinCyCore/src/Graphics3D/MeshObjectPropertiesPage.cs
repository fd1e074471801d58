/*
 * Edits a mesh object's size. UpdateDialogData copies values between five controls and a
 * MeshObjectProperties data object, in the direction its flag gives, and fills a read-only box
 * with the article data. InitializeComponent builds and stacks the controls.
 */
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyCore.Graphics3D
{
	/// <summary>
	/// Page of a mesh object: its size (width, depth, height, height above floor, distorted
	/// scaling) to edit, and its article data and file to read.
	/// </summary>
	public class MeshObjectPropertiesPage : CyUserDialogPage
	{
		private NumericEditor m_neWidth;
		private NumericEditor m_neDepth;
		private NumericEditor m_neHeight;
		private NumericEditor m_neHeightFloor;
		private UltraCheckEditor m_cbScaleDistorted;
		private TextBox m_tbInfo;

		public MeshObjectPropertiesPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// With true, the editor values go into the data and DataValidated is returned. With false,
		/// the data is shown and NoOperation is returned. While updatingDialogData is set, a nested
		/// call does nothing. The flag is cleared on every exit, including the wrong-type one.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;
			updatingDialogData = true;
			MeshObjectProperties props = Data as MeshObjectProperties;
			if (props == null)
			{
				updatingDialogData = false;
				return UpdateDialogDataResult.DataTypeInvalid;
			}
			UpdateDialogDataResult result;
			if (updateDialogData)
			{
				props.Width = m_neWidth.Value;
				props.Depth = m_neDepth.Value;
				props.Height = m_neHeight.Value;
				props.HeightFloor = m_neHeightFloor.Value;
				props.ScaleDistorted = m_cbScaleDistorted.Checked;
				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				m_neWidth.Value = props.Width;
				m_neDepth.Value = props.Depth;
				m_neHeight.Value = props.Height;
				m_neHeightFloor.Value = props.HeightFloor;
				m_cbScaleDistorted.Checked = props.ScaleDistorted;
				// The lines come in a fixed order: article, manufacturer, internet, info, file
				// name. The box is read-only and is never read back into the data.
				m_tbInfo.Lines = new string[] { props.Article, props.Manufacturer, props.Internet, props.Info, props.FileName };
				result = UpdateDialogDataResult.NoOperation;
			}
			updatingDialogData = false;
			return result;
		}

		/// <summary>
		/// Each control's top is 8 + i·26. The fifth editor (i = 4) sits at 112, the info box at 8
		/// + 5·26 = 138, and the page is 110 + 130 = 240 high.
		/// </summary>
		private void InitializeComponent()
		{
			m_neWidth = new NumericEditor();
			m_neDepth = new NumericEditor();
			m_neHeight = new NumericEditor();
			m_neHeightFloor = new NumericEditor();
			m_neWidth.ValueType = m_neDepth.ValueType = m_neHeight.ValueType = m_neHeightFloor.ValueType = NumericValueType.Length;
			m_cbScaleDistorted = new UltraCheckEditor();
			m_tbInfo = new TextBox();
			m_tbInfo.Multiline = true;
			m_tbInfo.ReadOnly = true;
			Control[] controls = { m_neWidth, m_neDepth, m_neHeight, m_neHeightFloor, m_cbScaleDistorted };
			SuspendLayout();
			for (int i = 0; i < controls.Length; i++)
			{
				controls[i].Location = new Point(8, 8 + i * 26);
				controls[i].Size = new Size(200, 22);
				Controls.Add(controls[i]);
			}
			m_tbInfo.Location = new Point(8, 8 + controls.Length * 26);
			m_tbInfo.Size = new Size(280, 90);
			Controls.Add(m_tbInfo);
			Name = "MeshObjectPropertiesPage";
			Size = new Size(300, 110 + controls.Length * 26);
			ResumeLayout(false);
		}
	}
}
