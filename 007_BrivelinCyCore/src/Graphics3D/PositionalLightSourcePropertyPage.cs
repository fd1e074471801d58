/*
 * Edits a point light. UpdateDialogData moves the name, enabled, shadow and preview flags, colour,
 * intensity and three position coordinates between nine controls and a LightSourceProperties
 * object, in the direction its flag gives. OnDialogPageChangedExternal reloads the controls from
 * that data whenever it is called. InitializeComponent creates the controls, caps the intensity
 * and stacks them in a column.
 */
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ColorSelection;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyCore.Graphics3D
{
	/// <summary>
	/// Page of a light source with a position and no direction (a point light): name, enabled,
	/// shadows, colour, intensity and position, as the spot light page shows them.
	/// </summary>
	public class PositionalLightSourcePropertyPage : CyUserDialogPage
	{
		private UltraTextEditor m_tbName;
		private UltraCheckEditor m_cbEnabled;
		private UltraCheckEditor m_cbCasting;
		private UltraCheckEditor m_cbShowLightPreview;
		private ColorSelector m_ccLightColor;
		private NumericEditor m_neLightIntensity;
		private NumericEditor m_nePositionX;
		private NumericEditor m_nePositionY;
		private NumericEditor m_nePositionZ;

		public PositionalLightSourcePropertyPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// While updatingDialogData is set, a nested call returns NoOperation. Data of another type
		/// gives DataTypeInvalid and clears the flag. True writes the controls into the data and
		/// returns DataValidated. False shows the data and returns NoOperation.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;
			updatingDialogData = true;
			LightSourceProperties ls = Data as LightSourceProperties;
			if (ls == null)
			{
				updatingDialogData = false;
				return UpdateDialogDataResult.DataTypeInvalid;
			}
			UpdateDialogDataResult result;
			if (updateDialogData)
			{
				ls.Name = m_tbName.Text;
				ls.Enabled = m_cbEnabled.Checked;
				ls.CastsShadows = m_cbCasting.Checked;
				ls.ShowLightPreview = m_cbShowLightPreview.Checked;
				ls.LightColor = m_ccLightColor.Color;
				ls.Intensity = m_neLightIntensity.Value;
				ls.Position.x = m_nePositionX.Value;
				ls.Position.y = m_nePositionY.Value;
				ls.Position.z = m_nePositionZ.Value;
				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				m_tbName.Text = ls.Name;
				m_cbEnabled.Checked = ls.Enabled;
				m_cbCasting.Checked = ls.CastsShadows;
				m_cbShowLightPreview.Checked = ls.ShowLightPreview;
				m_ccLightColor.Color = ls.LightColor;
				m_neLightIntensity.Value = ls.Intensity;
				m_nePositionX.Value = ls.Position.x;
				m_nePositionY.Value = ls.Position.y;
				m_nePositionZ.Value = ls.Position.z;
				result = UpdateDialogDataResult.NoOperation;
			}
			updatingDialogData = false;
			return result;
		}

		/// <summary>
		/// This passes false, so values only flow from the data to the controls. If it arrives
		/// while this page is already updating, the guard makes it do nothing.
		/// </summary>
		public void OnDialogPageChangedExternal(object sender, CyUpdateDialogEventArgs e)
		{
			this.UpdateDialogData(false);
		}

		/// <summary>
		/// The intensity editor accepts at most 1.0. The nine controls take tops from 8 to 8 + 8·26
		/// = 216, and the page is 8 + 9·26 = 242 high, so 4 pixels remain under the last 22-pixel
		/// control.
		/// </summary>
		private void InitializeComponent()
		{
			m_tbName = new UltraTextEditor();
			m_cbEnabled = new UltraCheckEditor();
			m_cbCasting = new UltraCheckEditor();
			m_cbShowLightPreview = new UltraCheckEditor();
			m_ccLightColor = new ColorSelector();
			m_neLightIntensity = new NumericEditor();
			m_neLightIntensity.MaxValue = 1.0;
			m_neLightIntensity.ValueType = NumericValueType.Common;
			m_nePositionX = new NumericEditor();
			m_nePositionY = new NumericEditor();
			m_nePositionZ = new NumericEditor();
			m_nePositionX.ValueType = m_nePositionY.ValueType = m_nePositionZ.ValueType = NumericValueType.Length;
			Control[] controls = { m_tbName, m_cbEnabled, m_cbCasting, m_cbShowLightPreview, m_ccLightColor, m_neLightIntensity, m_nePositionX, m_nePositionY, m_nePositionZ };
			SuspendLayout();
			for (int i = 0; i < controls.Length; i++)
			{
				controls[i].Location = new Point(8, 8 + i * 26);
				controls[i].Size = new Size(200, 22);
				Controls.Add(controls[i]);
			}
			Name = "PositionalLightSourcePropertyPage";
			Size = new Size(300, 8 + controls.Length * 26);
			ResumeLayout(false);
		}
	}
}
