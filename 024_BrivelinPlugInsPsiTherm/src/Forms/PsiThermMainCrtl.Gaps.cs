/*
 * Builds the main control's editors in code. InitializeComponent creates each group box through
 * Make, Options and Group, hooks each editor's change event to its handler, and stacks the boxes
 * in a scrolling panel. Group sets each box's height from its contents, and the stacking loop then
 * reads that height, so a box must be filled before it is placed. The remaining helpers route
 * clicks to the calculation or drawing event, ask yes/no questions, compare edited numbers with
 * stored ones using a tolerance, and copy written values into another detail's properties.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyGUI.Controls;
using Brivelin.PlugIns.PsiTherm.Elements;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>
	/// What the main control's files (.cs: the module page; .DataExchange: data exchange and drawing and
	/// calculation handlers; .EventHandlers: fRsi, isotherm and printout handlers) use and no file holds: the
	/// named controls of .DataExchange/.EventHandlers and their layout (the only InitializeComponent, .OtherVersionDesigner, is of another
	/// version), the raise helpers and the confirmations. Texts of controls are their names.
	/// </summary>
	public partial class PsiThermMainCrtl
	{
		private UltraGroupBox mGeneGroupBox, groupBox2, mFRSIGroupBox, mBoundaryGroupBox, mModuleGroupBox, mPrintoutGroupBox;
		private UltraTextEditor mTextGenePosNum, mTextGeneText, mTextRemark1, mTextRemark2, mTextRemark3, mTextRemark4;
		private NumericEditor mTextGeneLength;
		private UltraOptionSet mDlgCalcTypePsiF, mDlgCalcTypePsiDelta, mDrawElementsScale;
		private UltraCheckEditor mCalculationIsotherm, mCalcUnsteady;
		private NumericEditor mDlgCalcTypePsiDeltaTemValue, mCalcMaxFiniteElementSize;
		private UltraButton mBtnClimaticConditions, mBtnCalcEx, mBtnBoundaryDrawProps, mBtnDrawPropsEx, mDebugMeshAndTemperature;
		private UltraLabel mDlgCalcTypeIsoLegend, mCalcExLabel, mBoundaryDrawPropsLabel, mMaterialFilename, mFRSIvalue, mFRSIMinLabel, mCalcFRsiMinLabel;
		private UltraCheckEditor mCalcFRsiAutoTsi, mCalcFRsiAutoTiTe;
		/// <summary>
		/// Six of these editors (the position, temperature and minimum fields) feed OnNERsiDxTools;
		/// mTextFRsiValue and mFRsiTsiSoll are created read-only.
		/// </summary>
		private NumericEditor mCalcFRsiPosX, mCalcFRsiPosY, mCalcFRsiTsi, mCalcFRsiTi, mCalcFRsiTe, mTextFRsiValue, mFRsiMin, mFRsiTsiSoll, mLabeledFRsiArrowDistance;
		private UltraComboEditor mDrawingElements;
		private UltraCheckEditor mDrawMacroElement, mDrawBoundary, mDrawHeatSourceElements, mDrawUValueSectionElements, mDrawFEMElements, mDrawFillColor,
			mDrawIsothermen, mDrawLabels, mDrawPrintHeader, mDrawColorBar, mDrawMaterialLegend, mDrawBoundaryLegend, mDrawHeatFlow, mDrawHeatFlowIsotherms, mDrawHeatFlowArrows;
		private UltraTrackBar mDrawFillTransparent, mDrawHeatFlowTransparent;
		/// <summary>
		/// Each handler of these four editors compares the editor with the stored property before
		/// the dialog is written back.
		/// </summary>
		private NumericEditor mDrawIsoStepDistance, mDrawHeatFlowIsotherms_DistanceIT, mDrawHeatFlowArrows_MaxLength, mDrawHeatFlowArrows_GridDist;
		private Panel talmelinControl1;

		/// <summary>The detail mode the shown buttons were set for (-1: none yet).</summary>
		private int m_iModus = -1;
		/// <summary>The length field had the focus (OnEnterGeoLength), so leaving it may warn.</summary>
		private bool m_bGeoLengthEntered;

		/// <summary>
		/// Boxes are stacked 4 pixels apart at a running y, so box heights of 100 and 60 put the
		/// second box at 104 and the third at 168.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.toolTip = new ToolTip(this.components);
			this.ultraRadioButtonGroupManager1 = new UltraRadioButtonGroupManager(this.components);
			this.listLabel = new combit.ListLabel23.ListLabel();
			this.SuspendLayout();
			this.ultraPanel1 = new UltraPanel { Dock = DockStyle.Fill, AutoScroll = true };

			this.mGeneGroupBox = Group("mGeneGroupBox",
				this.ultraTextEditor1 = this.mTextGenePosNum = Make(new UltraTextEditor(), "mTextGenePosNum"),
				this.ultraTextEditor2 = this.mTextGeneText = Make(new UltraTextEditor(), "mTextGeneText"),
				this.numericEditor2 = this.mTextGeneLength = Make(new NumericEditor { ValueType = NumericValueType.Length }, "mTextGeneLength"),
				this.ultraTextEditor3 = this.mTextRemark1 = Make(new UltraTextEditor(), "mTextRemark1"),
				this.ultraTextEditor4 = this.mTextRemark2 = Make(new UltraTextEditor(), "mTextRemark2"),
				this.ultraTextEditor5 = this.mTextRemark3 = Make(new UltraTextEditor(), "mTextRemark3"),
				this.ultraTextEditor6 = this.mTextRemark4 = Make(new UltraTextEditor(), "mTextRemark4"));
			this.mTextGeneLength.Enter += this.OnEnterGeoLength;
			this.mTextGeneLength.Leave += this.OnLeaveGeoLength;
			this.mTextGeneLength.Validated += this.OnLeaveEdit;

			this.groupBox2 = Group("groupBox2",
				this.mDlgCalcTypePsiF = Options("mDlgCalcTypePsiF", typeof(ePsiThermTypeOfCalculation), 3),
				this.mCalculationIsotherm = Make(new UltraCheckEditor(), "mCalculationIsotherm"),
				this.mDlgCalcTypeIsoLegend = Make(new UltraLabel(), "mDlgCalcTypeIsoLegend"),
				this.mDlgCalcTypePsiDelta = Options("mDlgCalcTypePsiDelta", typeof(ePsiThermTypeOfDeltaTemperature), 3),
				this.mDlgCalcTypePsiDeltaTemValue = Make(new NumericEditor(), "mDlgCalcTypePsiDeltaTemValue"),
				this.mBtnClimaticConditions = Make(new UltraButton(), "mBtnClimaticConditions"),
				this.mCalcUnsteady = Make(new UltraCheckEditor(), "mCalcUnsteady"),
				this.mCalcMaxFiniteElementSize = Make(new NumericEditor { ValueType = NumericValueType.Length }, "mCalcMaxFiniteElementSize"),
				this.mCalcExLabel = Make(new UltraLabel(), "mCalcExLabel"),
				this.mBtnCalcEx = Make(new UltraButton(), "mBtnCalcEx"),
				this.mMaterialFilename = Make(new UltraLabel(), "mMaterialFilename"),
				this.mDebugMeshAndTemperature = Make(new UltraButton(), "mDebugMeshAndTemperature"));
			this.mDlgCalcTypePsiF.ValueChanged += this.mDlgCalcTypePsiF_CheckChanged;
			this.mCalculationIsotherm.CheckedChanged += this.mCalcIsotherms_CheckedChanged;
			this.mDlgCalcTypePsiDelta.ValueChanged += this.mCalcTemperatureInside_ValueChanged;
			this.mDlgCalcTypePsiDeltaTemValue.ValueChanged += this.mCalcTemperatureInside_ValueChanged;
			this.mBtnClimaticConditions.Click += this.mBtnClimaticConditions_Click;
			this.mCalcUnsteady.CheckedChanged += this.mCalcUnsteady_CheckedChanged;
			this.mCalcMaxFiniteElementSize.ValueChanged += this.mCalcMaxFiniteElementSize_ValueChanged;
			this.mBtnCalcEx.Click += this.mDrawPropsExLetting_Click;
			this.mDebugMeshAndTemperature.Click += this.OnDebugMeshAndTemperature;

			this.mFRSIGroupBox = Group("mFRSIGroupBox",
				this.mCalcFRsiAutoTsi = Make(new UltraCheckEditor(), "mCalcFRsiAutoTsi"),
				this.mCalcFRsiPosX = Make(new NumericEditor { ValueType = NumericValueType.Length }, "mCalcFRsiPosX"),
				this.mCalcFRsiPosY = Make(new NumericEditor { ValueType = NumericValueType.Length }, "mCalcFRsiPosY"),
				this.mCalcFRsiTsi = Make(new NumericEditor(), "mCalcFRsiTsi"),
				this.mCalcFRsiAutoTiTe = Make(new UltraCheckEditor(), "mCalcFRsiAutoTiTe"),
				this.mCalcFRsiTi = Make(new NumericEditor(), "mCalcFRsiTi"),
				this.mCalcFRsiTe = Make(new NumericEditor(), "mCalcFRsiTe"),
				this.mFRSIvalue = Make(new UltraLabel(), "mFRSIvalue"),
				this.mTextFRsiValue = Make(new NumericEditor { Editable = false }, "mTextFRsiValue"),
				this.mFRSIMinLabel = Make(new UltraLabel(), "mFRSIMinLabel"),
				this.mFRsiMin = Make(new NumericEditor(), "mFRsiMin"),
				this.mFRsiTsiSoll = Make(new NumericEditor { Editable = false }, "mFRsiTsiSoll"),
				this.mCalcFRsiMinLabel = Make(new UltraLabel(), "mCalcFRsiMinLabel"),
				this.mLabeledFRsiArrowDistance = Make(new NumericEditor(), "mLabeledFRsiArrowDistance"));
			foreach (NumericEditor editor in new NumericEditor[] { this.mCalcFRsiPosX, this.mCalcFRsiPosY, this.mCalcFRsiTsi, this.mCalcFRsiTi, this.mCalcFRsiTe, this.mFRsiMin })
			{
				editor.ValueChanged += this.OnNERsiDxTools;
			}
			this.mCalcFRsiAutoTsi.CheckedChanged += this.OnCBRsiCalcMethod;
			this.mCalcFRsiAutoTiTe.CheckedChanged += this.OnCBRsiCalcMethod;

			this.mDrawingElements = Make(new UltraComboEditor { DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList }, "mDrawingElements");
			for (int mode = 0; mode < 4; mode++)
			{
				this.mDrawingElements.Items.Add(new ValueListItem(mode, mode.ToString()));
			}
			this.mBoundaryGroupBox = Group("mBoundaryGroupBox",
				this.mDrawingElements,
				this.mDrawMacroElement = Make(new UltraCheckEditor(), "mDrawMacroElement"),
				this.mDrawBoundary = Make(new UltraCheckEditor(), "mDrawBoundary"),
				this.mDrawHeatSourceElements = Make(new UltraCheckEditor(), "mDrawHeatSourceElements"),
				this.mDrawUValueSectionElements = Make(new UltraCheckEditor(), "mDrawUValueSectionElements"),
				this.mDrawFEMElements = Make(new UltraCheckEditor(), "mDrawFEMElements"),
				this.mDrawFillColor = Make(new UltraCheckEditor(), "mDrawFillColor"),
				this.mDrawFillTransparent = Make(new UltraTrackBar { Maximum = 100, TickFrequency = 10 }, "mDrawFillTransparent"),
				this.mDrawIsothermen = Make(new UltraCheckEditor(), "mDrawIsothermen"),
				this.mDrawIsoStepDistance = Make(new NumericEditor(), "mDrawIsoStepDistance"),
				this.mDrawElementsScale = Options("mDrawElementsScale", typeof(eDrawElementScale), 3),
				this.mDrawLabels = Make(new UltraCheckEditor(), "mDrawLabels"),
				this.mDrawPrintHeader = Make(new UltraCheckEditor(), "mDrawPrintHeader"),
				this.mDrawColorBar = Make(new UltraCheckEditor(), "mDrawColorBar"),
				this.mDrawMaterialLegend = Make(new UltraCheckEditor(), "mDrawMaterialLegend"),
				this.mDrawBoundaryLegend = Make(new UltraCheckEditor(), "mDrawBoundaryLegend"),
				this.mDrawHeatFlow = Make(new UltraCheckEditor(), "mDrawHeatFlow"),
				this.mDrawHeatFlowTransparent = Make(new UltraTrackBar { Maximum = 100, TickFrequency = 10 }, "mDrawHeatFlowTransparent"),
				this.mDrawHeatFlowIsotherms = Make(new UltraCheckEditor(), "mDrawHeatFlowIsotherms"),
				this.mDrawHeatFlowIsotherms_DistanceIT = Make(new NumericEditor(), "mDrawHeatFlowIsotherms_DistanceIT"),
				this.mDrawHeatFlowArrows = Make(new UltraCheckEditor(), "mDrawHeatFlowArrows"),
				this.mDrawHeatFlowArrows_MaxLength = Make(new NumericEditor(), "mDrawHeatFlowArrows_MaxLength"),
				this.mDrawHeatFlowArrows_GridDist = Make(new NumericEditor(), "mDrawHeatFlowArrows_GridDist"),
				this.mBtnDrawPropsEx = Make(new UltraButton(), "mBtnDrawPropsEx"),
				this.mBoundaryDrawPropsLabel = Make(new UltraLabel(), "mBoundaryDrawPropsLabel"),
				this.mBtnBoundaryDrawProps = Make(new UltraButton(), "mBtnBoundaryDrawProps"));
			this.mDrawingElements.SelectionChanged += this.mDialogViewControl_Click;
			foreach (UltraCheckEditor check in new UltraCheckEditor[] { this.mDrawMacroElement, this.mDrawBoundary, this.mDrawHeatSourceElements, this.mDrawUValueSectionElements,
				this.mDrawFEMElements, this.mDrawIsothermen, this.mDrawLabels, this.mDrawPrintHeader, this.mDrawColorBar, this.mDrawMaterialLegend, this.mDrawBoundaryLegend,
				this.mDrawHeatFlowIsotherms, this.mDrawHeatFlowArrows })
			{
				check.CheckedChanged += this.mDialogViewControl_Click;
			}
			this.mDrawFillColor.CheckedChanged += this.mDrawFillColor_CheckedChanged;
			this.mDrawHeatFlow.CheckedChanged += this.mFRSIOptimize_CheckedChanged;
			this.mDrawElementsScale.ValueChanged += this.mDialogViewControl_Click;
			this.mDrawFillTransparent.MouseUp += this.mDialogViewControl_Click;
			this.mDrawHeatFlowTransparent.MouseUp += this.mDialogViewControl_Click;
			this.mDrawIsoStepDistance.ValueChanged += this.OnDrawIsoThermDistance;
			this.mDrawHeatFlowIsotherms_DistanceIT.ValueChanged += this.OnDrawIsoThermNumber;
			this.mDrawHeatFlowArrows_MaxLength.ValueChanged += this.OnDrawIsoThermHeatArrows;
			this.mDrawHeatFlowArrows_GridDist.ValueChanged += this.OnDrawIsoThermHeatArrows;
			this.mBtnDrawPropsEx.Click += this.mDrawPropsEx_Click;
			this.mBtnBoundaryDrawProps.Click += this.mBoundaryDrawingProps_Click;

			this.mModuleGroupBox = Group("mModuleGroupBox",
				this.rbModuleNone = Make(new UltraRadioButton { GroupManager = this.ultraRadioButtonGroupManager1 }, "rbModuleNone"),
				this.rbModuleReference = Make(new UltraRadioButton { GroupManager = this.ultraRadioButtonGroupManager1 }, "rbModuleReference"),
				this.rbModuleReplacement = Make(new UltraRadioButton { GroupManager = this.ultraRadioButtonGroupManager1 }, "rbModuleReplacement"),
				this.edModuleNum = Make(new NumericEditor { DecimalPlaces = 0 }, "edModuleNum"),
				this.btnModuleReplacementAssi = Make(new UltraButton(), "btnModuleReplacementAssi"),
				this.edModuleName = Make(new UltraTextEditor(), "edModuleName"),
				this.edModulePsiRefErs = Make(new NumericEditor(), "edModulePsiRefErs"),
				this.edModulePsiRefDet = Make(new NumericEditor(), "edModulePsiRefDet"),
				this.edModulePsiCorr = Make(new NumericEditor(), "edModulePsiCorr"),
				this.edModuleFRSiCorr = Make(new NumericEditor(), "edModuleFRSiCorr"),
				this.btnReferenceElement = Make(new UltraButton(), "btnReferenceElement"),
				this.btnRealStructure = Make(new UltraButton(), "btnRealStructure"),
				this.chkUseBasicOrientation = Make(new UltraCheckEditor(), "chkUseBasicOrientation"),
				this.ultraOptionSet2 = Make(new UltraOptionSet(), "ultraOptionSet2"),
				this.ultraButton3 = Make(new UltraButton(), "ultraButton3"));
			foreach (UltraRadioButton radio in new UltraRadioButton[] { this.rbModuleNone, this.rbModuleReference, this.rbModuleReplacement })
			{
				radio.Click += this.ModuleData_ValueChanged;
			}
			foreach (NumericEditor editor in new NumericEditor[] { this.edModuleNum, this.edModulePsiRefErs, this.edModulePsiRefDet, this.edModulePsiCorr, this.edModuleFRSiCorr })
			{
				editor.ValueChanged += this.ModuleData_ValueChanged;
			}
			this.edModuleName.Leave += this.ModuleData_ValueChanged;
			this.btnModuleReplacementAssi.Click += this.btnModuleReplacementAssi_Click;
			this.btnReferenceElement.Click += this.btnReferenceElement_Click;
			this.btnRealStructure.Click += this.btnRealStructure_Click;
			this.chkUseBasicOrientation.CheckedChanged += this.CalcData_ValueChanged;

			this.mPrintoutGroupBox = Group("mPrintoutGroupBox",
				Button("OnBtnPrintoutProtocol", this.OnBtnPrintoutProtocol),
				Button("OnBtnPrintoutTemperatureCurves", this.OnBtnPrintoutTemperatureCurves),
				Button("OnBtnPrintoutReport", this.OnBtnPrintoutReport),
				Button("OnBtnPrintoutProject", this.OnBtnPrintoutProject),
				Button("OnBtnPrintoutImages", this.OnBtnPrintoutImages),
				Button("OnBtnPrintoutErstellpruefung", this.OnBtnPrintoutErstellpruefung),
				Button("OnButtonPictureSetting", this.OnButtonPictureSetting),
				Button("ShowProtocol", this.ShowProtocol),
				Button("OnBtnShowMesh", this.OnBtnShowMesh),
				Button("OnBtnCreateFEMFile", this.OnBtnCreateFEMFile),
				Button("OnBtnUpdateData", this.OnBtnUpdateData));

			this.talmelinControl1 = new Panel { Name = "talmelinControl1", Visible = false };
			Control[] groups = { this.mGeneGroupBox, this.groupBox2, this.mFRSIGroupBox, this.mBoundaryGroupBox, this.mModuleGroupBox, this.mPrintoutGroupBox, this.talmelinControl1 };
			int y = 0;
			foreach (Control group in groups)
			{
				group.Location = new Point(0, y);
				group.Width = 280;
				group.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
				y += group.Height + 4;
				this.ultraPanel1.ClientArea.Controls.Add(group);
			}
			this.Controls.Add(this.ultraPanel1);
			this.Name = "PsiThermMainCrtl";
			this.Size = new Size(296, 600);
			this.ResumeLayout(false);
		}

		private static T Make<T>(T control, string name) where T : Control
		{
			control.Name = name;
			// Controls derived from TextBoxBase, and UltraComboEditor, keep their text, because
			// for them the text is the content; every other control shows its name as its caption.
			if (!(control is TextBoxBase || control is UltraComboEditor))
			{
				control.Text = name;
			}
			return control;
		}

		private static UltraButton Button(string name, EventHandler click)
		{
			UltraButton button = Make(new UltraButton(), name);
			button.Click += click;
			return button;
		}

		/// <summary>An option set of the first values of an enum (count 0: all), each shown by its name.</summary>
		private static UltraOptionSet Options(string name, Type enumType, int count)
		{
			UltraOptionSet options = Make(new UltraOptionSet(), name);
			Array values = Enum.GetValues(enumType);
			// The loop stops at the end of the enum or at count, whichever comes first, and each
			// item's data value is its index; count 3 over a five-member enum adds 0, 1 and 2.
			for (int i = 0; i < values.Length && (count == 0 || i < count); i++)
			{
				options.Items.Add(i, values.GetValue(i).ToString());
			}
			// The set gets 20 pixels per item plus 4, so three items give a height of 64.
			options.Height = 20 * options.Items.Count + 4;
			options.EndInit();
			return options;
		}

		/// <summary>A group box with the controls one below the other.</summary>
		private static UltraGroupBox Group(string name, params Control[] controls)
		{
			UltraGroupBox group = Make(new UltraGroupBox(), name);
			// Controls start 18 pixels down, below the caption, with 2 pixels between them;
			// labels, buttons and TextBoxBase controls are set to 22 pixels high, while others
			// keep their own height.
			int y = 18;
			foreach (Control control in controls)
			{
				control.Location = new Point(6, y);
				control.Width = 268;
				control.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
				if (control is UltraLabel || control is ButtonBase || control is TextBoxBase)
				{
					control.Height = 22;
				}
				y += control.Height + 2;
				group.Controls.Add(control);
			}
			// Two 22-pixel controls give y = 18 + 24 + 24 = 66, so the box height is 72.
			group.Height = y + 6;
			return group;
		}

		/// <summary>The colour plots are of the full calculation edition (see IsValueCalculation).</summary>
		internal bool isNoColoring(bool showUnavailableMsg)
		{
			// A return of true means colouring is blocked, not allowed.
			return this.IsValueCalculation(showUnavailableMsg);
		}

		/// <summary>The legends belong to the colour plots (isNoColoring).</summary>
		internal bool isNoLegend(bool showUnavailableMsg)
		{
			return this.IsValueCalculation(showUnavailableMsg);
		}

		/// <summary>
		/// OnClicked and OnSubClicked raise the same calculation event; only the description in the
		/// arguments tells listeners apart.
		/// </summary>
		private void OnClicked(PsiEventArgs args)
		{
			this.RaiseChangeCalculateProperties(args);
		}

		private void OnSubClicked(PsiEventArgs args)
		{
			this.RaiseChangeCalculateProperties(args);
		}

		private void OnClickedChange(PsiEventArgs args)
		{
			this.RaiseChangeDrawingProperties(args);
		}

		/// <summary>The text and length editors: the detail's texts are stored and the view redrawn.</summary>
		private void EditorValueChanged(object sender, EventArgs e)
		{
			this.mDialogViewControl_Click(sender, e);
		}

		/// <summary>Asks a yes/no question; true for yes.</summary>
		private bool Confirm(string question)
		{
			// The box is modal to this control and uses its Text as the caption; any answer other
			// than Yes yields false.
			return MessageBox.Show(this, question, this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
		}

		/// <summary>Asks the question the resource key names.</summary>
		private bool Confirm(string key, bool fromResources)
		{
			// When fromResources is false, the key itself is shown as the question.
			return this.Confirm(fromResources ? ResourceHelper.GetString(key) : key);
		}

		private bool OnShowMsg(string question)
		{
			return this.Confirm(question);
		}

		/// <summary>The editor's value when it differs from value (then needToRecalc is set), else value.</summary>
		private double UpdateString(double value, NumericEditor editor, ref bool needToRecalc)
		{
			// With the 1e-05 tolerance, a stored 20 and an editor value of 20.000001 count as
			// equal. needToRecalc is only ever set and never cleared, so it collects changes
			// across several calls.
			if (Math.Abs(editor.Value - value) > 1e-05)
			{
				needToRecalc = true;
				return editor.Value;
			}
			return value;
		}

		/// <summary>The demo edition changes no drawing settings.</summary>
		private bool IsApplicationReadOnly()
		{
			return Brivelin.CyCore.Application.Version.IsDemo;
		}

		/// <summary>
		/// The settings of another dialog variant (ITU) that no file of this version opens: this
		/// control is never that variant.
		/// </summary>
		private bool _isITUDlg(bool showMessage)
		{
			return false;
		}

		/// <summary>Values written to a detail also become the defaults a new detail starts with.</summary>
		private void RememberInputData(bool output)
		{
			PsiDetailProperties props = this._dialogData as PsiDetailProperties;
			// Copying happens only when output is true and the dialog data is a
			// PsiDetailProperties.
			if (!output || props == null)
			{
				return;
			}
			// Only the first other PsiDetailProperties in the list receives the values. The
			// detail's own instance is skipped, so it is never copied into itself.
			foreach (BaseProperties baseProps in Brivelin.CyCore.Application.BaseProps.FindBasePropertiesList(typeof(PsiDetailElement), 0))
			{
				if (baseProps is PsiDetailProperties && baseProps != props)
				{
					((PsiDetailProperties)baseProps).CopyValuesFrom(props);
					return;
				}
			}
		}
	}
}
