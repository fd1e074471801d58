/*
 * A WinForms panel that edits one boundary entry. When it is given an entry, it fills a drop-down
 * with the table entries that fit that entry's type, selects the matching row and copies the
 * entry's colour, second name and four numeric values into the controls. Edits in the text box,
 * numeric boxes and colour dialog are written back into the held entry (exposed by BoundData),
 * while picking another row copies that row's values into the entry and reloads the controls.
 * BOUND_SetDscipt must run before any event handler, since each handler reads fields of boundData.
 */
using Brivelin.AECPlus.Tools;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
	public class BoundaryDataCrtl : UserControl
	{
		/// <summary>
		/// Holds the table entries shown in TableTypList in the same order, so a combo index is
		/// also an index into this list.
		/// </summary>
		private List<Boundary4108Entry> tableList = new List<Boundary4108Entry>();

		private Boundary4108Entry boundData;

		/// <summary>
		/// True while BOUND_UpdateDialogData runs. Setting control values raises ValueChanged,
		/// which calls back in, and this flag makes those nested calls return Failure instead of
		/// copying half-loaded controls into boundData.
		/// </summary>
		private bool bFilling;

		private IContainer components;

		private ColorDialog Local_ColorDialog;

		private UltraGroupBox Local_UltraGroupBox3;

		private BatiNumericBox OuterMassTransferBox;

		private BatiNumericBox OuterHeatTransferBox;

		private UltraLabel Local_UltraLabel9;

		private UltraLabel Local_UltraLabel10;

		private UltraGroupBox Local_UltraGroupBox2;

		private BatiNumericBox InnerMassTransferBox;

		private BatiNumericBox InnerTempBox;

		private UltraLabel Local_UltraLabel6;

		private UltraLabel Local_UltraLabel7;

		private UltraGroupBox Local_UltraGroupBox1;

		private ComboBox TableTypList;

		private UltraTextEditor Name2TextBox;

		private UltraButton ColorButt;

		private UltraLabel Local_UltraLabel4;

		private UltraLabel Local_UltraLabel3;

		private UltraLabel Local_UltraLabel5;

		public Boundary4108Entry BoundData
		{
			get
			{
				return this.boundData;
			}
		}

		public BoundaryDataCrtl()
		{
			this.InitializeComponent();
		}

		/// <summary>
		/// Stores the entry to edit and rebuilds the panel from it; the entry must not be null.
		/// </summary>
		internal void BOUND_SetDscipt(Boundary4108Entry boundary)
		{
			this.boundData = boundary;
			this.Local_OnInitDialogPage();
		}

		protected void Local_OnInitDialogPage()
		{
			try
			{
				this.tableList.Clear();
				// Both lists are cleared together so repeated calls keep combo items and tableList
				// aligned.
				this.TableTypList.Items.Clear();
				using (List<Boundary4108Entry>.Enumerator enumerator = PsiTherm3D.BoundaryTypeTable4108.list.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						Boundary4108Entry current = enumerator.Current;
						// Inside types list inside, insideFree and adiabat entries. Outside types
						// list outside, outsideFree and adiabat entries. Any other type lists
						// outside, outsideFree and earth entries.
						switch (this.boundData.type)
						{
						case BoundaryType.inside:
						case BoundaryType.insideFree:
							if (current.type == BoundaryType.inside || current.type == BoundaryType.insideFree || current.type == BoundaryType.adiabat)
							{
								this.TableTypList.Items.Add(current.name);
								this.tableList.Add(current);
								continue;
							}
							continue;
						case BoundaryType.outside:
						case BoundaryType.outsideFree:
							if (current.type == BoundaryType.outside || current.type == BoundaryType.outsideFree || current.type == BoundaryType.adiabat)
							{
								this.TableTypList.Items.Add(current.name);
								this.tableList.Add(current);
								continue;
							}
							continue;
						default:
							if (current.type == BoundaryType.outside || current.type == BoundaryType.outsideFree || current.type == BoundaryType.earth)
							{
								this.TableTypList.Items.Add(current.name);
								this.tableList.Add(current);
								continue;
							}
							continue;
						}
					}
				}
				// Stays -1 when no listed entry matches by Compare; if the third listed entry
				// matches, num is 2 and that row is selected.
				int num = -1;
				using (List<Boundary4108Entry>.Enumerator enumerator2 = this.tableList.GetEnumerator())
				{
					while (enumerator2.MoveNext())
					{
						Boundary4108Entry current2 = enumerator2.Current;
						if (Boundary4108Entry.Compare(this.boundData, current2))
						{
							num = this.tableList.IndexOf(current2);
							break;
						}
					}
				}
				if (num >= 0)
				{
					// Setting SelectedIndex raises SelectedIndexChanged, which copies that row's
					// values into boundData and sets tableIndex only when the index differs from
					// tableIndex.
					this.TableTypList.SelectedIndex = num;
				}
				else
				{
					this.TableTypList.SelectedIndex = this.boundData.tableIndex;
				}
				// Uses tableIndex rather than num: when the boundary matched a table entry by
				// value, its type is still taken from the entry stored at tableIndex, and a
				// tableIndex outside tableList throws here; the catch then logs it and leaves the
				// panel unfilled.
				this.boundData.type = this.tableList[this.boundData.tableIndex].type;
				this.BOUND_UpdateDialogData(false);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Critical);
			}
		}

		/// <summary>
		/// With bFromDialog false it loads the entry into the controls and returns LoadDialog. With
		/// true it copies the controls into the entry and returns GoOn. It returns Failure on a
		/// nested call or an exception.
		/// </summary>
		internal UpdateDialogDataResult BOUND_UpdateDialogData(bool bFromDialog)
		{
			UpdateDialogDataResult returnValue;
			try
			{
				if (this.bFilling)
				{
					returnValue = UpdateDialogDataResult.Failure;
				}
				else
				{
					this.bFilling = true;
					UpdateDialogDataResult result = UpdateDialogDataResult.LoadDialog;
					if (!bFromDialog)
					{
						this.bFilling = true;
						this.Local_UltraLabel4.Appearance.BackColor = this.boundData.color;
						this.Name2TextBox.Text = this.boundData.name2;
						this.InnerTempBox.Value = this.boundData.psiTemp;
						this.InnerMassTransferBox.Value = this.boundData.psiRs;
						this.OuterHeatTransferBox.Value = this.boundData.fTemp;
						this.OuterMassTransferBox.Value = this.boundData.fRs;
						this.InnerTempBox.Enabled = true;
						this.InnerMassTransferBox.Enabled = true;
						this.OuterHeatTransferBox.Enabled = true;
						this.OuterMassTransferBox.Enabled = true;
						// The handler then sees SelectedIndex equal to tableIndex and does
						// nothing, so this does not recurse into a reload.
						this.TableTypList.SelectedIndex = this.boundData.tableIndex;
						// Inside, outside and earth show their values read-only with the colour
						// locked. Adiabat allows only a colour change. Every other type allows
						// editing the colour and all four values.
						switch (this.boundData.type)
						{
						case BoundaryType.inside:
						case BoundaryType.outside:
						case BoundaryType.earth:
							this.ColorButt.Enabled = false;
							this.InnerTempBox.Editable = false;
							this.InnerMassTransferBox.Editable = false;
							this.OuterHeatTransferBox.Editable = false;
							this.OuterMassTransferBox.Editable = false;
							break;
						case BoundaryType.adiabat:
							this.ColorButt.Enabled = true;
							this.InnerTempBox.Editable = false;
							this.InnerMassTransferBox.Editable = false;
							this.OuterHeatTransferBox.Editable = false;
							this.OuterMassTransferBox.Editable = false;
							break;
						default:
							this.ColorButt.Enabled = true;
							this.InnerTempBox.Editable = true;
							this.InnerMassTransferBox.Editable = true;
							this.OuterHeatTransferBox.Editable = true;
							this.OuterMassTransferBox.Editable = true;
							break;
						}
						// An adiabat boundary hides both value groups.
						bool visible = this.boundData.type != BoundaryType.adiabat;
						this.Local_UltraGroupBox2.Visible = visible;
						this.Local_UltraGroupBox3.Visible = visible;
						result = UpdateDialogDataResult.LoadDialog;
					}
					else
					{
						this.boundData.color = this.Local_UltraLabel4.Appearance.BackColor;
						this.boundData.name2 = this.Name2TextBox.Text;
						this.boundData.psiTemp = this.InnerTempBox.Value;
						this.boundData.psiRs = this.InnerMassTransferBox.Value;
						this.boundData.fTemp = this.OuterHeatTransferBox.Value;
						this.boundData.fRs = this.OuterMassTransferBox.Value;
						result = UpdateDialogDataResult.GoOn;
					}
					// Cleared on both paths, and the catch clears it too, so an exception does not
					// leave later updates blocked.
					this.bFilling = false;
					returnValue = result;
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Critical);
				this.bFilling = false;
				returnValue = UpdateDialogDataResult.Failure;
			}
			return returnValue;
		}

		/// <summary>
		/// Shared ValueChanged handler for the name box and the four numeric boxes; it writes every
		/// control back, not just the one that changed.
		/// </summary>
		private void UpdateVariablesFromDialog(object sender, EventArgs e)
		{
			this.BOUND_UpdateDialogData(true);
		}

		/// <summary>
		/// Choosing a different row replaces the entry's values with that row's, records the new
		/// index, then reloads the controls. Re-selecting the current index does nothing.
		/// </summary>
		private void TableTypList_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				if (this.TableTypList.SelectedIndex != this.boundData.tableIndex)
				{
					this.boundData.CopyValuesFrom(this.tableList[this.TableTypList.SelectedIndex]);
					this.boundData.tableIndex = this.TableTypList.SelectedIndex;
					UpdateDialogDataResult presult = this.BOUND_UpdateDialogData(false);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Critical);
			}
		}

		/// <summary>
		/// The dialog opens on the current swatch colour. On OK the swatch takes the new colour and
		/// the controls-to-entry copy stores it in boundData.color. Cancel leaves both unchanged.
		/// </summary>
		private void ColorButton_Click(object sender, EventArgs e)
		{
			try
			{
				this.Local_ColorDialog.Color = this.Local_UltraLabel4.Appearance.BackColor;
				if (this.Local_ColorDialog.ShowDialog(this) != DialogResult.OK)
				{
					return;
				}
				this.Local_UltraLabel4.Appearance.BackColor = this.Local_ColorDialog.Color;
				UpdateDialogDataResult presult = this.BOUND_UpdateDialogData(true);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Critical);
			}
		}

		/// <summary>
		/// Disposes the designer container before the base control releases its own resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the layout. Numeric boxes accept -9999 to 9999, the name and value editors raise
		/// UpdateVariablesFromDialog, and the combo raises TableTypList_SelectedIndexChanged.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BoundaryDataCrtl));
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            this.Local_ColorDialog = new System.Windows.Forms.ColorDialog();
            this.Local_UltraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
            this.OuterMassTransferBox = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.OuterHeatTransferBox = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.Local_UltraLabel9 = new Infragistics.Win.Misc.UltraLabel();
            this.Local_UltraLabel10 = new Infragistics.Win.Misc.UltraLabel();
            this.Local_UltraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.InnerMassTransferBox = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.InnerTempBox = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.Local_UltraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.Local_UltraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.Local_UltraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.TableTypList = new System.Windows.Forms.ComboBox();
            this.Name2TextBox = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ColorButt = new Infragistics.Win.Misc.UltraButton();
            this.Local_UltraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.Local_UltraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.Local_UltraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.Local_UltraGroupBox3)).BeginInit();
            this.Local_UltraGroupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.OuterMassTransferBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OuterHeatTransferBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Local_UltraGroupBox2)).BeginInit();
            this.Local_UltraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InnerMassTransferBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InnerTempBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Local_UltraGroupBox1)).BeginInit();
            this.Local_UltraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Name2TextBox)).BeginInit();
            this.SuspendLayout();
            // 
            // Local_UltraGroupBox3
            // 
            resources.ApplyResources(this.Local_UltraGroupBox3, "Local_UltraGroupBox3");
            this.Local_UltraGroupBox3.Controls.Add(this.OuterMassTransferBox);
            this.Local_UltraGroupBox3.Controls.Add(this.OuterHeatTransferBox);
            this.Local_UltraGroupBox3.Controls.Add(this.Local_UltraLabel9);
            this.Local_UltraGroupBox3.Controls.Add(this.Local_UltraLabel10);
            this.Local_UltraGroupBox3.Name = "Local_UltraGroupBox3";
            // 
            // OuterMassTransferBox
            // 
            this.OuterMassTransferBox.BackColor = System.Drawing.Color.Transparent;
            this.OuterMassTransferBox.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Value;
            this.OuterMassTransferBox.DecimalPlaces = 5;
            resources.ApplyResources(this.OuterMassTransferBox, "OuterMassTransferBox");
            this.OuterMassTransferBox.LabelWidth = 40;
            this.OuterMassTransferBox.MaxValue = 9999;
            this.OuterMassTransferBox.MinValue = -9999;
            this.OuterMassTransferBox.Name = "OuterMassTransferBox";
            this.OuterMassTransferBox.Value = 1;
            this.OuterMassTransferBox.ValueChanged += new System.EventHandler(this.UpdateVariablesFromDialog);
            // 
            // OuterHeatTransferBox
            // 
            this.OuterHeatTransferBox.BackColor = System.Drawing.Color.Transparent;
            this.OuterHeatTransferBox.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Value;
            this.OuterHeatTransferBox.DecimalPlaces = 3;
            resources.ApplyResources(this.OuterHeatTransferBox, "OuterHeatTransferBox");
            this.OuterHeatTransferBox.LabelWidth = 40;
            this.OuterHeatTransferBox.MaxValue = 9999;
            this.OuterHeatTransferBox.MinValue = -9999;
            this.OuterHeatTransferBox.Name = "OuterHeatTransferBox";
            this.OuterHeatTransferBox.Value = 1;
            this.OuterHeatTransferBox.ValueChanged += new System.EventHandler(this.UpdateVariablesFromDialog);
            // 
            // Local_UltraLabel9
            // 
            resources.ApplyResources(appearance, "appearance");
            resources.ApplyResources(appearance.FontData, "appearance.FontData");
            appearance.ForceApplyResources = "";
            this.Local_UltraLabel9.Appearance = appearance;
            resources.ApplyResources(this.Local_UltraLabel9, "Local_UltraLabel9");
            this.Local_UltraLabel9.Name = "Local_UltraLabel9";
            // 
            // Local_UltraLabel10
            // 
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            appearance2.ForceApplyResources = "";
            this.Local_UltraLabel10.Appearance = appearance2;
            resources.ApplyResources(this.Local_UltraLabel10, "Local_UltraLabel10");
            this.Local_UltraLabel10.Name = "Local_UltraLabel10";
            // 
            // Local_UltraGroupBox2
            // 
            resources.ApplyResources(this.Local_UltraGroupBox2, "Local_UltraGroupBox2");
            this.Local_UltraGroupBox2.Controls.Add(this.InnerMassTransferBox);
            this.Local_UltraGroupBox2.Controls.Add(this.InnerTempBox);
            this.Local_UltraGroupBox2.Controls.Add(this.Local_UltraLabel6);
            this.Local_UltraGroupBox2.Controls.Add(this.Local_UltraLabel7);
            this.Local_UltraGroupBox2.Name = "Local_UltraGroupBox2";
            // 
            // InnerMassTransferBox
            // 
            this.InnerMassTransferBox.BackColor = System.Drawing.Color.Transparent;
            this.InnerMassTransferBox.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Value;
            this.InnerMassTransferBox.DecimalPlaces = 5;
            resources.ApplyResources(this.InnerMassTransferBox, "InnerMassTransferBox");
            this.InnerMassTransferBox.LabelWidth = 40;
            this.InnerMassTransferBox.MaxValue = 9999;
            this.InnerMassTransferBox.MinValue = -9999;
            this.InnerMassTransferBox.Name = "InnerMassTransferBox";
            this.InnerMassTransferBox.Value = 1;
            this.InnerMassTransferBox.ValueChanged += new System.EventHandler(this.UpdateVariablesFromDialog);
            // 
            // InnerTempBox
            // 
            this.InnerTempBox.BackColor = System.Drawing.Color.Transparent;
            this.InnerTempBox.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Value;
            this.InnerTempBox.DecimalPlaces = 3;
            resources.ApplyResources(this.InnerTempBox, "InnerTempBox");
            this.InnerTempBox.LabelWidth = 40;
            this.InnerTempBox.MaxValue = 9999;
            this.InnerTempBox.MinValue = -9999;
            this.InnerTempBox.Name = "InnerTempBox";
            this.InnerTempBox.Value = 1;
            this.InnerTempBox.ValueChanged += new System.EventHandler(this.UpdateVariablesFromDialog);
            // 
            // Local_UltraLabel6
            // 
            resources.ApplyResources(appearance3, "appearance3");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            appearance3.ForceApplyResources = "";
            this.Local_UltraLabel6.Appearance = appearance3;
            resources.ApplyResources(this.Local_UltraLabel6, "Local_UltraLabel6");
            this.Local_UltraLabel6.Name = "Local_UltraLabel6";
            // 
            // Local_UltraLabel7
            // 
            resources.ApplyResources(appearance4, "appearance4");
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            appearance4.ForceApplyResources = "";
            this.Local_UltraLabel7.Appearance = appearance4;
            resources.ApplyResources(this.Local_UltraLabel7, "Local_UltraLabel7");
            this.Local_UltraLabel7.Name = "Local_UltraLabel7";
            // 
            // Local_UltraGroupBox1
            // 
            resources.ApplyResources(this.Local_UltraGroupBox1, "Local_UltraGroupBox1");
            this.Local_UltraGroupBox1.Controls.Add(this.TableTypList);
            this.Local_UltraGroupBox1.Controls.Add(this.Name2TextBox);
            this.Local_UltraGroupBox1.Controls.Add(this.ColorButt);
            this.Local_UltraGroupBox1.Controls.Add(this.Local_UltraLabel4);
            this.Local_UltraGroupBox1.Controls.Add(this.Local_UltraLabel3);
            this.Local_UltraGroupBox1.Controls.Add(this.Local_UltraLabel5);
            this.Local_UltraGroupBox1.Name = "Local_UltraGroupBox1";
            // 
            // TableTypList
            // 
            this.TableTypList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.TableTypList.FormattingEnabled = true;
            resources.ApplyResources(this.TableTypList, "TableTypList");
            this.TableTypList.Name = "TableTypList";
            this.TableTypList.SelectedIndexChanged += new System.EventHandler(this.TableTypList_SelectedIndexChanged);
            // 
            // Name2TextBox
            // 
            resources.ApplyResources(this.Name2TextBox, "Name2TextBox");
            this.Name2TextBox.Name = "Name2TextBox";
            this.Name2TextBox.ValueChanged += new System.EventHandler(this.UpdateVariablesFromDialog);
            // 
            // ColorButt
            // 
            resources.ApplyResources(this.ColorButt, "ColorButt");
            this.ColorButt.Name = "ColorButt";
            this.ColorButt.Click += new System.EventHandler(this.ColorButton_Click);
            // 
            // Local_UltraLabel4
            // 
            appearance5.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "";
            this.Local_UltraLabel4.Appearance = appearance5;
            resources.ApplyResources(this.Local_UltraLabel4, "Local_UltraLabel4");
            this.Local_UltraLabel4.Name = "Local_UltraLabel4";
            // 
            // Local_UltraLabel3
            // 
            resources.ApplyResources(appearance6, "appearance6");
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            appearance6.ForceApplyResources = "";
            this.Local_UltraLabel3.Appearance = appearance6;
            resources.ApplyResources(this.Local_UltraLabel3, "Local_UltraLabel3");
            this.Local_UltraLabel3.Name = "Local_UltraLabel3";
            // 
            // Local_UltraLabel5
            // 
            resources.ApplyResources(appearance7, "appearance7");
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            appearance7.ForceApplyResources = "";
            this.Local_UltraLabel5.Appearance = appearance7;
            resources.ApplyResources(this.Local_UltraLabel5, "Local_UltraLabel5");
            this.Local_UltraLabel5.Name = "Local_UltraLabel5";
            // 
            // Boundary4108DataCrtl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.Local_UltraGroupBox3);
            this.Controls.Add(this.Local_UltraGroupBox2);
            this.Controls.Add(this.Local_UltraGroupBox1);
            this.Name = "Boundary4108DataCrtl";
            ((System.ComponentModel.ISupportInitialize)(this.Local_UltraGroupBox3)).EndInit();
            this.Local_UltraGroupBox3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.OuterMassTransferBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OuterHeatTransferBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Local_UltraGroupBox2)).EndInit();
            this.Local_UltraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.InnerMassTransferBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InnerTempBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Local_UltraGroupBox1)).EndInit();
            this.Local_UltraGroupBox1.ResumeLayout(false);
            this.Local_UltraGroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Name2TextBox)).EndInit();
            this.ResumeLayout(false);

        }
	}
}
