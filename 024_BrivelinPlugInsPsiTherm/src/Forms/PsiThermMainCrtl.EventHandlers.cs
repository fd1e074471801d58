/*
 * Handles the events of the plug-in's main user control. Edits in text fields, checkboxes and
 * spinners are copied into the PsiDetailProperties returned by GetPsiDetailProperties, and
 * listeners hear of changes through OnSubClicked or OnClicked with a PsiEventArgs description.
 * Most handlers do nothing while m_bExternUpdating is set, so values pushed into the controls from
 * outside don't come back as user edits. UpdateDialogData(true) copies control values into the
 * properties, and UpdateDialogData(false) copies the stored values back into the controls.
 * IsValueCalculation and IsVitrasAndValueCalculation lock functions based on PsiTherm.CalcAec and
 * can show a not-available message; several printout handlers call them before raising their
 * events.
 */
using System;
using Brivelin.CyGUI.Controls;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	public partial class PsiThermMainCrtl : System.Windows.Forms.UserControl
	{
		#region Event Handlers

		#region RsiPage
		/// <summary>
		/// Handles edits in the surface-temperature fields. Position and Tsi are written only while
		/// FRsiAutoTsi is off, Te and Ti only while FRsiAutoTiTe is off, and FRsiMin is written in
		/// either case. UpdateString gets needToRecalc by ref, and the controls are synced and the
		/// clear-mesh event raised only when that flag ends up true.
		/// </summary>
		private void OnNERsiDxTools(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				// When the function is locked, UpdateDialogData(false) puts the stored values back into
				// the controls, which discards what the user typed.
				if(IsValueCalculation())
				{
					UpdateDialogData(false);
					return;
				}

				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps;

				// With no properties there is nothing to write to, so the edit is dropped without
				// a sync.
				detailProps = GetPsiDetailProperties();
				if(detailProps == null)
				{
					return;
				}

				bool needToRecalc = false;
				
				if( !detailProps.FRsiAutoTsi )
				{
					if(sender == mCalcFRsiPosX)
					{
						(detailProps.FRsiPosX) = UpdateString((detailProps.FRsiPosX), mCalcFRsiPosX, ref needToRecalc);
					}
					if(sender == mCalcFRsiPosY)
					{
						(detailProps.FRsiPosY) = UpdateString((detailProps.FRsiPosY), mCalcFRsiPosY, ref needToRecalc);
					}
					if(sender == mCalcFRsiTsi)
					{
						(detailProps.FRsiTsi) = UpdateString((detailProps.FRsiTsi), mCalcFRsiTsi, ref needToRecalc);
					}
				}

				if( !detailProps.FRsiAutoTiTe )
				{
					if(sender == mCalcFRsiTe)
					{
						(detailProps.FRsiTe) = UpdateString((detailProps.FRsiTe), mCalcFRsiTe, ref needToRecalc);
					}
					if(sender == mCalcFRsiTi)
					{
						(detailProps.FRsiTi) = UpdateString((detailProps.FRsiTi), mCalcFRsiTi, ref needToRecalc);
					}
				}
				if(sender == mFRsiMin)
				{
					(detailProps.FRsiMinValue) = UpdateString((detailProps.FRsiMinValue), mFRsiMin, ref needToRecalc);
				}
				if(needToRecalc)
				{
					// The sync comes before the event so that listeners read properties that
					// already hold the edited values.
					Brivelin.CyGUI.Base.UpdateDialogDataResult unnamed1 = this.UpdateDialogData(true);
					OnSubClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
				}
			}
		}
	
		/// <summary>
		/// A radio-button change only syncs controls into properties and raises no event.
		/// </summary>
		private void OnRBRsiDxTools(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr0 = this.UpdateDialogData(true);
			}
		}
	
		/// <summary>
		/// Handles the two auto checkboxes. When the checkbox differs from the stored flag,
		/// OnShowMsg asks whether to recalculate, and declining restores the controls and keeps the
		/// old flag. Example: FRsiAutoTsi is false and the box gets checked, so needToRecalc
		/// becomes true; if OnShowMsg returns false, UpdateDialogData(false) unchecks the box. If
		/// the state did not change, the prompt is skipped, the same value is stored again and the
		/// clear-mesh event is still raised.
		/// </summary>
		private void OnCBRsiCalcMethod(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				if(IsValueCalculation())
				{
					Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr1 = this.UpdateDialogData(false);
					return;
				}
				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps;

				detailProps = GetPsiDetailProperties();
				if(detailProps == null)
				{
					return;
				}

				bool needToRecalc = false;

				if(sender == mCalcFRsiAutoTsi)
				{
					if(detailProps.FRsiAutoTsi != mCalcFRsiAutoTsi.Checked)
					{
						needToRecalc = true;
					}
					if(needToRecalc)
					{
						needToRecalc = OnShowMsg(ResourceHelper.GetString("SurTemp_RecalcMsg"));
						if(!needToRecalc)
						{
							UpdateDialogData(false);
							return;
						}
					}
					detailProps.FRsiAutoTsi = mCalcFRsiAutoTsi.Checked;
					OnSubClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
				}
				if(sender == mCalcFRsiAutoTiTe)
				{
					if(detailProps.FRsiAutoTiTe != mCalcFRsiAutoTiTe.Checked)
					{
						needToRecalc = true;
					}
					if(needToRecalc)
					{
						needToRecalc = OnShowMsg(ResourceHelper.GetString("SurTemp_RecalcMsg"));
						if(!needToRecalc)
						{
							Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr2 = this.UpdateDialogData(false);
							return;
						}
					}
					detailProps.FRsiAutoTiTe = mCalcFRsiAutoTiTe.Checked;
					OnSubClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
				}
				
				// The final sync writes the properties back into the controls, so the fields tied
				// to the auto flags show the new state.
				Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr3 = this.UpdateDialogData(false);
			}
		}
	
		#endregion 
		#region Main

		/// <summary>
		/// Raises eClickedChangeIsoThermDistance only when the spinner differs from
		/// DrawIsoStepDistance by more than 0.00001. For example, 0.5 against a stored 0.5 syncs
		/// the values but sends no event.
		/// </summary>
		private void OnDrawIsoThermDistance(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps;

				detailProps = GetPsiDetailProperties();
				if(detailProps == null)
				{
					return;
				}

				// Compare before UpdateDialogData(true) copies the spinner into the properties;
				// afterwards the two values would always match and the redraw would never fire.
				bool needToExecute = Math.Abs(mDrawIsoStepDistance.Value - detailProps.DrawIsoStepDistance) > 0.00001 ;
            
				Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr4 = this.UpdateDialogData(true);
				if( needToExecute )
				{
					OnSubClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedChangeIsoThermDistance));
				}
			}
		}

		/// <summary>
		/// Works like the distance handler but compares mDrawHeatFlowIsotherms_DistanceIT with
		/// DrawHeatFlowIsoStepCount, and raises the same isotherm event.
		/// </summary>
		private void OnDrawIsoThermNumber(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps;

				detailProps = GetPsiDetailProperties();
				if(detailProps == null)
				{
					return;
				}

				bool needToExecute =  Math.Abs(mDrawHeatFlowIsotherms_DistanceIT.Value - detailProps.DrawHeatFlowIsoStepCount) > 0.00001;

				Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr5 = this.UpdateDialogData(true);
				if( needToExecute )
				{
					OnSubClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedChangeIsoThermDistance));
				}
			}
		}

		/// <summary>
		/// Wraps the sync between two OnClicked events, eClick before it and eClicked after it, so
		/// listeners can act on both sides of the write.
		/// </summary>
		private void OnBtnUpdateData(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
				
				Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr6 = this.UpdateDialogData(true);

				this.OnClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
			}
		}

		/// <summary>
		/// A change in either the arrow maximum length or the grid distance triggers the event.
		/// Both are compared as doubles with a 0.00001 tolerance before the sync overwrites the
		/// stored values.
		/// </summary>
		private void OnDrawIsoThermHeatArrows(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps;

				detailProps = GetPsiDetailProperties();
				if(detailProps == null)
				{
					return;
				}

				bool needToExecute = (Math.Abs(mDrawHeatFlowArrows_MaxLength.Value - (double)(detailProps.DrawHeatFlowArrowMaxLen)) > 0.00001) || 
					(Math.Abs(mDrawHeatFlowArrows_GridDist.Value - (double)(detailProps.DrawHeatFlowArrowGridDist)) > 0.00001);

				Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr7 = this.UpdateDialogData(true);
				if( needToExecute )
				{
					OnSubClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedChangeHeatFlowArrows));
				}
			}
		}

		/// <summary>
		/// Only raises the event. No properties are read and no sync is done.
		/// </summary>
		private void OnBtnCreateFEMFile(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				OnSubClicked(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eCleckedCreateFEMFile));
			}
		}

		/// <summary>
		/// The parameterless overload always asks for the message to be shown when the function is
		/// locked.
		/// </summary>
		internal bool IsValueCalculation()
		{
			return IsValueCalculation(true);
		}

		/// <summary>
		/// Returns true, meaning locked, only when CalcAec is nonzero and below 5. Example: CalcAec
		/// 3 shows the message if asked and returns true, while 0 and 5 both return false without a
		/// message.
		/// </summary>
		internal bool IsValueCalculation(bool showUnavailableMsg)
		{
			if (PsiTherm.CalcAec == 0)
			{
				return false;
			}

			if (PsiTherm.CalcAec < 5)
			{
				if(showUnavailableMsg)
				{
					Brivelin.CyCore.Document.ShowFunctionNotAvailable(ResourceHelper.GetString("Function_msg1"));
				}
				return true;
			}
			
			return false;
		}

		/// <summary>
		/// Uses the same pattern with a threshold of 4. CalcAec 4 passes here while
		/// IsValueCalculation still locks it, and nonzero values below 4 lock both.
		/// </summary>
		internal bool IsVitrasAndValueCalculation(bool showUnavailableMsg)
		{
			if (PsiTherm.CalcAec == 0)
			{
				return false;
			}

			if( PsiTherm.CalcAec < 4 )
			{
				if(showUnavailableMsg)
				{
					Brivelin.CyCore.Document.ShowFunctionNotAvailable(ResourceHelper.GetString("Function_msg1"));
				}
				return true;
			}

			return false;
		}

		private bool IsVitrasAndValueCalculation()
		{
			return IsVitrasAndValueCalculation(true);
		}

		#endregion

		#region PsiTherm menu

		/// <summary>
		/// Unlike the temperature-curve, report and project printouts, this handler runs no level
		/// check before raising the protocol printout event.
		/// </summary>
		private void OnBtnPrintoutProtocol(object sender, System.EventArgs e)
		{
			if(!m_bExternUpdating)
			{
				this.OnSubClicked(new PsiEventArgs(this, Brivelin.PlugIns.PsiTherm.Printout.PsiPrint.PRINTOUT_FUNCTION_PROTOCOL, ePsiEventArgsDescription.eClickedPrintOut));
			}
		}

		/// <summary>
		/// Returns true only when PrintAec reaches the level needed by the requested function: 4
		/// for eVitras and 5 for eValue. Any other enum value returns false without a message.
		/// Example: PrintAec 4 gives true for eVitras, and false with the optional message for
		/// eValue.
		/// </summary>
		private  bool PrintoutFunctionPermitted(ePsiTherm_AEC_Number validation_aec, bool showUnavailableMsg)
		{
			switch (validation_aec)
			{
				case ePsiTherm_AEC_Number.eVitras:
					if ( PsiTherm.PrintAec < 4 )
					{
						if(showUnavailableMsg)
						{
							Brivelin.CyCore.Document.ShowFunctionNotAvailable(string.Format(ResourceHelper.GetString("Printout_msg1"), "Printout"));
						}
						return false;
					}
					return true;
				case ePsiTherm_AEC_Number.eValue:
					if ( PsiTherm.PrintAec < 5 )
					{
						if(showUnavailableMsg)
						{
							Brivelin.CyCore.Document.ShowFunctionNotAvailable(string.Format(ResourceHelper.GetString("Printout_msg1"), "Printout"));
						}
						return false;
					}
					return true;
				default:
					return false;
			}
		}

		private void OnBtnPrintoutTemperatureCurves(object sender, System.EventArgs e)
		{
			// The level check comes before the m_bExternUpdating test, so a locked user sees the message even
			// while m_bExternUpdating is set.
			if (IsVitrasAndValueCalculation())
			{
				return;
			}

			if(!m_bExternUpdating)
			{
				this.OnSubClicked(new PsiEventArgs(this, "TemperatureCurves", ePsiEventArgsDescription.eClickedPrintOut));
			}
		}

		/// <summary>
		/// Uses the same threshold as the temperature-curve printout.
		/// </summary>
		private void OnBtnPrintoutReport(object sender, System.EventArgs e)
		{
			if (IsVitrasAndValueCalculation())
			{
				return;
			}

			if(!m_bExternUpdating)
			{
				this.OnSubClicked(new PsiEventArgs(this, "Report", ePsiEventArgsDescription.eClickedPrintOut));
			}
		}

		/// <summary>
		/// Uses the stricter IsValueCalculation check, so CalcAec 4 blocks the project printout but
		/// not the report.
		/// </summary>
		private void OnBtnPrintoutProject(object sender, System.EventArgs e)
		{
			if (IsValueCalculation())
			{
				return;
			}

			if(!m_bExternUpdating)
			{
				this.OnSubClicked(new PsiEventArgs(this, "ProjectTop", ePsiEventArgsDescription.eClickedPrintOut));
			}
		}

		private void OnShowCalculationProtocol(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(!m_bExternUpdating)
			{
				// Only a right click opens the protocol printout; other mouse buttons are ignored.
				if(e.Button == System.Windows.Forms.MouseButtons.Right)
				{
					this.OnSubClicked(new PsiEventArgs(this, Brivelin.PlugIns.PsiTherm.Printout.PsiPrint.PRINTOUT_FUNCTION_PROTOCOL, ePsiEventArgsDescription.eClickedPrintOut));
				}
			}
		}

		/// <summary>
		/// Loads four print settings into the dialog and writes them back only on OK, so Cancel
		/// leaves the properties unchanged. There is no m_bExternUpdating check here, and the
		/// dialog is disposed on both paths.
		/// </summary>
		private void OnBtnPrintoutImages(object sender, System.EventArgs e)
		{
			Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps = GetPsiDetailProperties();
			if(detailProps == null)
			{
				return;
			}

			PsiPrintoutExDlg theDialog = new PsiPrintoutExDlg(detailProps);
			theDialog.PrintBorderTop = detailProps.PrintBorderTop;
			theDialog.PrintDependedFromScale = detailProps.PrintDependedFromScale;
			theDialog.PrintPixelHeight1 = detailProps.PrintPixelHeight1;
			theDialog.PrintPixelWidth1 = detailProps.PrintPixelWidth1;
			
			if(theDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				detailProps.PrintBorderTop = theDialog.PrintBorderTop;
				detailProps.PrintDependedFromScale = theDialog.PrintDependedFromScale;
				detailProps.PrintPixelHeight1 = theDialog.PrintPixelHeight1;
				detailProps.PrintPixelWidth1 = theDialog.PrintPixelWidth1;
			}
			theDialog.Dispose();
		}

		private void OnBtnPrintoutErstellpruefung(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Follows TheViewRef, then ViewMap, then ViewFoil, and searches the foil's BaseObjectList.
		/// A null at any step or any exception gives null, so callers only need a null check.
		/// </summary>
		internal Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement GetElement()
		{
			try
			{
				Brivelin.CyCore.IView tempView = TheViewRef;
				if(tempView == null)
				{
					return null;
				}

				if(tempView.ViewMap == null)
				{
					return null;
				}

				Brivelin.CyCore.BFoil foil = tempView.ViewMap.ViewFoil;
				if(foil == null)
				{
					return null;
				}

				return Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement.Find(foil.BaseObjectList);
			}
			catch
			{
				return null;
			}
		}

		private void ShowProtocol(object sender, System.EventArgs e)
		{
			// With no detail element the protocol request is ignored silently.
			Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement toElement = GetElement();
			if(toElement != null)
			{
				toElement.ShowCalculationProtocol();
			}
		}

		#endregion

		#region Basic settings
		private void OnEnterGeoLength(object sender, System.EventArgs e)
		{
			// m_bGeoLengthEntered marks that the length field had focus, so OnLeaveEdit warns only after a real
			// edit of that field.
			this.m_bGeoLengthEntered = true;
		}

		private void OnLeaveGeoLength(object sender, System.EventArgs e)
		{
			this.m_bGeoLengthEntered = false;
		}

		/// <summary>
		/// Warns only when the field was entered, the length differs from the stored GeneLength by
		/// more than 0.0001, and CalcType is fValue. The message box has only an OK button and its
		/// result is not used.
		/// </summary>
		private void OnLeaveEdit(object sender, System.EventArgs e)
		{
			Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps;
			detailProps = GetPsiDetailProperties();
			if(detailProps == null)
			{
				return;
			}

			if(Math.Abs(mTextGeneLength.Value - (double)(detailProps.GeneLength)) > 0.0001 && m_bGeoLengthEntered)
			{
				if(detailProps.CalcType == Brivelin.PlugIns.PsiTherm.Elements.ePsiThermTypeOfCalculation.fValue)
				{
					System.Windows.Forms.DialogResult theDialogResult = System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString("WERTrecalc"), this.mGeneGroupBox.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
			// Clearing the flag on every path after the null check stops a later leave from
			// warning again without a new entry.
			this.m_bGeoLengthEntered = false;
		}

		private void OnBtnShowMesh(object sender, System.EventArgs e)
		{
		}
		#endregion

		private void OnCBTempDiffVar(object sender, System.EventArgs e)
		{
		}

		private void OnCBNoCondensation(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// When the function is locked, multi-temperature is switched off both in the properties
		/// and on the isotherm checkbox, and the sync is skipped. Otherwise the controls are
		/// synced.
		/// </summary>
		private void OnRBMultiTemps(object sender, System.EventArgs e)
		{
			if(IsValueCalculation())
			{
				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps = GetPsiDetailProperties();
				if(detailProps == null)
				{
					return;
				}

				detailProps.CalcWithMultiTemp = false;
				mCalculationIsotherm.Checked = false;

				return;
			}

			Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr8 = this.UpdateDialogData(true);
		}

		private void OnRBCalcMethods(object sender, System.EventArgs e)
		{
			Brivelin.CyGUI.Base.UpdateDialogDataResult unnamedr9 = this.UpdateDialogData(true);
		}

		private void OnCBCalcMethods(object sender, System.Windows.Forms.MouseEventArgs e)
		{
		}

		private void OnChangeCalcType(object sender, System.EventArgs e)
		{
			// Called only for its message side effect; the returned lock state is discarded.
			IsValueCalculation();
		}

		/// <summary>
		/// Any exception from the element lookup or the debug run is caught and dropped, so
		/// failures produce no message.
		/// </summary>
		private void OnDebugMeshAndTemperature(object sender, System.EventArgs e)
		{
			try
			{
				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement theDetailElement = GetElement();

				// mDebugMeshAndTemperature stays visible when there is no detail element and is hidden before the debug
				// run starts.
				if(theDetailElement == null)
				{
					mDebugMeshAndTemperature.Visible = true;
					return;
				}
				
				mDebugMeshAndTemperature.Visible = false;

				PsiTherm.DebugAdditionalRun(sender, e);
			}
			catch
			{}
		}

		private void OnButtonPictureSetting(object sender, System.EventArgs e)
		{
			// Picture settings open only when the function is not locked and the element has
			// PsiProps.
			if(!this.IsValueCalculation())
			{
				Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement thePsiDetailElement = this.GetElement();
				if (thePsiDetailElement == null || thePsiDetailElement.PsiProps == null)
				{
					return;
				}
				Brivelin.PlugIns.PsiTherm.Printout.PictureSettingPropertyController theExPageDialogController = new Brivelin.PlugIns.PsiTherm.Printout.PictureSettingPropertyController(thePsiDetailElement.PsiProps);
				theExPageDialogController.ShowSettingsDialog();
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The designer components are disposed only when disposing is true, while base.Dispose
			// runs in both cases.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
	}
	#endregion
}
