/*
 * Moves the plug-in's settings between this control's form fields and a PsiDetailProperties
 * object, in both directions. UpdateDialogData is the central entry point. It gets the properties,
 * shows or hides buttons for the current mode, and raises the m_bExternUpdating guard so that
 * change handlers ignore the control events raised while values are loaded. It then runs the text,
 * calculation, drawing, FRsi, other and module transfers in that order. A false argument fills the
 * controls from the properties and true writes the controls back. Most event handlers raise
 * eClick, call UpdateDialogData(true), then raise eClicked or eClickedAndClearMesh. The properties
 * are the object stored in _dialogData when one is set, otherwise a clone of the application's
 * first PsiDetailProperties.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Resources;

using Brivelin.CyCore;

using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.CyCore.Collections;
using DraraLio.FemMath;
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm.Forms;
using Application = Brivelin.CyCore.Application;


namespace Brivelin.PlugIns.PsiTherm.Forms
{
	public partial class PsiThermMainCrtl : System.Windows.Forms.UserControl
	{
        #region Override

        #region DataExchange

        /// <summary>
        /// Copies every drawing option between the controls and the properties: false loads the
        /// controls, true writes them back. Returns without touching anything when
        /// GetPsiDetailProperties finds no properties.
        /// </summary>
        private void transferDataDrawing(bool output)
        {
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;

            if (!output)
            {
                mDrawMacroElement.Checked = psiDetailProps.DrawMacroElements;
                // The combo index is read through GetDrawingElementsModus and written back through
                // SetDrawingElementsModus, so the mapping between index and mode lives in the
                // properties class, not here.
                mDrawingElements.SelectedIndex = psiDetailProps.GetDrawingElementsModus();

                mDrawBoundary.Checked = psiDetailProps.DrawBoundary;
                mDrawHeatSourceElements.Checked = psiDetailProps.DrawHeatSourceElements;
                mDrawUValueSectionElements.Checked = psiDetailProps.DrawUValueSectionElements;
                mDrawFEMElements.Checked = psiDetailProps.DrawFEMElements;

                mDrawFillColor.Checked = psiDetailProps.DrawFillColor;
                // The factor is stored as a fraction and shown as a whole percentage. For example,
                // 0.35 shows as 35, and the int cast truncates, so 0.359 also shows as 35. The
                // output branch divides by 100.0, so 35 becomes 0.35 again.
                mDrawFillTransparent.Value = (int)(psiDetailProps.DrawFillTransparentFactor * 100.0);

                mDrawIsothermen.Checked = psiDetailProps.DrawIsotherms;
                mDrawIsoStepDistance.Value = psiDetailProps.DrawIsoStepDistance;

                // The enum is cast straight to a radio index, so the order of the scale radio
                // items must match the numeric values of eDrawElementScale.
                mDrawElementsScale.CheckedIndex = (int)psiDetailProps.DrawElementScale;

                mDrawLabels.Checked = psiDetailProps.DrawLabels;
                mDrawPrintHeader.Checked = psiDetailProps.DrawPrintBox;
                mDrawColorBar.Checked = psiDetailProps.DrawColorBar;
                mDrawMaterialLegend.Checked = psiDetailProps.DrawMateriallegend;
                mDrawBoundaryLegend.Checked = psiDetailProps.DrawBoundaryLegend;

                // When _isITUDlg(false) is true, the three heat-flow switches are forced off in
                // the properties as well as in the checkboxes, so merely loading the form changes
                // the stored data. Transparency and step count are still loaded from the
                // properties.
                if (_isITUDlg(false))
                {
                    mDrawHeatFlow.Checked = psiDetailProps.DrawHeatFlow = false;
                    mDrawHeatFlowTransparent.Value = (int)(psiDetailProps.DrawHeatFlowTransparentFactor * 100.0);

                    mDrawHeatFlowIsotherms.Checked = psiDetailProps.DrawHeatFlowIsotherms = false;
                    // DrawHeatFlowIsoStepCount is an int shown in a double editor. The output
                    // branch casts it back with (int), which truncates: an entry of 4.7 is stored
                    // as 4.
                    mDrawHeatFlowIsotherms_DistanceIT.Value = (double)psiDetailProps.DrawHeatFlowIsoStepCount;

                    mDrawHeatFlowArrows.Checked = psiDetailProps.DrawHeatFlowArrows = false;
                }
                else
                {
                    mDrawHeatFlow.Checked = psiDetailProps.DrawHeatFlow;
                    mDrawHeatFlowTransparent.Value = (int)(psiDetailProps.DrawHeatFlowTransparentFactor * 100.0);

                    mDrawHeatFlowIsotherms.Checked = psiDetailProps.DrawHeatFlowIsotherms;
                    mDrawHeatFlowIsotherms_DistanceIT.Value = (double)psiDetailProps.DrawHeatFlowIsoStepCount;

                    mDrawHeatFlowArrows.Checked = psiDetailProps.DrawHeatFlowArrows;
                }

                // Arrow length and grid distance are loaded the same way whichever branch ran
                // above.
                mDrawHeatFlowArrows_MaxLength.Value = psiDetailProps.DrawHeatFlowArrowMaxLen;
                mDrawHeatFlowArrows_GridDist.Value = psiDetailProps.DrawHeatFlowArrowGridDist;
            }
            else
            {
                // Output branch: every drawing control is copied back unconditionally, with no
                // comparison against the stored values.
                psiDetailProps.DrawMacroElements = mDrawMacroElement.Checked;
                psiDetailProps.SetDrawingElementsModus(mDrawingElements.SelectedIndex);

                psiDetailProps.DrawBoundary = mDrawBoundary.Checked;
                psiDetailProps.DrawHeatSourceElements = mDrawHeatSourceElements.Checked;
                psiDetailProps.DrawUValueSectionElements = mDrawUValueSectionElements.Checked;
                psiDetailProps.DrawFEMElements = mDrawFEMElements.Checked;

                psiDetailProps.DrawFillColor = mDrawFillColor.Checked;
                psiDetailProps.DrawFillTransparentFactor = mDrawFillTransparent.Value / 100.0;

                psiDetailProps.DrawIsotherms = mDrawIsothermen.Checked;
                psiDetailProps.DrawIsoStepDistance = (double)mDrawIsoStepDistance.Value;

                // The assignment sits in a try with an empty catch. If the conversion or the
                // property setter throws, the exception is dropped and the previous scale stays in
                // the properties.
                try
                {
                    psiDetailProps.DrawElementScale = (eDrawElementScale)mDrawElementsScale.CheckedIndex;
                }
                catch { }

                psiDetailProps.DrawLabels = mDrawLabels.Checked;
                psiDetailProps.DrawPrintBox = mDrawPrintHeader.Checked;
                psiDetailProps.DrawColorBar = mDrawColorBar.Checked;
                psiDetailProps.DrawMateriallegend = mDrawMaterialLegend.Checked;
                psiDetailProps.DrawBoundaryLegend = mDrawBoundaryLegend.Checked;


                // The heat-flow values are taken from the checkboxes here without an _isITUDlg
                // test; only the load branch forces them off.
                psiDetailProps.DrawHeatFlow = mDrawHeatFlow.Checked;
                psiDetailProps.DrawHeatFlowTransparentFactor = mDrawHeatFlowTransparent.Value / 100.0;

                psiDetailProps.DrawHeatFlowIsotherms = mDrawHeatFlowIsotherms.Checked;
                psiDetailProps.DrawHeatFlowIsoStepCount = (int)mDrawHeatFlowIsotherms_DistanceIT.Value;

                psiDetailProps.DrawHeatFlowArrows = mDrawHeatFlowArrows.Checked;
                psiDetailProps.DrawHeatFlowArrowMaxLen = (int)mDrawHeatFlowArrows_MaxLength.Value;
                psiDetailProps.DrawHeatFlowArrowGridDist = (int)mDrawHeatFlowArrows_GridDist.Value;


            }
        }


        /// <summary>
        /// Copies the calculation settings between controls and properties, using the same
        /// direction flag. The output branch also enables or disables dependent controls according
        /// to the chosen radio buttons. The final step, which runs in both directions, decides
        /// whether the iso legend is enabled.
        /// </summary>
        private void transferDataCalculation(bool output)
        {
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;

            if (!output)
            {
                mCalculationIsotherm.Checked = psiDetailProps.CalcWithMultiTemp;
                // When PsiTherm.AECPEID equals 3, the calculation type stored in the properties is
                // overwritten with psiValue before it is shown. A load therefore changes the data
                // in that case.
                if (PsiTherm.AECPEID == 3)
                    psiDetailProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
                // Loading casts the enum to an index, while the output switch below maps 0, 1 and
                // 2 explicitly. Both depend on the radio order psiValue, fValue, psiValueWallSole.
                mDlgCalcTypePsiF.CheckedIndex = (int)psiDetailProps.CalcType;

                mDlgCalcTypePsiDelta.CheckedIndex = (int)psiDetailProps.CalcPsiDeltaTemType;
                mDlgCalcTypePsiDeltaTemValue.Value = psiDetailProps.CalcPsiDeltaTemValue;

                mCalcUnsteady.Checked = psiDetailProps.CalcUnsteady;
                mCalcMaxFiniteElementSize.Value = psiDetailProps.CalcMaxFiniteElementSize;
            }
            else
            {
                // Any index other than 0, 1 or 2 (for example -1 when nothing is checked) leaves
                // CalcType and the isotherm checkbox's enabled state unchanged. The
                // multi-temperature checkbox is enabled only for psiValue.
                switch ((int)mDlgCalcTypePsiF.CheckedIndex)
                {
                    case 0:
                        psiDetailProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
                        mCalculationIsotherm.Enabled = true;
                        break;
                    case 1:
                        psiDetailProps.CalcType = ePsiThermTypeOfCalculation.fValue;
                        mCalculationIsotherm.Enabled = false;
                        break;
                    case 2:
                        psiDetailProps.CalcType = ePsiThermTypeOfCalculation.psiValueWallSole;
                        mCalculationIsotherm.Enabled = false;
                        break;
                }

                // Under _isITUDlg the multi-temperature flag is always stored as false, whatever
                // the checkbox shows.
                if (_isITUDlg(false))
                    psiDetailProps.CalcWithMultiTemp = false;
                else
                    psiDetailProps.CalcWithMultiTemp = mCalculationIsotherm.Checked;

                // Only the free definition copies the value editor into CalcPsiDeltaTemValue and
                // enables the climatic-conditions button. The editor itself is disabled in all
                // three cases; mBtnClimaticConditions_Click is where a new value arrives from its
                // dialog.
                switch ((int)mDlgCalcTypePsiDelta.CheckedIndex)
                {
                    case 0:
                        psiDetailProps.CalcPsiDeltaTemType = ePsiThermTypeOfDeltaTemperature.automatic;
                        mDlgCalcTypePsiDeltaTemValue.Enabled = false;
                        mBtnClimaticConditions.Enabled = false;
                        break;
                    case 1:
                        psiDetailProps.CalcPsiDeltaTemType = ePsiThermTypeOfDeltaTemperature.din4108;
                        mDlgCalcTypePsiDeltaTemValue.Enabled = false;
                        mBtnClimaticConditions.Enabled = false;
                        break;
                    case 2:
                        psiDetailProps.CalcPsiDeltaTemType = ePsiThermTypeOfDeltaTemperature.freeDefination;
                        psiDetailProps.CalcPsiDeltaTemValue = mDlgCalcTypePsiDeltaTemValue.Value;
                        mDlgCalcTypePsiDeltaTemValue.Enabled = false;
                        mBtnClimaticConditions.Enabled = true;
                        break;
                }

                psiDetailProps.CalcUnsteady = mCalcUnsteady.Checked;
                psiDetailProps.CalcMaxFiniteElementSize = mCalcMaxFiniteElementSize.Value;
            }

            // Runs for load and output alike. The legend is enabled only for psiValue without
            // multi-temperature. For example, psiValue with CalcWithMultiTemp false enables it,
            // while fValue, or psiValue with CalcWithMultiTemp true, disables it.
            if (psiDetailProps.CalcType == ePsiThermTypeOfCalculation.psiValue && !psiDetailProps.CalcWithMultiTemp)
                mDlgCalcTypeIsoLegend.Enabled = true;
            else
                mDlgCalcTypeIsoLegend.Enabled = false;
        }

        /// <summary>
        /// Copies the position number, position text, length and the four remark lines between the
        /// controls and the properties. The string and numeric values are moved as they are, with
        /// no checks.
        /// </summary>
        private void transferDataText(bool output)
        {
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;

            if (!output)
            {
                // isChild is fixed at true, so a load always enables the length editor and its
                // group box.
                bool isChild = true;
                this.mTextGeneLength.Enabled = isChild;
                this.mGeneGroupBox.Enabled = isChild;

                this.mTextGenePosNum.Text = psiDetailProps.GenePosNum;
                this.mTextGeneText.Text = psiDetailProps.GenePosName1;
                this.mTextGeneLength.Value = psiDetailProps.GeneLength;
                this.mTextRemark1.Text = psiDetailProps.RemarkText1;
                this.mTextRemark2.Text = psiDetailProps.RemarkText2;
                this.mTextRemark3.Text = psiDetailProps.RemarkText3;
                this.mTextRemark4.Text = psiDetailProps.RemarkText4;
            }
            else
            {
                psiDetailProps.GenePosNum = this.mTextGenePosNum.Text;
                psiDetailProps.GenePosName1 = this.mTextGeneText.Text;
                psiDetailProps.GeneLength = this.mTextGeneLength.Value;
                psiDetailProps.RemarkText1 = this.mTextRemark1.Text;
                psiDetailProps.RemarkText2 = this.mTextRemark2.Text;
                psiDetailProps.RemarkText3 = this.mTextRemark3.Text;
                psiDetailProps.RemarkText4 = this.mTextRemark4.Text;
            }
        }

        /// <summary>
        /// Ignores the direction flag. In both cases it shows only the last segment of the material
        /// path returned by g_CHWK.GetMaterialName, so the directory part is dropped.
        /// </summary>
        private void transferDataOther(bool output)
        {
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;

            string path = g_CHWK.GetMaterialName(psiDetailProps);
            mMaterialFilename.Text = System.IO.Path.GetFileName(path);
        }

        #endregion

        #region Fogi on and off


        /// <summary>
        /// Handles the FRsi section. The parameter carries the same meaning as output in the other
        /// transfer methods, so false loads the controls. The section is enabled only for an fValue
        /// calculation. For any other type the method disables the section and returns before
        /// reading or changing any FRsi data.
        /// </summary>
        private void transferDataFogi(bool input)
        {
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;


            bool condition = (psiDetailProps.CalcType == ePsiThermTypeOfCalculation.fValue);

            mFRSIGroupBox.Enabled = condition;
            mFRSIvalue.Enabled = condition;
            mFRSIMinLabel.Enabled = condition;
            mFRsiMin.Enabled = condition;

            if (!condition)
                return;


            // Under _isITUDlg both automatic flags are forced true in the properties, in either
            // direction and before the controls are filled.
            if (_isITUDlg(false))
            {
                psiDetailProps.FRsiAutoTsi = true;
                psiDetailProps.FRsiAutoTiTe = true;
            }

            // On load, each group of editors is filled from the computed Calc* values when its
            // automatic flag is set, otherwise from the values the user entered. For example,
            // FRsiAutoTsi true shows FRsiCalcPosX, FRsiCalcPosY and FRsiCalcTsi.
            if (!input)
            {
                mCalcFRsiAutoTsi.Checked = psiDetailProps.FRsiAutoTsi;
                if (psiDetailProps.FRsiAutoTsi)
                {
                    mCalcFRsiPosX.Value = psiDetailProps.FRsiCalcPosX;
                    mCalcFRsiPosY.Value = psiDetailProps.FRsiCalcPosY;
                    mCalcFRsiTsi.Value = psiDetailProps.FRsiCalcTsi;
                }
                else
                {
                    mCalcFRsiPosX.Value = psiDetailProps.FRsiPosX;
                    mCalcFRsiPosY.Value = psiDetailProps.FRsiPosY;
                    mCalcFRsiTsi.Value = psiDetailProps.FRsiTsi;
                }
                
                mCalcFRsiAutoTiTe.Checked = psiDetailProps.FRsiAutoTiTe;
                if (psiDetailProps.FRsiAutoTiTe)
                {
                    mCalcFRsiTi.Value = psiDetailProps.FRsiCalcTi;
                    mCalcFRsiTe.Value = psiDetailProps.FRsiCalcTe;
                }
                else
                {
                    mCalcFRsiTi.Value = psiDetailProps.FRsiTi;
                    mCalcFRsiTe.Value = psiDetailProps.FRsiTe;
                }
            }
            

            // Runs in both directions. The position editors are never editable. The
            // surface-temperature editor and the inside/outside temperature editors are editable
            // only while their automatic flag is off. On output, this method copies no FRsi editor
            // value into the properties.
            mCalcFRsiPosX.Editable = false;
            mCalcFRsiPosY.Editable = false;
            mCalcFRsiTsi.Editable = (psiDetailProps.FRsiAutoTsi == false) ? true : false;

            mCalcFRsiTi.Editable = (psiDetailProps.FRsiAutoTiTe == false) ? true : false;
            mCalcFRsiTe.Editable = (psiDetailProps.FRsiAutoTiTe == false) ? true : false;

            // The result fields are recomputed from the properties on every call, after any flags
            // forced above, so they reflect the stored data rather than the current editor
            // contents.
            double fRsiValue = psiDetailProps.CalcFRsiValue();
            mTextFRsiValue.Value = fRsiValue;

            mFRsiMin.Value = psiDetailProps.FRsiMinValue;
            mFRsiTsiSoll.Value = psiDetailProps.CalcFRsiPermittedTsi();
        }

        #endregion



        /// <summary>
        /// Returns the object held in _dialogData when it is a PsiDetailProperties, so every
        /// transfer and handler in this class then works on one shared instance and each sees the
        /// others' writes. Otherwise it searches the application's property lists registered for
        /// PsiDetailElement.
        /// </summary>
        private PsiDetailProperties GetPsiDetailProperties()
        {
            PsiDetailProperties psiDetailProps = _dialogData as PsiDetailProperties;
            if (psiDetailProps == null)
            {
                BasePropertiesCollList list = Application.BaseProps.FindBasePropertiesList(typeof(PsiDetailElement), 0);
                if (list.Count > 0)
                {
                    foreach (BaseProperties baseProps in list)
                    {
                        if (baseProps is PsiDetailProperties)
                        {
                            // Without a stored reference, each call returns a fresh clone of the
                            // first PsiDetailProperties found. Writes made to the clone are lost
                            // unless the caller keeps it, which OnLayout does by storing it in
                            // _dialogData. Returns null when the list holds no
                            // PsiDetailProperties.
                            return (baseProps as PsiDetailProperties).Clone() as PsiDetailProperties;
                        }

                    }
                }
            }
            return psiDetailProps;
        }



        /// <summary>
        /// Uebergabe der Daten vom Dialog zum eigentlichen Inhalt und umgekehrt
        /// </summary>
        /// <param name="output"></param>
        internal UpdateDialogDataResult UpdateDialogData(bool output)
        {
            try
            {
                // While the guard is set, a nested call returns None at once. This happens, for
                // example, when a control event fires during the transfers below, and it keeps
                // each outer call to a single pass.
                if (m_bExternUpdating)
                    return UpdateDialogDataResult.None;

                PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
                // The mode check reads psiDetailProps.Modus. If GetPsiDetailProperties returned
                // null, that access throws, the catch below logs it and the call returns None.
                _beforeTransferData(psiDetailProps);

                // Raised only after the mode check and before any control value is assigned, so
                // the CheckedChanged and ValueChanged handlers triggered by those assignments skip
                // their own work.
                m_bExternUpdating = true;
                 
                UpdateDialogDataResult result = UpdateDialogDataResult.Successful;

                // The order matters: transferDataFogi reads CalcType, which
                // transferDataCalculation may have just written on output or forced on load.
                this.transferDataText(output);
                this.transferDataCalculation(output);
                this.transferDataDrawing(output);
                this.transferDataFogi(output);
                this.transferDataOther(output);
                this.ExchangeModuleData(output);

                RememberInputData(output);

                // The result depends only on the direction, Successful for a load and Changed for
                // output; old and new values are never compared.
                if (!output)
                {
                    result = UpdateDialogDataResult.Successful;
             
                }
                else
                {
                    result = UpdateDialogDataResult.Changed;
                }

                
                PsiDetailElement dElement = GetElement();

                mCalcFRsiMinLabel.Visible = true;
                // The guard is cleared here on the normal path. SetPsiDetailPropertiesReference,
                // OnLayout and mBoundaryDrawingProps_Click also clear it directly.
                m_bExternUpdating = false;
                return result;

            }
            catch (Exception ex)
            {
                // Only the stack trace is logged. Execution then falls through to return None.
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
            return UpdateDialogDataResult.None;
        }

        /// <summary>
        /// Shows or hides mode-specific controls only when the properties' mode differs from the
        /// cached m_iModus, so repeated calls with the same mode do nothing. Module mode hides two
        /// buttons; any other mode shows the groups, labels and buttons.
        /// </summary>
        private void _beforeTransferData(PsiDetailProperties psiDetailProps)
        {
            if (m_iModus != (int)psiDetailProps.Modus)
            {
                if (psiDetailProps.Modus == ePsiThermModus.psiTherm_Module)
                {
                    this.mBtnBoundaryDrawProps.Hide();
                    this.mBtnCalcEx.Hide();
                }
                else
                {
                    this.mBoundaryGroupBox.Show();
                    this.groupBox2.Show();
                    

                    this.mBoundaryDrawPropsLabel.Show();
                    this.mBtnBoundaryDrawProps.Show();

                    this.mCalcExLabel.Show();
                    this.mBtnCalcEx.Show();
                }

                // Cached after switching so that the next call with the same mode skips the Show
                // and Hide calls.
                m_iModus = (int)psiDetailProps.Modus;
            }
        }

        /// <summary>
        /// Setzen des PSiProps - Referenz 
        /// </summary>
        /// <param name="psiProps"></param>
        public void SetPsiDetailPropertiesReference(PsiDetailProperties psiProps, IView theView)
        {
            // Stores the given properties and view, then loads the form. From then on,
            // GetPsiDetailProperties returns this object instead of a clone. Any exception is
            // logged by stack trace and not rethrown.
            try
            {
                // The macro-element checkbox is hidden, but transferDataDrawing still loads and
                // writes its Checked state.
                this.mDrawMacroElement.Visible = false;
                _dialogData = psiProps;      // Referenzspeicherung.
                _view = theView;

                m_bExternUpdating = false;
                // The guard is cleared first so that this load is not skipped if an earlier call
                // left the flag set.
                UpdateDialogDataResult transferResult = UpdateDialogData(false);
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
        }

        /// <summary>
        /// Runs on every layout pass. Each pass clears the guard. The first pass without a stored
        /// reference takes a clone from GetPsiDetailProperties and keeps it in _dialogData. Because
        /// _dialogData is non-null afterwards, that adoption and its load happen only once.
        /// </summary>
        protected override void OnLayout(System.Windows.Forms.LayoutEventArgs e)
        {
            base.OnLayout(e);

            mCalcFRsiMinLabel.Visible = true;
            m_bExternUpdating = false;
            PsiDetailProperties psiDetailProps = _dialogData as PsiDetailProperties;
            if ( psiDetailProps == null)
            {
                psiDetailProps = GetPsiDetailProperties();
                if (psiDetailProps != null)
                {
                    _dialogData = psiDetailProps;
                    // On adoption, the drawing-elements mode is set with
                    // SetDrawingElementsModus(3) before the load, so the combo starts from that
                    // mode rather than the one stored in the clone.
                    psiDetailProps.SetDrawingElementsModus(3);

                    UpdateDialogData(false);
                }
            }
            
            // Under _isITUDlg these two controls are disabled again on every layout pass.
            if (_isITUDlg(false))
            {
                this.mLabeledFRsiArrowDistance.Enabled = false;
                this.mDrawColorBar.Enabled = false;

            }

            this.talmelinControl1.Visible = false;
        }


        /// <summary>
        /// Aenderung des Zeichenmodus der Isotherme und der Kaeltesensitivitaet 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mDrawPropsEx_Click(object sender, EventArgs e)
        {
            // Edits the isotherm drawing options in a separate dialog working on copies of the
            // values. Returns without showing the dialog when no properties exist or
            // IsApplicationReadOnly reports true.
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;

            if (IsApplicationReadOnly())
                return;


            // Wir kopieren die Daten da direkt im Aufrufenden Fenster nicht herstellbar.
            PsiThermMainDrawExDlg dlg = new PsiThermMainDrawExDlg();
            dlg.DrawIsoColored = psiDetailProps.DrawIsoColored;
            dlg.DrawIsoWithLettering = psiDetailProps.DrawIsoWithLettering;
            dlg.DrawIsoLetteringHeight = psiDetailProps.DrawIsoLetteringHeight;
            dlg.DrawFreeIsoLineWidth = psiDetailProps.DrawFreeIsoLineWidth;
            // Exactly two free-isotherm entries, indices 0 and 1, are copied into the dialog and
            // back.
            for (int i = 0; i < 2; ++i)
            {
                dlg.DrawFreeIsoWithSet(i, psiDetailProps.DrawFreeIsoWith[i]);
                dlg.DrawFreeIsoTempSet(i, psiDetailProps.DrawFreeIsoTemp[i]);
                dlg.DrawFreeIsoColorSet(i, psiDetailProps.DrawFreeIsoColor[i]);
            }

            // On Cancel the properties are untouched. On OK the lettering height and the free
            // temperatures are compared with a 1e-05 tolerance and the other values by equality.
            // For example, a height change from 2.5 to 2.500001 differs by 1e-06 and alone does
            // not count as a change.
            if (dlg.ShowDialog() == DialogResult.OK)
            {

                // Bevor wir die Daten übernehmen, muss eine Prüfung auf Veränderung erfolgen. 
                bool bChanged = Math.Abs(dlg.DrawIsoLetteringHeight - psiDetailProps.DrawIsoLetteringHeight) > 1e-05;
                bChanged = !(dlg.DrawIsoColored == psiDetailProps.DrawIsoColored && dlg.DrawIsoWithLettering == psiDetailProps.DrawIsoWithLettering) ? true : bChanged;
                bChanged = !(dlg.DrawFreeIsoLineWidth == psiDetailProps.DrawFreeIsoLineWidth) ? true : bChanged;

                psiDetailProps.DrawIsoColored = dlg.DrawIsoColored;
                psiDetailProps.DrawIsoWithLettering = dlg.DrawIsoWithLettering;
                psiDetailProps.DrawIsoLetteringHeight = dlg.DrawIsoLetteringHeight;
                psiDetailProps.DrawFreeIsoLineWidth = dlg.DrawFreeIsoLineWidth;
                // Inside the loop, each entry is compared before it is overwritten, so the old
                // value is tested. Once bChanged is true the remaining comparisons are skipped,
                // but all values are still copied.
                for (int i = 0; i < 2; ++i)
                {
                    bChanged = (bChanged == false) ? !(psiDetailProps.DrawFreeIsoWith[i] == dlg.DrawFreeIsoWithGet(i)) : bChanged;
                    bChanged = (bChanged == false) ? !(Math.Abs(psiDetailProps.DrawFreeIsoTemp[i] - dlg.DrawFreeIsoTempGet(i)) <= 1e-05) : bChanged;
                    bChanged = (bChanged == false) ? !(psiDetailProps.DrawFreeIsoColor[i] == dlg.DrawFreeIsoColorGet(i)) : bChanged;

                    psiDetailProps.DrawFreeIsoWith[i] = dlg.DrawFreeIsoWithGet(i);
                    psiDetailProps.DrawFreeIsoTemp[i] = dlg.DrawFreeIsoTempGet(i);
                    psiDetailProps.DrawFreeIsoColor[i] = dlg.DrawFreeIsoColorGet(i);
                }

                // The properties are always overwritten on OK. The iso-distance event and the MDI
                // refresh happen only when some value actually differed.
                if (bChanged)
                {
                    OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedChangeIsoThermDistance));
                    Application.MDIForm.Refresh();
                }
            }
        }

        /// <summary>
        /// Change Boundary Letters
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mBoundaryDrawingProps_Click(object sender, EventArgs e)
        {
            // Opens the boundary lettering dialog filled from DrawLetteringProps. On OK it passes
            // that same object to GetValuesFromDialog and raises eClicked. This handler makes no
            // UpdateDialogData call and no read-only check.
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;

            BoundaryDrawPropsDlg dlg = new BoundaryDrawPropsDlg();
            dlg.SetValuesToDialog(psiDetailProps.DrawLetteringProps);

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                dlg.GetValuesFromDialog(psiDetailProps.DrawLetteringProps);
                this.OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));

                // The guard is cleared after the event; no form transfer runs in this handler.
                m_bExternUpdating = false;
            }
        }


        /// <summary>
        /// OnClick auf Frame Zeichen-Einstellungen von Isothermen
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mFrameIsoProps_Click(object sender, MouseEventArgs e)
        {
            // Only raises eClicked. No data moves between the controls and the properties here.
            if (!m_bExternUpdating)
                this.OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
        }


        #endregion



        #region  EventHandler

        #region DialogView Event Handling
        #region Rechnen einstellungen

        private void mDrawPropsExLetting_Click(object sender, EventArgs e)
        {
            PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
            if (psiDetailProps == null)
                return;

            // Edits the solver options through PsiThermMainCalcExDlg. Only a change of the
            // adaptive-topology option leads to the reset question, the form write-back and mesh
            // clearing. The other options are stored silently on OK.
            PsiThermMainCalcExDlg dlg = new PsiThermMainCalcExDlg();
            dlg.CalcAdaptiveTopOpt = psiDetailProps.CalcAdaptiveTopologyOptimization;
            dlg.CalcAutoRefine = psiDetailProps.CalcWithAutoRefine;
            dlg.CalcCheckConvergenz = psiDetailProps.CalcCheckConvergence;
            dlg.CalcLimitConvergence = psiDetailProps.CalcLimitConvergence;
            dlg.CalcMaxRefinesPerElement = psiDetailProps.CalcMaxCntRefinesPerElement;
            // The turbo checkbox reflects whether the solver is NativeMoluxCholesky. On OK, an
            // unchecked box stores ManagedCholesky, so any other solver type previously set is
            // replaced by ManagedCholesky.
            dlg.CalcTurboSolver = psiDetailProps.SolveType == StiffnessMatrixBase.SolverType.NativeMoluxCholesky;
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                // Captured before the properties are overwritten, so the change can still be
                // detected afterwards.
                bool adaptiveTopologyChanged = psiDetailProps.CalcAdaptiveTopologyOptimization != dlg.CalcAdaptiveTopOpt;
                psiDetailProps.CalcAdaptiveTopologyOptimization = dlg.CalcAdaptiveTopOpt;
                psiDetailProps.CalcWithAutoRefine = dlg.CalcAutoRefine;
                psiDetailProps.CalcCheckConvergence = dlg.CalcCheckConvergenz;
                psiDetailProps.CalcLimitConvergence = dlg.CalcLimitConvergence;
                psiDetailProps.CalcMaxCntRefinesPerElement = dlg.CalcMaxRefinesPerElement;
                if (dlg.CalcTurboSolver)
                    psiDetailProps.SolveType = StiffnessMatrixBase.SolverType.NativeMoluxCholesky;
                else
                    psiDetailProps.SolveType = StiffnessMatrixBase.SolverType.ManagedCholesky;

                if (adaptiveTopologyChanged == true) 
                {
                    // The reset question is asked only after the new solver settings have already
                    // been written to the properties. On "No" the adaptive topology setting is
                    // put back and the form is reloaded; the other settings stay changed.
                    if (!_check_ResetCalculation(ResourceHelper.GetString(ResourceHandler.IDR_CL_DLG_Default_QU_ResetCalculation)))
                   {
                        // Negating the dialog value restores the old setting, because this branch
                        // runs only when the flag actually changed. UpdateDialogData(false) then
                        // brings the form back in line.
                        psiDetailProps.CalcAdaptiveTopologyOptimization = !dlg.CalcAdaptiveTopOpt;
                        UpdateDialogDataResult transferResult = UpdateDialogData(false);
                        return;
                    }
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                    // UpdateDialogData(true) pushes the form into the properties; the eClick before it
                    // and eClickedAndClearMesh after it let listeners bracket the change and drop
                    // the existing mesh. Keep this order in every handler that resets the
                    // calculation.
                    UpdateDialogData(true);   // Hier wird als Nebeneffekt das Mesh wieder gelöscht.
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
                }
            }
        }

        /// <summary>
        /// Heat-flow display and fill colour are kept mutually exclusive. If fill colour is on and
        /// mDrawHeatFlow is now checked, fill colour is switched off in the properties and the
        /// checkbox. The handler then writes the whole form back between eClick and eClicked,
        /// without clearing the mesh.
        /// </summary>
        private void mFRSIOptimize_CheckedChanged(object sender, EventArgs e)
        {

            if (!m_bExternUpdating)
            {
                PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
                if (psiDetailProps != null)
                {
                    if (psiDetailProps.DrawFillColor == true) // Die Minimierungsdarstellung ist Priori
                    {

                        if (mDrawHeatFlow.Checked == true)
                        {
                            // The guard is raised around the checkbox change so the CheckedChanged
                            // event it fires is ignored by handlers that test m_bExternUpdating.
                            m_bExternUpdating = true;
                            psiDetailProps.DrawFillColor = false;
                            mDrawFillColor.Checked = false;
                            m_bExternUpdating = false;
                        }
                    }
                }

                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                UpdateDialogDataResult transferResult = UpdateDialogData(true);
                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
            }
        }


        /// <summary>
        /// Mirror of mFRSIOptimize_CheckedChanged: checking fill colour while heat flow is on
        /// switches heat flow off in both the properties and the checkbox, then writes the form
        /// back.
        /// </summary>
        private void mDrawFillColor_CheckedChanged(object sender, EventArgs e)
        {

            if (!m_bExternUpdating)
            {
                PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
                if (psiDetailProps != null)
                {
                    if (psiDetailProps.DrawHeatFlow == true) // Die Optimierungsdarstellung ist Priori
                    {

                        if (mDrawFillColor.Checked == true)
                        {
                            m_bExternUpdating = true;
                            psiDetailProps.DrawHeatFlow = false;
                            mDrawHeatFlow.Checked = false;
                            m_bExternUpdating = false;
                        }
                    }
                }

                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                UpdateDialogDataResult transferResult = UpdateDialogData(true);
                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
            }
        }

        /// <summary>
        /// Generic handler: raises eClick, writes all controls into the properties, raises eClicked
        /// and redraws the main MDI window.
        /// </summary>
        private void mDialogViewControl_Click(object sender, EventArgs e)
        {
            if (!m_bExternUpdating)
            {
                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                UpdateDialogDataResult transferResult = UpdateDialogData(true);
                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
				Application.MDIForm.Refresh();
            }
        }

        /// <summary>
        /// The mouse overload raises the same two events and redraws, but calls no
        /// UpdateDialogData, so control values are not copied into the properties here.
        /// </summary>
        private void mDialogViewControl_Click(object sender, MouseEventArgs e)
        {

            if (!m_bExternUpdating)
            {
                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                OnClickedChange(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
				Application.MDIForm.Refresh();
            }
        }

        /// <summary>
        /// Uses the default reset-calculation warning text; _check_ChangeTemperature below passes
        /// the temperature warning instead.
        /// </summary>
        private bool _check_ResetCalculation(string question)
        {
            return _check_ResetCalculation(question, ResourceHelper.GetString(ResourceHandler.IDR_CL_DLG_Default_WA_ResetCalculation));
        }
        private bool _check_ChangeTemperature(string question)
        {
            return _check_ResetCalculation(question, ResourceHelper.GetString(ResourceHandler.IDR_CL_DLG_Default_WA_ChangeTemperature));
        }
        /// <summary>
        /// Returns true, meaning go ahead, when there is no view, no PsiDetailElement or no
        /// FemPlot. The Yes/No box appears only when a result plot exists, and false comes back
        /// only for No. The warning is passed as the message text and the question as the caption.
        /// </summary>
        private bool _check_ResetCalculation(string question, string warning)
        {
            string tempQuestion = question;
            string tempWarning = warning;

            IView theview = TheViewRef;
            if (theview == null)
                return true;

            PsiDetailElement dElement = PsiDetailElement.Find(theview.ViewMap.ViewFoil.BaseObjectList as BaseObjectCollList);
            if (dElement != null)
            {
                if (dElement.FemPlot != null)
                {
                    if (System.Windows.Forms.MessageBox.Show(tempWarning, tempQuestion, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                        return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Radio handler for the calculation type; any exception is dropped. Each refusal path
        /// calls UpdateDialogData(false). Because CalcType has not been written yet, that reload
        /// puts the radio back to the stored type.
        /// </summary>
        private void mDlgCalcTypePsiF_CheckChanged(object sender, EventArgs e)
        {
            try
            {


            if (!m_bExternUpdating)
            {

                    // When AECPEID equals 3, a message is shown and the reload returns the radio
                    // to psiValue, which transferDataCalculation forces on load.
                    if (PsiTherm.AECPEID == 3)
                    {
                        System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString(ResourceHandler.IDR_CL_DLG_Warning_QU_InvalidDialogCall));
                        UpdateDialogDataResult transferResult0 = UpdateDialogData(false);

                        return;
                    }
                    if (!_check_ResetCalculation(ResourceHelper.GetString(ResourceHandler.IDR_CL_DLG_Default_QU_ResetCalculation)))
                    {
                        UpdateDialogDataResult transferResult0 = UpdateDialogData(false);
                        return;
                    }
                    // Index 2 is reached only after the reset question was accepted. It shows a
                    // message and reloads, so this handler never stores psiValueWallSole and no
                    // mesh is cleared.
                    if (mDlgCalcTypePsiF.CheckedIndex == 2)
                    {
                        DialogResult msgRopt = System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString(ResourceHandler.IDR_CL_DLG_Warning_AP_EditorAppDeprecated));
                        UpdateDialogDataResult transferResult1 = UpdateDialogData(false);
                        return;
                    }

                    // Accepted psi or f change: eClick, write the form back, then
                    // eClickedAndClearMesh so listeners drop the existing mesh.
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                    UpdateDialogDataResult transferResult = UpdateDialogData(true);   // Hier wird als Nebeneffekt das Mesh wieder gelöscht.
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
                
            }
            }
            catch (System.Exception Ex)
            {
            }
        }

        /// <summary>
        /// Writes the whole form back and clears the mesh, without asking the reset question first.
        /// Exceptions are dropped.
        /// </summary>
        private void mCalcIsotherms_CheckedChanged(object sender, EventArgs e)
        {
            try
            {


                if (!m_bExternUpdating)
                {
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                    UpdateDialogDataResult transferResult = UpdateDialogData(true);   // Hier wird als Nebeneffekt das Mesh wieder gelöscht.
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
                }
            }
            catch(System.Exception Ex)
            {
            }

        }

        /// <summary>
        /// Same pattern as mCalcIsotherms_CheckedChanged for the unsteady flag: no reset question,
        /// form write-back, then eClickedAndClearMesh.
        /// </summary>
        private void mCalcUnsteady_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (!m_bExternUpdating)
                {
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                    UpdateDialogDataResult transferResult = UpdateDialogData(true);   // Hier wird als Nebeneffekt das Mesh wieder gelöscht.
                    this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
                }
            }
            catch
            {
            }

        }

        /// <summary>
        /// Opens the climatic dialog on the current properties and, on OK, copies the inside
        /// temperature, outside temperature and delta value from the dialog's own properties
        /// object. The using block disposes the dialog.
        /// </summary>
        private void mBtnClimaticConditions_Click(object sender, EventArgs e)
        {
            try
            {
                if (!m_bExternUpdating)
                {

                    PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
                    using (PsiClimaticConditions climDlg = new PsiClimaticConditions(psiDetailProps))
                    if (climDlg.ShowDialog() == DialogResult.OK)
                    {
                        psiDetailProps.CalcClimaticInsideTemperature = climDlg.PsiDetailProps.CalcClimaticInsideTemperature;
                        psiDetailProps.CalcClimaticOutsideTemperature = climDlg.PsiDetailProps.CalcClimaticOutsideTemperature;
                        psiDetailProps.CalcPsiDeltaTemValue = climDlg.PsiDetailProps.CalcPsiDeltaTemValue;

                        // Loading first puts the new delta value into
                        // mDlgCalcTypePsiDeltaTemValue. Without it, the following write-back in
                        // the free-definition case would copy the old editor value over
                        // CalcPsiDeltaTemValue.
                        transferDataCalculation(false);

                        this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                        UpdateDialogDataResult transferResult = UpdateDialogData(true);   // Hier wird als Nebeneffekt das Mesh wieder gelöscht.
                        this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Reacts only when the editor differs from the stored size by more than 0.0001. For
        /// example, 0.05 to 0.05005 differs by 0.00005 and causes no write-back or mesh reset.
        /// There is no reset question.
        /// </summary>
        private void mCalcMaxFiniteElementSize_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (!m_bExternUpdating)
                {

                    PsiDetailProperties psiDetailProps = GetPsiDetailProperties();
                    if (psiDetailProps == null)
                    {
                        return;
                    }

                    if (Math.Abs(mCalcMaxFiniteElementSize.Value - psiDetailProps.CalcMaxFiniteElementSize) > 0.0001)
                    {
                        this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
                        UpdateDialogDataResult transferResult = UpdateDialogData(true);   // Hier wird als Nebeneffekt das Mesh wieder gelöscht.
                        this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Writes the whole form into the properties with no events and no reset question.
        /// </summary>
        private void mCalcTemperatureInside_ValueChanged(object sender, EventArgs e)
        {
            if (!m_bExternUpdating)
            {
                UpdateDialogDataResult transferResult = UpdateDialogData(true);   
            }
        }

        /// <summary>
        /// Aus Darstellungsgruenden wird der Wert auch bei Aenderung der Radiobuttons modifiziert, daher diese Routine.
        /// </summary>
        /// <param name="dValue"></param>
        /// <param name="ed"></param>
        /// <returns></returns>
        double __calcClimaticValue(double dValue, NumericEditor ed, ref bool execComm)
        {
            // Within 1e-04 the old value is returned and nothing is asked. For example, with
            // dValue 20.0 an entry of 20.00005 keeps 20.0, while 21.0 triggers the temperature
            // question. On No the form is reloaded, which reverts the editor, and the old value is
            // returned. On Yes, or when no result plot exists, execComm is set true and the editor
            // value is returned. execComm is only ever set to true, so the caller must start it at
            // false.
            if (Math.Abs(ed.Value - dValue) > 1e-04)
            {
                if (!_check_ChangeTemperature(ResourceHelper.GetString(ResourceHandler.IDR_CL_DLG_Default_QU_ChangeTemperature)))
                {
                    UpdateDialogDataResult transferResult = UpdateDialogData(false);
                    return dValue;
                }
                else
                {
                    execComm = true;
                    return ed.Value;
                }
            }
            else
                return dValue;
        }

        #endregion
        #endregion

        #endregion

    }
}
