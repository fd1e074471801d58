/*
 * Dialog that edits a UValueItem: a numeric value, a name picked or typed in a combo box, and a
 * color. The uData constructor copies the given item into the dialog's own item. Load pushes that
 * item's values into the controls, and the change handlers write edits back, so UData holds the
 * edited copy rather than the caller's item.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue
{
	public class UValueDlg : CyGUI.Base.CyDialog
	{
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.Misc.UltraLabel label15;
		private Infragistics.Win.Misc.UltraLabel _U_d_abc;
		private Infragistics.Win.Misc.UltraLabel label16;
		private Infragistics.Win.Misc.UltraLabel _Name;
		private Infragistics.Win.Misc.UltraButton btnChooseColor;
		private System.Windows.Forms.ColorDialog cdlgColor;
		private CyGUI.Controls.NumericEditor _U_value;

		private ComboBox _foliaName;

		private UValueItem theUData = new UValueItem();
		public UValueDlg()
		{
			this.InitializeComponent();

			this._foliaName.SelectionChangeCommitted += new EventHandler(_foliaName_SelectionChangeCommitted);
			this._foliaName.TextChanged += new EventHandler(_foliaName_TextChanged);
		}

		public UValueDlg(UValueItem uData)
			: this()
		{
			this.theUData.CopyValuesFrom(uData);
		}

		public UValueItem UData
		{
			get
			{
				return this.theUData;
			}
		}

		/// <summary>
		/// A null name leaves the selection alone, and an empty name selects the first entry.
		/// Otherwise the first entry whose text matches ignoring case is selected, and a name not
		/// in the list is added as a new entry and selected.
		/// </summary>
		public void SetSelectedText(string name)
		{
			if(null == name)
			{
				return;
			}
			if(name.Length < 1)
			{
				this._foliaName.SelectedIndex = 0;
				return;
			}

			int index = -1;
			int i = 0;
			while(i < this._foliaName.Items.Count && index < 0)
			{
				// The list holds strings added in InitializeComponent and any value list items
				// added here; both are matched by their text.
				object entry = this._foliaName.Items[i];
				Infragistics.Win.ValueListItem item = entry as Infragistics.Win.ValueListItem;
				string text = (null != item) ? item.DisplayText : entry as string;
				if(null != text)
				{
					if(0 == String.Compare(name, text, true))
					{
						index = i;
					}
				}
				++i;
			}

			if(index < 0)
			{
				this._foliaName.Items.Add(new Infragistics.Win.ValueListItem(null, name));

				this._foliaName.SelectedIndex = this._foliaName.Items.Count - 1;
				return;
			}
			this._foliaName.SelectedIndex = index;
		}

		private void btnChooseColor_Click(object sender, EventArgs e)
		{
			try
			{
				// The color dialog starts from the label's current color; cancelling changes
				// nothing.
				cdlgColor.Color = this._U_d_abc.Appearance.BackColor;
				if(DialogResult.OK != this.cdlgColor.ShowDialog(this))
				{
					return;
				}
				this._U_d_abc.Appearance.BackColor = this.cdlgColor.Color;
				this.theUData.TheColor = this.cdlgColor.Color;
			}
			catch(Exception ex)
			{
				CyUtil.Logging.Log(this, ex.StackTrace, CyUtil.LoggingType.Error);
			}
		}

		/// <summary>
		/// Both this handler and the TextChanged handler write the name, so the item follows both
		/// picked and typed text. An exception here, such as indexing with no selection, is
		/// swallowed.
		/// </summary>
		private void _foliaName_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				if(null != this._foliaName)
				{
					if(this._foliaName.Items.Count>0)
					{
						this.theUData.Name = this._foliaName.Items[this._foliaName.SelectedIndex].ToString();
					}
				}
			}
			catch
			{
			}
		}

		private void _foliaName_SelectedValueChanged(object sender, EventArgs e)
		{
			try
			{
			}
			catch
			{
			}
		}

		private void _foliaName_SelectionChangeCommitted(object sender, EventArgs e)
		{
			try
			{
			}
			catch
			{
			}
		}

		private void _foliaName_TextChanged(object sender, EventArgs e)
		{
			try
			{
				this.theUData.Name = _foliaName.Text;
			}
			catch
			{
			}
		}

		private void _U_value_ValueChanged(object sender, EventArgs e)
		{
			this.theUData.Value = _U_value.Value;
		}
		/// <summary>
		/// Runs after the constructors, so the values copied by the uData constructor are what the
		/// controls show.
		/// </summary>
		private void UValueDlg_Load(object sender, EventArgs e)
		{
			this._U_value.Value = this.theUData.Value;
			this.SetSelectedText(this.theUData.Name);
			this._U_d_abc.Appearance.BackColor = this.theUData.TheColor;
		}
		protected override void Dispose(bool disposing)
		{
			if(disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(UValueDlg));
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			label15 = new Infragistics.Win.Misc.UltraLabel();
			_U_value = new CyGUI.Controls.NumericEditor();
			_U_d_abc = new Infragistics.Win.Misc.UltraLabel();
			_Name = new Infragistics.Win.Misc.UltraLabel();
			label16 = new Infragistics.Win.Misc.UltraLabel();
			btnChooseColor = new Infragistics.Win.Misc.UltraButton();
			cdlgColor = new System.Windows.Forms.ColorDialog();
			_foliaName = new System.Windows.Forms.ComboBox();
			((System.ComponentModel.ISupportInitialize)(this._U_value)).BeginInit();
			this.SuspendLayout();
			// 
			// label15
			// 
			resources.ApplyResources(appearance, "appearance");
			resources.ApplyResources(appearance.FontData, "appearance.FontData");
			appearance.ForceApplyResources = "FontData|";
			this.label15.Appearance = appearance;
			resources.ApplyResources(this.label15, "label15");
			this.label15.Name = "label15";
			// 
			// _U_value
			// 
			this._U_value.BackColor = System.Drawing.Color.Transparent;
			this._U_value.LabelWidth = 55;
			resources.ApplyResources(this._U_value, "_U_value");
			this._U_value.MaxValue = 10000;
			this._U_value.Name = "_U_value";
			this._U_value.Value = ((double)(1));
			this._U_value.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this._U_value.ValueChanged += new System.EventHandler(this._U_value_ValueChanged);
			// 
			// _U_d_abc
			// 
			appearance5.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
			resources.ApplyResources(appearance5, "appearance5");
			appearance5.ForceApplyResources = "FontData|";
			this._U_d_abc.Appearance = appearance5;
			resources.ApplyResources(this._U_d_abc, "_U_d_abc");
			this._U_d_abc.Name = "_U_d_abc";
			// 
			// _Name
			// 
			resources.ApplyResources(appearance2, "appearance2");
			resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
			appearance2.ForceApplyResources = "FontData|";
			this._Name.Appearance = appearance2;
			resources.ApplyResources(this._Name, "_Name");
			this._Name.Name = "_Name";
			// 
			// label16
			// 
			resources.ApplyResources(appearance3, "appearance3");
			resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
			appearance3.ForceApplyResources = "FontData|";
			this.label16.Appearance = appearance3;
			resources.ApplyResources(this.label16, "label16");
			this.label16.Name = "label16";
			// 
			// btnChooseColor
			// 
			resources.ApplyResources(this.btnChooseColor, "btnChooseColor");
			this.btnChooseColor.Name = "btnChooseColor";
			this.btnChooseColor.Click += new System.EventHandler(this.btnChooseColor_Click);
			// 
			// _foliaName
			// 
			this._foliaName.FormattingEnabled = true;
			this._foliaName.Items.AddRange(new object[] {
            resources.GetString("_foliaName.Items"),
            resources.GetString("_foliaName.Items1"),
            resources.GetString("_foliaName.Items2"),
            resources.GetString("_foliaName.Items3"),
            resources.GetString("_foliaName.Items4"),
            resources.GetString("_foliaName.Items5"),
            resources.GetString("_foliaName.Items6")});
			resources.ApplyResources(this._foliaName, "_foliaName");
			this._foliaName.Name = "_foliaName";
			this._foliaName.SelectedIndexChanged += new System.EventHandler(this._foliaName_SelectedIndexChanged);
			this._foliaName.SelectedValueChanged += new System.EventHandler(this._foliaName_SelectedValueChanged);
			// 
			// UValueDlg
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this._foliaName);
			this.Controls.Add(this.btnChooseColor);
			this.Controls.Add(this._U_value);
			this.Controls.Add(this._U_d_abc);
			this.Controls.Add(this._Name);
			this.Controls.Add(this.label16);
			this.Controls.Add(this.label15);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "UValueDlg";
			this.ShowIcon = false;
			this.Load += new System.EventHandler(this.UValueDlg_Load);
			((System.ComponentModel.ISupportInitialize)(this._U_value)).EndInit();
			this.ResumeLayout(false);

		}
	}
}
