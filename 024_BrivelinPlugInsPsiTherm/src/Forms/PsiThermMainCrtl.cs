/*
 * Provides a WinForms control for viewing and editing a psiTherm detail-properties object, mainly
 * its module settings, and reports accepted edits to listeners through two events.
 * ExchangeModuleData copies module values between the editors and the PsiDetailProperties object
 * returned by GetPsiDetailProperties, in the direction its flag selects, and then recomputes which
 * editors are enabled. The value-changed handlers and the replacement button share one sequence:
 * skip while m_bExternUpdating is set, ask Confirm, call UpdateDialogData(false) if refused, and
 * otherwise raise OnChangeCalculateProperties with eClick, call UpdateDialogData(true), and raise
 * it again with eClickedAndClearMesh. Module replacement entries are loaded on first need and
 * cached in _moduleReplacements. Exceptions inside these handlers are caught and discarded.
 */
#pragma warning disable 1591

#region Using directives
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Resources;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using ModuleReplacementAssi = Brivelin.PlugIns.PsiTherm.Forms.ModuleReplacementAssi;
#endregion

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	public partial class PsiThermMainCrtl : UserControl
	{
		/// <summary>
		/// Raised only through RaiseChangeDrawingProperties, which does nothing when there are no
		/// subscribers.
		/// </summary>
		public event PsiThermEvents.OnChangeDrawingPropertiesEventHandler OnChangeDrawingProperties;
		/// <summary>
		/// On each accepted edit this is raised twice around UpdateDialogData(true): first with
		/// eClick, then with eClickedAndClearMesh.
		/// </summary>
		public event PsiThermEvents.OnChangeCalculatePropertiesEventHandler OnChangeCalculateProperties;
		private int _selectedIndex = -1;
		/// <summary>
		/// Holds the dialog's data as a plain object; PsiDetailProps exposes it only when it really
		/// is a PsiDetailProperties.
		/// </summary>
		private object _dialogData;
		private IView _view;
		/// <summary>
		/// While true, the module handler, the calculation handler and the replacement button
		/// return at once without confirming or raising events.
		/// </summary>
		private bool m_bExternUpdating;
		/// <summary>
		/// Stays null until EnsureModuleReplacements first needs it, then keeps whatever
		/// LoadReplacements returned, including an empty list.
		/// </summary>
		private ModuleReplacementAssi.ReplacementList _moduleReplacements;
		private bool _isLoaded;
		private System.ComponentModel.IContainer components;
		private UltraPanel ultraPanel1;
		private UltraExpandableGroupBox ultraExpandableGroupBox1;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
		private UltraExpandableGroupBox ultraExpandableGroupBox2;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
		private UltraExpandableGroupBox ultraExpandableGroupBox3;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
		private UltraExpandableGroupBox ultraExpandableGroupBox4;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel5;
		private UltraLabel ultraLabel1;
		private UltraLabel ultraLabel2;
		private UltraLabel ultraLabel3;
		private UltraLabel ultraLabel4;
		private UltraLabel ultraLabel5;
		private UltraGroupBox ultraGroupBox1;
		private UltraOptionSet ultraOptionSet1;
		private UltraLabel ultraLabel6;
		private UltraCheckEditor ultraCheckEditor1;
		private UltraButton ultraButton1;
		private UltraButton ultraButton2;
		private UltraExpandableGroupBox ultraExpandableGroupBox5;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel6;
		private UltraCheckEditor ultraCheckEditor2;
		private UltraCheckEditor ultraCheckEditor3;
		private UltraCheckEditor ultraCheckEditor4;
		private UltraCheckEditor ultraCheckEditor5;
		private UltraCheckEditor ultraCheckEditor6;
		private UltraComboEditor ultraComboEditor1;
		private UltraLabel ultraLabel7;
		private NumericEditor numericEditor1;
		private UltraLabel ultraLabel8;
		private UltraLabel ultraLabel9;
		private UltraTrackBar ultraTrackBar1;
		private UltraLabel ultraLabel10;
		private UltraButton ultraButton3;
		private UltraGroupBox ultraGroupBox2;
		private UltraOptionSet ultraOptionSet2;
		private UltraButton ultraButton4;
		private UltraButton ultraButton5;
		private UltraButton ultraButton6;
		private UltraExpandableGroupBox ultraExpandableGroupBox6;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel7;
		private UltraLabel ultraLabel11;
		private UltraLabel ultraLabel12;
		private UltraLabel ultraLabel13;
		private UltraTextEditor ultraTextEditor1;
		private UltraTextEditor ultraTextEditor2;
		private NumericEditor numericEditor2;
		private UltraExpandableGroupBox ultraExpandableGroupBox7;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel8;
		private UltraTextEditor ultraTextEditor3;
		private UltraTextEditor ultraTextEditor4;
		private UltraTextEditor ultraTextEditor5;
		private UltraTextEditor ultraTextEditor6;
		private UltraButton ultraButton7;
		private UltraCheckEditor ultraCheckEditor7;
		private UltraCheckEditor ultraCheckEditor8;
		/// <summary>
		/// Gets its tooltip in the constructor and is enabled by ExchangeModuleData only in
		/// psiTherm mode.
		/// </summary>
		private UltraCheckEditor chkUseBasicOrientation;
		private UltraLabel ultraLabel14;
		private UltraGroupBox ultraGroupBox3;
		private UltraOptionSet ultraOptionSet3;
		private UltraLabel ultraLabel15;
		private NumericEditor numericEditor3;
		private UltraLabel ultraLabel16;
		private UltraButton ultraButton8;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel9;
		private NumericEditor numericEditor4;
		private UltraGroupBox ultraGroupBox4;
		private UltraLabel ultraLabel17;
		private UltraOptionSet ultraOptionSet4;
		private UltraCheckEditor ultraCheckEditor9;
		private UltraButton ultraButton9;
		private UltraButton ultraButton10;
		private UltraLabel ultraLabel18;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel10;
		private UltraCheckEditor ultraCheckEditor10;
		private UltraButton ultraButton11;
		private UltraCheckEditor ultraCheckEditor11;
		private UltraCheckEditor ultraCheckEditor12;
		private UltraLabel ultraLabel19;
		private NumericEditor numericEditor5;
		private UltraLabel ultraLabel20;
		private UltraLabel ultraLabel21;
		private UltraTrackBar ultraTrackBar2;
		private UltraLabel ultraLabel22;
		private UltraComboEditor ultraComboEditor2;
		private UltraCheckEditor ultraCheckEditor13;
		private UltraCheckEditor ultraCheckEditor14;
		private UltraCheckEditor ultraCheckEditor15;
		private UltraCheckEditor ultraCheckEditor16;
		private UltraCheckEditor ultraCheckEditor17;
		private UltraExpandableGroupBox ultraExpandableGroupBox8;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel11;
		private UltraCheckEditor ultraCheckEditor18;
		private NumericEditor numericEditor6;
		private UltraCheckEditor ultraCheckEditor19;
		private UltraLabel ultraLabel23;
		private UltraLabel ultraLabel24;
		private UltraTrackBar ultraTrackBar3;
		private UltraGroupBox ultraGroupBox5;
		private UltraLabel ultraLabel25;
		private UltraButton ultraButton12;
		private UltraExpandableGroupBox ultraExpandableGroupBox9;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel12;
		private UltraGroupBox ultraGroupBox6;
		private UltraCheckEditor ultraCheckEditor20;
		private NumericEditor numericEditor7;
		private UltraLabel ultraLabel26;
		private NumericEditor numericEditor8;
		private UltraLabel ultraLabel27;
		private NumericEditor numericEditor9;
		private UltraLabel ultraLabel28;
		private UltraLabel ultraLabel29;
		private UltraGroupBox ultraGroupBox7;
		private UltraGroupBox ultraGroupBox8;
		private UltraLabel ultraLabel30;
		private UltraLabel ultraLabel31;
		private NumericEditor numericEditor10;
		private UltraLabel ultraLabel32;
		private UltraLabel ultraLabel33;
		private NumericEditor numericEditor11;
		private UltraCheckEditor ultraCheckEditor21;
		private UltraLabel ultraLabel34;
		private NumericEditor numericEditor12;
		private UltraGroupBox ultraGroupBox9;
		private UltraLabel ultraLabel35;
		private NumericEditor numericEditor13;
		private UltraLabel ultraLabel36;
		private System.Windows.Forms.Button button1;
		private UltraLabel ultraLabel37;
		private NumericEditor numericEditor14;
		private UltraButton ultraButton13;
		private System.Windows.Forms.CheckBox checkBox1;
		private UltraLabel ultraLabel38;
		private NumericEditor numericEditor15;
		private UltraCheckEditor ultraCheckEditor22;
		private UltraCheckEditor ultraCheckEditor23;
		private NumericEditor numericEditor16;
		private UltraLabel ultraLabel39;
		private NumericEditor numericEditor17;
		private UltraLabel ultraLabel40;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel13;
		private NumericEditor numericEditor18;
		private UltraLabel ultraLabel41;
		private UltraCheckEditor ultraCheckEditor24;
		private UltraTrackBar ultraTrackBar4;
		private UltraCheckEditor ultraCheckEditor25;
		private NumericEditor numericEditor19;
		private UltraCheckEditor ultraCheckEditor26;
		private UltraLabel ultraLabel42;
		private UltraLabel ultraLabel43;
		private UltraButton ultraButton14;
		private System.Windows.Forms.ToolTip toolTip;
		private UltraCheckEditor ultraCheckEditor27;
		private UltraCheckEditor ultraCheckEditor28;
		private UltraCheckEditor ultraCheckEditor29;
		private UltraButton ultraButton15;
		internal combit.ListLabel23.ListLabel listLabel;
		private UltraExpandableGroupBox ultraExpandableGroupBox10;
		private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel14;
		private System.Windows.Forms.ToolTip toolTip2;
		/// <summary>
		/// Together with rbModuleReference and rbModuleReplacement, this maps onto the module
		/// calculation type in ExchangeModuleData.
		/// </summary>
		private UltraRadioButton rbModuleNone;
		private UltraRadioButtonGroupManager ultraRadioButtonGroupManager1;
		private UltraRadioButton rbModuleReference;
		private UltraRadioButton rbModuleReplacement;
		private NumericEditor edModulePsiRefErs;
		private UltraLabel ultraLabel44;
		private UltraButton btnModuleReplacementAssi;
		private NumericEditor edModuleNum;
		private UltraLabel ultraLabel45;
		private UltraLabel ultraLabel46;
		private UltraLabel ultraLabel47;
		private NumericEditor edModulePsiRefDet;
		private UltraLabel ultraLabel48;
		private UltraTextEditor edModuleName;
		private UltraLabel ultraLabel49;
		private NumericEditor edModuleFRSiCorr;
		private UltraLabel ultraLabel50;
		private UltraLabel ultraLabel51;
		private NumericEditor edModulePsiCorr;
		private UltraLabel ultraLabel52;
		private UltraButton btnReferenceElement;
		private UltraButton btnRealStructure;

		public PsiThermMainCrtl()
		{
			// Must run first so that the editors wired below and the tooltip target exist.
			InitializeComponent();
			// These text and numeric editors all share the single EditorValueChanged handler.
			this.numericEditor2.ValueChanged += this.EditorValueChanged;
			this.ultraTextEditor2.ValueChanged += this.EditorValueChanged;
			this.ultraTextEditor1.ValueChanged += this.EditorValueChanged;
			this.ultraTextEditor3.ValueChanged += this.EditorValueChanged;
			this.ultraTextEditor6.ValueChanged += this.EditorValueChanged;
			this.ultraTextEditor5.ValueChanged += this.EditorValueChanged;
			this.ultraTextEditor4.ValueChanged += this.EditorValueChanged;
			// The tooltip text is read from resources under the key ttUseBasicOrientation.
			this.toolTip.SetToolTip(this.chkUseBasicOrientation, ResourceHelper.GetString("ttUseBasicOrientation"));
		}

		/// <summary>
		/// Because of the as cast, this returns null when _dialogData is null or holds any other
		/// type, so callers must check for null.
		/// </summary>
		public PsiDetailProperties PsiDetailProps
		{
			get { return this._dialogData as PsiDetailProperties; }
		}

		/// <summary>
		/// With saveToProperties false, it copies the properties into the module editors; with
		/// true, it copies the editors back into the properties. The enabling block at the end runs
		/// in both directions and reads the properties after the copy. It returns without touching
		/// any control when there are no properties.
		/// </summary>
		private void ExchangeModuleData(bool saveToProperties)
		{
			PsiDetailProperties props = this.GetPsiDetailProperties();
			if (props == null)
			{
				return;
			}
			if (saveToProperties == false)
			{
				// All three buttons are cleared first, so in a mode other than psiTherm none of
				// them is left checked.
				this.rbModuleNone.Checked = false;
				this.rbModuleReference.Checked = false;
				this.rbModuleReplacement.Checked = false;
				if (props.Modus == ePsiThermModus.psiTherm)
				{
					switch (props.ModuleCalcType)
					{
						case ePsiThermModuleCalcType.replacement:
							this.rbModuleReplacement.Checked = true;
							break;

						case ePsiThermModuleCalcType.reference:
						// There is no separate button for real_geometry, so it shows as reference,
						// and a later save with that button still checked writes reference.
						case ePsiThermModuleCalcType.real_geometry:
							this.rbModuleReference.Checked = true;
							break;

						default:
							this.rbModuleNone.Checked = true;
							break;
					}
				}
				// ModuleNum is an integer and is widened to Double for the numeric editor.
				this.edModuleNum.Value = (Double)props.ModuleNum;
				this.edModuleName.Text = props.ModuleName;
				this.edModulePsiRefErs.Value = props.ModulePsiRefErs;
				this.edModulePsiRefDet.Value = props.ModulePsiRefDet;
				this.edModulePsiCorr.Value = props.ModulePsiCorr;
				this.edModuleFRSiCorr.Value = props.ModuleFRSiCorr;
			}
			else
			{
				// The calculation type is written only in psiTherm mode; in other modes the stored
				// type is kept whatever the buttons show.
				if (props.Modus == ePsiThermModus.psiTherm)
				{
					if (this.rbModuleReplacement.Checked == true)
					{
						props.ModuleCalcType = ePsiThermModuleCalcType.replacement;
					}
					else if (this.rbModuleReference.Checked == true)
					{
						props.ModuleCalcType = ePsiThermModuleCalcType.reference;
					}
					else
					{
						props.ModuleCalcType = ePsiThermModuleCalcType.none;
					}
				}
				// Assuming the editor holds a double, Convert.ToInt32 rounds to the nearest
				// integer with ties to even, so 2.5 becomes 2 and 3.5 becomes 4.
				props.ModuleNum = Convert.ToInt32(this.edModuleNum.Value);
				props.ModuleName = this.edModuleName.Text;
				props.ModulePsiRefErs = this.edModulePsiRefErs.Value;
				props.ModulePsiRefDet = this.edModulePsiRefDet.Value;
				props.ModuleFRSiCorr = this.edModuleFRSiCorr.Value;
			}
			// These editors are used only for a replacement module; for example, with
			// ModuleCalcType none they are all disabled.
			Boolean enabled = props.ModuleCalcType == ePsiThermModuleCalcType.replacement;
			this.edModuleNum.Enabled = enabled;
			this.btnModuleReplacementAssi.Enabled = enabled;
			this.edModuleName.Enabled = enabled;
			this.edModulePsiRefErs.Enabled = enabled;
			this.edModulePsiRefDet.Enabled = enabled;
			this.edModulePsiCorr.Enabled = enabled;
			// FRSi correction, the second option set, basic orientation and ultraButton3 depend on
			// the mode, not on the calculation type.
			enabled = props.Modus == ePsiThermModus.psiTherm;
			this.edModuleFRSiCorr.Enabled = enabled;
			this.ultraOptionSet2.Enabled = enabled;
			this.chkUseBasicOrientation.Enabled = enabled;
			this.ultraButton3.Enabled = enabled;
			// The two file-selection buttons serve both reference and real_geometry, the types
			// that SelectModuleFile sets.
			enabled = props.ModuleCalcType == ePsiThermModuleCalcType.reference || props.ModuleCalcType == ePsiThermModuleCalcType.real_geometry;
			this.btnRealStructure.Enabled = this.btnReferenceElement.Enabled = enabled;
		}

		public IView TheViewRef
		{
			get { return this._view; }
		}

		/// <summary>
		/// Returns true only when at least one replacement entry is available; on false it has
		/// already called UpdateDialogData(false). An empty list is cached like any other, so
		/// LoadReplacements is not called again and every later call also returns false.
		/// </summary>
		private Boolean EnsureModuleReplacements()
		{
			if (this._moduleReplacements == null)
			{
				this._moduleReplacements = ModuleReplacementAssi.LoadReplacements();
			}
			if (this._moduleReplacements.Count < 1)
			{
				var result = this.UpdateDialogData(false);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Opens the replacement assistant on the current properties and applies its result only
		/// after the dialog returns OK and the user confirms. Cancel and refusal each call
		/// UpdateDialogData(false) and raise no event. Unlike the value handlers, this calls
		/// UpdateDialogData(false) before the first event and UpdateDialogData(true) after it.
		/// </summary>
		private void btnModuleReplacementAssi_Click(Object sender, System.EventArgs e)
		{
			try
			{
				if (this.m_bExternUpdating == false)
				{
					PsiDetailProperties props = this.GetPsiDetailProperties();
					if (props == null)
					{
						return;
					}
					if (this.EnsureModuleReplacements() == false)
					{
						return;
					}
					using (ModuleReplacementAssi assistant = new ModuleReplacementAssi())
					{
						// The assistant receives the cached replacement list, which
						// EnsureModuleReplacements has just guaranteed to be non-empty.
						assistant.Initialize(props, this._moduleReplacements);
						if (assistant.ShowDialog() != DialogResult.OK)
						{
							var cancelResult = this.UpdateDialogData(false);
							return;
						}
						if (this.Confirm(ResourceHelper.GetString("DoYouReallyWantToAcceptChanges.CreateNoBackup")) == false)
						{
							var rejectResult = this.UpdateDialogData(false);
							return;
						}
						// The copy happens inside the using block, before the assistant is
						// disposed, so its DetailProperties are still reachable.
						props.CopyValuesFrom(assistant.DetailProperties);
					}
					var loadResult = this.UpdateDialogData(false);
					this.RaiseChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
					var saveResult = this.UpdateDialogData(true);
					this.RaiseChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// SelectModuleFile runs only when Confirm returns true for this resource key.
		/// </summary>
		private void btnReferenceElement_Click(Object sender, System.EventArgs e)
		{
			if (this.Confirm("ttSpecifyReferenceElementGraphically", true))
			{
				this.SelectModuleFile(ePsiThermModuleCalcType.reference);
			}
		}

		private void btnRealStructure_Click(Object sender, System.EventArgs e)
		{
			if (this.Confirm("ttSpecifyModuleAsRealStructure", true))
			{
				this.SelectModuleFile(ePsiThermModuleCalcType.real_geometry);
			}
		}

		/// <summary>
		/// Lets the user pick a module file in the plug-in's IO loaders for the given calculation
		/// type and loads it into the active application view. It returns silently when no folder
		/// path is known, no IO register exists for the plug-in, or no properties are available.
		/// Any exception is discarded.
		/// </summary>
		internal void SelectModuleFile(ePsiThermModuleCalcType ePsiThermCalcType)
		{
			try
			{
				String path = PsiModuleSymbol.GetPath(ePsiThermCalcType);
				if (path == String.Empty)
				{
					return;
				}
				IORegister register = IOManager.IORegistry[PsiTherm.PsiThermPlugInName];
				if (register == null)
				{
					return;
				}
				var props = this.GetPsiDetailProperties();
				if (props == null)
				{
					return;
				}
				// The calculation type is set before the file dialog opens, so it stays changed
				// even when the user cancels the dialog.
				props.ModuleCalcType = ePsiThermCalcType;
				CyOpenFileDialog dialog = new CyOpenFileDialog(PsiTherm.PsiThermPlugInName, register.Loaders);
				// The dialog starts in the folder that PsiModuleSymbol.GetPath returned for this
				// calculation type.
				dialog.InitialFolder = new FileSystemFolder(path);
				if (dialog.ShowDialog(this) == DialogResult.OK)
				{
					// The file is loaded into Application.ActiveView, not into the view held in
					// _view.
					PsiTherm.LoadModuleFile(Brivelin.CyCore.Application.ActiveView, dialog.ChosenFile, ePsiThermCalcType);
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Handles edits to the module editors. For edModuleNum, it looks up the new number in the
		/// replacement list and fills the module name and reference values from the matching entry.
		/// </summary>
		private void ModuleData_ValueChanged(Object sender, System.EventArgs e)
		{
			try
			{
				// Handlers do nothing while m_bExternUpdating is set, so that editor values set during a
				// load do not start another confirm and recalculate cycle.
				if (this.m_bExternUpdating == false)
				{
					PsiDetailProperties props = this.GetPsiDetailProperties();
					if (props == null)
					{
						return;
					}
					// Confirmation comes before any change; on refusal, UpdateDialogData(false) is
					// called and no event is raised.
					if (this.Confirm(ResourceHelper.GetString("DoYouReallyWantToAcceptChanges.CreateNoBackup")) == false)
					{
						var rejectResult = this.UpdateDialogData(false);
						return;
					}
					if (sender == this.edModuleNum)
					{
						// If no replacement entries exist, the handler stops here even though the
						// user has already confirmed, and no event is raised.
						if (this.EnsureModuleReplacements() == false)
						{
							return;
						}
						// The editors are saved into the properties first, so that ModuleNum holds
						// the newly typed number before the search.
						this.ExchangeModuleData(true);
						Int32 i = -1;
						// The loop does not stop at a match, so the last matching entry wins; with
						// BB2Nr 5 at indexes 1 and 3, i ends at 3.
						for (int index = 0; index < this._moduleReplacements.Count; index++)
						{
							if (this._moduleReplacements[index].BB2Nr == props.ModuleNum)
							{
								i = index;
							}
						}
						if (i >= 0)
						{
							// A matched entry supplies only the name and the two reference values;
							// the FRSi and psi corrections keep their current values.
							ModuleReplacementAssi.ReplacementEntry entry = this._moduleReplacements[i];
							props.ModuleName = entry.Name;
							props.ModulePsiRefDet = entry.PsiRefDet;
							props.ModulePsiRefErs = entry.PsiRefErs;
							var foundResult = this.UpdateDialogData(false);
						}
						else
						{
							// With no match, the name becomes a resource string and the reference
							// values and FRSi correction are reset to 0.0.
							props.ModuleName = Strings.strFEMCalc82;
							props.ModulePsiRefDet = 0.0;
							props.ModulePsiRefErs = 0.0;
							props.ModuleFRSiCorr = 0.0;
							var notFoundResult = this.UpdateDialogData(false);
						}
					}
					this.RaiseChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
					// Here UpdateDialogData(true) is followed by UpdateDialogData(false), between
					// the two events.
					var saveResult = this.UpdateDialogData(true);
					var loadResult = this.UpdateDialogData(false);
					this.RaiseChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Handles calculation-related edits with the shared confirm, event and
		/// UpdateDialogData(true) sequence, without the module lookup.
		/// </summary>
		private void CalcData_ValueChanged(Object sender, System.EventArgs e)
		{
			try
			{
				if (this.m_bExternUpdating == false)
				{
					if (this.Confirm(ResourceHelper.GetString("DoYouReallyWantToAcceptChanges.CreateNoBackup")) == false)
					{
						var rejectResult = this.UpdateDialogData(false);
						return;
					}
					this.RaiseChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
					var saveResult = this.UpdateDialogData(true);
					this.RaiseChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// When no one has subscribed, the copied handler is null and nothing is raised.
		/// </summary>
		private void RaiseChangeDrawingProperties(PsiEventArgs args)
		{
			// Copy to a temporary variable to be thread-safe.
			var handler = this.OnChangeDrawingProperties;
			if (handler != null)
			{
				handler(args);
			}
		}

		/// <summary>
		/// Called twice per accepted edit; when no one has subscribed, nothing is raised.
		/// </summary>
		private void RaiseChangeCalculateProperties(PsiEventArgs args)
		{
			// Copy to a temporary variable to be thread-safe.
			var handler = this.OnChangeCalculateProperties;
			if (handler != null)
			{
				handler(args);
			}
		}
	}
}
