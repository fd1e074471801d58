/*
 * Edits the properties of one boundary condition, held in Data as a BoundaryPropertries, on a
 * dialog page. BoundaryElementPage_Load snapshots the incoming values into oldData.
 * OnInitDialogPage fills the combo box and a parallel list with the table entries that match the
 * boundary's type family. UpdateDialogData moves values between props.Data and the controls in
 * either direction and sets which controls may be edited. The combo selection and the three
 * buttons change props and then call UpdateDialogData to redraw, and on finishing the current
 * values are compared with the snapshot to set NewCalculationIsNecessary.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.AECPlus.Tools;

namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
    public partial class BoundaryElementPage : CyUserDialogPage
    {
        /// <summary>
        /// Filtered table entries, kept index for index with comboBox1.Items, so a combo index (and
        /// props.TableIndex) picks the same entry here; both are cleared and refilled together.
        /// </summary>
        private List<Boundary4108Entry> list = new List<Boundary4108Entry>();
        /// <summary>
        /// Compares the edited props against the oldData snapshot taken in
        /// BoundaryElementPage_Load, so the flag reflects only changes made during this dialog
        /// session.
        /// </summary>
        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            BoundaryPropertries prop = this.Data as BoundaryPropertries;
            if (prop != null)
                prop.NewCalculationIsNecessary = prop.GetNewCalculationIsNecessary(oldData);
            base.OnFinishingDialogPage(sender, e);
        }

        /// <summary>
        /// Placeholder snapshot; its constructor values are overwritten by CopyValuesFrom in
        /// BoundaryElementPage_Load before OnFinishingDialogPage reads it.
        /// </summary>
        private BoundaryPropertries oldData = new BoundaryPropertries(typeof(BoundaryElement), 0, BoundaryType.free);
        /// <summary>
        /// Fetched lazily from PsiTherm.GetMainControlElement on the first UpdateDialogData or
        /// temperature-adjust click; it supplies the climatic inside and outside temperatures.
        /// </summary>
        private PsiDetailElement psiProps = null;

        /// <summary>
        /// Ereignis, welches aufgerufen wird, wenn der neue Dialog geladen wird.
        /// Die Daten werden in die Kopie übertragen.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BoundaryElementPage_Load(object sender, EventArgs e)
        {
            BoundaryPropertries prop = this.Data as BoundaryPropertries;
            if (prop == null)
                return;
            // Clearing the flag before the snapshot means a page opened and closed without edits
            // leaves it false.
            prop.NewCalculationIsNecessary = false;
            this.oldData.CopyValuesFrom(prop);
        }
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            try
            {
                BoundaryPropertries prop = this.Data as BoundaryPropertries;
                if (prop == null)
                    return;
                list.Clear();
                this.comboBox1.Items.Clear();

                // Filter by family: inside and insideFree boundaries see inside entries, outside
                // and outsideFree see outside entries, and any other type sees earth,
                // earthUnsteadywise and adiabat entries.
                foreach (Boundary4108Entry en in PsiTherm.Boundary4108Table.list)
                {
                    switch (prop.BoundType)
                    {
                        case BoundaryType.inside:
                        case BoundaryType.insideFree:
                            if (en.type == BoundaryType.inside || en.type == BoundaryType.insideFree)
                            {
                                this.comboBox1.Items.Add(en.name);
                                list.Add(en);
                            }
                            break;
                        case BoundaryType.outside:
                        case BoundaryType.outsideFree:
                            if (en.type == BoundaryType.outside || en.type == BoundaryType.outsideFree)
                            {
                                this.comboBox1.Items.Add(en.name);
                                list.Add(en);
                            }
                            break;
                        default:
                            if (en.type == BoundaryType.earth ||
                                en.type == BoundaryType.earthUnsteadywise ||
                                en.type == BoundaryType.adiabat)
                            {
                                this.comboBox1.Items.Add(en.name);
                                list.Add(en);
                            }
                            break;
                     }

                }
                // props.TableIndex indexes the filtered list, not Boundary4108Table.list; an
                // out-of-range index throws into the empty catch and base.OnInitDialogPage still
                // runs. Setting SelectedIndex fires comboBox1_SelectedIndexChanged, which does
                // nothing because the index equals TableIndex.
                comboBox1.SelectedIndex = prop.TableIndex;
                // Only the type is taken from the entry here; the other values in props.Data stay
                // as they were.
                prop.Data.type = list[prop.TableIndex].type;
            }
            catch
            {
            }
            base.OnInitDialogPage(sender, e);
        }
        /// <summary>
        /// Übertragen der Daten
        /// </summary>
        /// <param name="updateDialogData">Wenn true, bedeutet dies, daß die UI-Daten aktualisiert werden sollen.
        /// Normalerweise wird Update bei einem Neuladen von UI aufgerufen, und zur Aktualisierung
        /// von UI müssen die Daten übertragen werden</param>
        /// <returns></returns>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // With updateDialogData false, values flow from props into the controls and the result
            // is Update; with true, control values are written back into props and the result is
            // Modified. Any exception resets the guard flag, logs the stack trace and returns
            // None.
            try
            {
                // Guard set while the controls are being filled, so change events raised by those
                // assignments do not start a nested update.
                if (this.updatingDialogData)
                    return UpdateDialogDataResult.None;

                BoundaryPropertries props = this.Data as BoundaryPropertries;
                if (props == null)
                    return UpdateDialogDataResult.Disable;


                if (psiProps == null)
                {
                    psiProps = PsiTherm.GetMainControlElement();
                }

                UpdateDialogDataResult result = UpdateDialogDataResult.None;

                if (!updateDialogData)
                {
                    this.updatingDialogData = true;
                    this.colorLabel.Appearance.BackColor = props.Data.color;
                    this.textBox5.Text = props.Data.name2;
                    this.batiNumericBox3.Value = props.Data.psiTemp;
                    this.batiNumericBox2.Value = props.Data.psiRs;
                    this.batiNumericBox1.Value = props.Data.fTemp;
                    this.batiNumericBox4.Value = props.Data.fRs;
                    this.ultraCheckEditor2.Checked = props.TakeFx;

                    // All four boxes are enabled first; the switch below toggles only Editable, so
                    // Enabled stays true in every case.
                    this.batiNumericBox1.Enabled = true;
                    this.batiNumericBox2.Enabled = true;
                    this.batiNumericBox3.Enabled = true;
                    this.batiNumericBox4.Enabled = true;

                    comboBox1.SelectedIndex = props.TableIndex;

                    // Table types inside, outside and earth lock the four values and the color
                    // button; adiabat allows only the color; any other type allows editing all
                    // four.
                    switch (props.Data.type)
                    {
                        case BoundaryType.inside:
                        case BoundaryType.outside:
                        case BoundaryType.earth:
                            this.ultraButton1.Enabled = false;
                            this.batiNumericBox1.Editable =
                                this.batiNumericBox2.Editable =
                                this.batiNumericBox3.Editable =
                                this.batiNumericBox4.Editable = false;
                            break;
                        case BoundaryType.adiabat:
                            this.ultraButton1.Enabled = true;
                            this.batiNumericBox1.Editable =
                                this.batiNumericBox2.Editable =
                                this.batiNumericBox3.Editable =
                                this.batiNumericBox4.Editable = false;
                            break;
                        default:
                            this.ultraButton1.Enabled = true;
                            this.batiNumericBox1.Editable =
                                this.batiNumericBox2.Editable =
                                this.batiNumericBox3.Editable =
                                this.batiNumericBox4.Editable = true;
                            break;
                    }
                    // elastischen Faktor - Einfluss beachten
                    if (this.batiNumericBox3.Editable &&
                        props.FactorFx < 0.99999)
                        this.batiNumericBox3.Editable = false;

                    // Adiabat boundaries hide both value group boxes; all other types show them.
                    bool b = props.Data.type == BoundaryType.adiabat ? false : true;

                    this.ultraGroupBox2.Visible = b;
                    this.ultraGroupBox3.Visible = b;
                    this.ultraCheckEditor1.Checked =
                        props.WithCustomizeLettering;

                    result = UpdateDialogDataResult.Update;
                }
                else
                {
                    props.Data.color = this.colorLabel.Appearance.BackColor;
                    props.Data.name2 = this.textBox5.Text;
                    props.Data.psiTemp = this.batiNumericBox3.Value;
                    props.Data.psiRs = this.batiNumericBox2.Value;
                    props.Data.fTemp = this.batiNumericBox1.Value;
                    props.Data.fRs = this.batiNumericBox4.Value;
                    props.TakeFx = this.ultraCheckEditor2.Checked;

                    // Factor = (ti - tsi) / (ti - to), capped at 1.0 and replaced by 0.01 below
                    // zero. Example: ti 20, to -5, tsi 15 gives 5/25 = 0.2; tsi 25 gives -0.2,
                    // stored as 0.01; tsi -10 gives 1.2, stored as 1.0. If ti and to differ by
                    // 0.01 or less the division is skipped and FactorFx and FxIndex keep their
                    // previous values.
                    if (props.TakeFx)
                    {
                        double tiKli = psiProps.PsiProps.CalcClimaticInsideTemperature;
                        double toKli = psiProps.PsiProps.CalcClimaticOutsideTemperature;

                        double tikToKDiff = tiKli - toKli;
                        double tsi = props.Data.psiTemp;
                        // elastischen Faktoreinfluss
                        if (Math.Abs(tikToKDiff) > 0.01) // annähernd 0.0
                        {
                            double factorFx = (tiKli - tsi) / tikToKDiff;
                            if (factorFx > 1.0)
                                factorFx = 1.0;
                            if (factorFx < 0.0)
                                factorFx = 0.01;
                            props.FactorFx = factorFx;
                            props.FxIndex = 0;
                        }
                    }
                    else
                    {
                        // Without the option the factor is neutral; a factor of 1.0 keeps
                        // batiNumericBox3 editable on the next refresh.
                        props.FactorFx = 1.0;
                        props.FxIndex = 0;
                    }


                    props.WithCustomizeLettering = ultraCheckEditor1.Checked;

                    result = UpdateDialogDataResult.Modified;
                }

                // Runs after either direction, so for any type not listed TakeFx is forced to
                // false, overriding the checkbox value read above.
                switch (props.Data.type)
                {
                    case BoundaryType.outside:
                    case BoundaryType.free:
                    case BoundaryType.earth:
                    case BoundaryType.outsideFree:
                        this.ultraButton4.Visible = true;
                        this.ultraCheckEditor2.Visible = true;
                        break;
                    default:
                        this.ultraButton4.Visible = false;
                        this.ultraCheckEditor2.Visible = false;
                        props.TakeFx = false;
                        break;

                }

                // The lettering settings button follows the stored flag, not the checkbox, so it
                // changes only after a write-back.
                this.ultraButton3.Enabled = props.WithCustomizeLettering;

                this.updatingDialogData = false;
                return result;
            }
            catch (Exception ex)
            {
                this.updatingDialogData = false;
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return UpdateDialogDataResult.None;
            }
        }



        private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                BoundaryPropertries props = this.Data as BoundaryPropertries;
                if (props == null)
                    return;

                // Skips programmatic sets that match the stored index, such as the one in
                // UpdateDialogData, which prevents recursion. A new entry resets FactorFx to 1.0,
                // copies the entry's values over props.Data, redraws the controls and notifies the
                // host that the page changed.
                if (comboBox1.SelectedIndex != props.TableIndex)
                {
                    props.FactorFx = 1.0;
                    props.TableIndex = comboBox1.SelectedIndex;
                    props.Data.CopyValuesFrom(list[this.comboBox1.SelectedIndex]);
                    this.UpdateDialogData(false);
                    this.OnDialogPageChanged(sender, e);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void ultraButton1_Click(object sender, EventArgs e)
        {
            try
            {
                // The colour picker starts from the current swatch; on OK the new colour is
                // written into props together with all other control values through
                // UpdateDialogData(true). Cancel leaves everything unchanged.
                this.colorDialog1.Color = this.colorLabel.Appearance.BackColor;
                if (this.colorDialog1.ShowDialog(this) != DialogResult.OK)
                    return;
                this.colorLabel.Appearance.BackColor = this.colorDialog1.Color;
                this.UpdateDialogData(true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void ultraButton4_Click(object sender, EventArgs e)
        {
            try
            {
                BoundaryPropertries props = this.Data as BoundaryPropertries;
                if (props == null)
                    return;

                if (psiProps == null)
                {
                    psiProps = PsiTherm.GetMainControlElement();
                }


                // The using covers only the if statement, so the dialog is disposed after its
                // result is applied. On OK the adjusted temperature, factor and factor index are
                // taken over, TakeFx is switched on, and the controls are redrawn from props.
                using (PsiAdjustTemperatureDlg dlg = new PsiAdjustTemperatureDlg(props, psiProps.PsiProps))
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    props.Data.psiTemp = dlg.BoundProps.PsiTemp;
                    props.FactorFx = dlg.BoundProps.FactorFx;
                    props.FxIndex = dlg.BoundProps.FxIndex;
                    props.TakeFx = true;
                    this.UpdateDialogData(false);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void ultraButton3_Click(object sender, EventArgs e)
        {
            try
            {
                BoundaryPropertries props = this.Data as BoundaryPropertries;
                if (props == null)
                    return;

                // The dialog is filled from and written back into the same LetteringProps object,
                // and the write-back happens only when the user confirms with OK.
                using (BoundaryDrawPropsDlg dlg = new BoundaryDrawPropsDlg())
                {
                    dlg.SetValuesToDialog(props.LetteringProps);

                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        dlg.GetValuesFromDialog(props.LetteringProps);
                        this.UpdateDialogData(false);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

    }
}
