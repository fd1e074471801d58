/*
 * Lets the user edit a detail element's picture settings in a dialog and writes the edits back
 * only when confirmed or saved as standard. The constructor captures the detail's current settings
 * list. ShowSettingsDialog clones each entry, renders a normal preview and a works-variant preview
 * from the first clone, and opens the dialog. While the dialog is open, it raises events that this
 * class answers by rendering bitmaps or applying works settings. Edited values are copied back
 * onto the original entries that share the same BitmapType.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Forms.FuExport;
using Brivelin.CyCore;
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
    public class PictureSettingPropertyController
    {
        private PsiDetailProperties m_detailProps;
        private PsiDetailElement m_psiDetail;
        /// <summary>
        /// Entries owned by the detail properties; CopyDialogProperties overwrites their values in
        /// place.
        /// </summary>
        private List<PictureSettingProperties> m_currentPictureSettings = null;
        /// <summary>
        /// Clones that the dialog edits, rebuilt on every ShowSettingsDialog call so a cancelled
        /// dialog leaves the originals untouched.
        /// </summary>
        private List<PictureSettingProperties> m_dialogProperties;

        public PictureSettingPropertyController(PsiDetailProperties psiDetailProps)
        {
            m_detailProps = psiDetailProps;
            m_psiDetail = PsiTherm.GetMainControlElement();

            // With no detail properties the settings list stays null, and ShowSettingsDialog then
            // returns without opening anything.
            if (m_detailProps != null)
            {
                m_currentPictureSettings = m_detailProps.GetPictureSettingProperties();
            }
        }

        public void ShowSettingsDialog()
        {
            if ((m_psiDetail == null) || (m_detailProps == null) || (m_psiDetail.ParentView == null)
                || (m_currentPictureSettings == null))
            {
                return;
            }

            m_dialogProperties = new List<PictureSettingProperties>(m_currentPictureSettings.Count);
            foreach (PictureSettingProperties curProps in m_currentPictureSettings)
            {
                // Cloning keeps dialog edits away from the live settings until
                // CopyDialogProperties runs.
                m_dialogProperties.Add(curProps.Clone() as PictureSettingProperties);
            }

            int visibleIndex = 0;
            PictureSettingProperties visibleProps = m_dialogProperties[visibleIndex];
            Bitmap visibleBitmap = PsiExportController.CreatePictureFromSettings(visibleProps,
                m_psiDetail.ParentView);
            // The works preview uses its own clone, so ApplyWorksSettingsV71 does not alter the
            // entry the dialog edits.
            PictureSettingProperties worksProps = visibleProps.Clone() as PictureSettingProperties;
            worksProps.ApplyWorksSettingsV71();

            Bitmap worksBitmap = PsiExportController.CreatePictureFromSettings(worksProps,
                m_psiDetail.ParentView);

            PictureSettingPropertyDlg dlg = new PictureSettingPropertyDlg(m_dialogProperties, visibleIndex);
            dlg.RefreshBitmap(visibleBitmap);
            dlg.RefreshWorksBitmap(worksBitmap);
            dlg.OnPictureSettingChanged += new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnPictureSettingChanged);
            dlg.OnWorksPictureNeeded += new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnWorksPictureNeeded);
            dlg.OnApplyWorksSettings += new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnApplyWorksSettings);
            dlg.OnSaveStandard += new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnSaveStandard);

            PsiColorProperties defaultColorProps = new PsiColorProperties(typeof(PsiColorProperties), 0);

            DialogResult dr = dlg.ShowDialog(defaultColorProps);

            if (dr == DialogResult.OK)
            {
                CopyDialogProperties();
            }

            // Removal works with new delegate instances because delegates with the same target and
            // method compare equal.
            dlg.OnPictureSettingChanged -= new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnPictureSettingChanged);
            dlg.OnWorksPictureNeeded -= new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnWorksPictureNeeded);
            dlg.OnApplyWorksSettings -= new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnApplyWorksSettings);
            dlg.OnSaveStandard -= new EventHandler<PictureSettingPropertyEventArgs>(dlg_OnSaveStandard);
        }

        void dlg_OnSaveStandard(object sender, PictureSettingPropertyEventArgs e)
        {
            // Edits are copied onto the live settings before the defaults are saved, so they stay
            // applied even if the dialog is later cancelled.
            this.CopyDialogProperties();
            PsiTherm.SaveDetailDefaults(sender, null);
        }

        void dlg_OnWorksPictureNeeded(object sender, PictureSettingPropertyEventArgs e)
        {
            if (e != null)
            {
                if (e.Properties != null)
                {
                    if (m_psiDetail != null)
                    {
                        if (m_psiDetail.ParentView != null)
                        {
                            // Rendered from a clone so the dialog's own settings keep their
                            // values; the bitmap travels back to the dialog in the event args.
                            PictureSettingProperties worksProps = e.Properties.Clone() as PictureSettingProperties;
                            worksProps.ApplyWorksSettingsV71();

                            Bitmap worksBitmap = PsiExportController.CreatePictureFromSettings(worksProps,
                                m_psiDetail.ParentView);

                            e.TheBitmap = worksBitmap;
                        }
                    }
                }
            }
        }

        void dlg_OnApplyWorksSettings(object sender, PictureSettingPropertyEventArgs e)
        {
            if (e != null)
            {
                if (e.Properties != null)
                {
                    // Unlike the works preview, this changes the dialog's settings object itself.
                    e.Properties.ApplyWorksSettingsV71();
                }
            }
        }

        void dlg_OnPictureSettingChanged(object sender, PictureSettingPropertyEventArgs e)
        {
            if ((e.Properties == null) || (m_psiDetail == null) || (m_psiDetail.ParentView == null))
            {
                return;
            }

            Bitmap visibleBitmap = PsiExportController.CreatePictureFromSettings(e.Properties,
                m_psiDetail.ParentView);

            // A null render leaves whatever bitmap the args already held.
            if (visibleBitmap != null)
            {
                e.TheBitmap = visibleBitmap;
            }
        }

        /// <summary>
        /// Matches each dialog entry to the first live entry with the same BitmapType; dialog
        /// entries without a match are skipped. For example, with live [A, B] and clones [A', B'],
        /// A' is copied into A and B' into B.
        /// </summary>
        private void CopyDialogProperties()
        {
            foreach (PictureSettingProperties curDialogProperties in m_dialogProperties)
            {
                foreach (PictureSettingProperties curExistingSetting in m_currentPictureSettings)
                {
                    if (curExistingSetting.BitmapType == curDialogProperties.BitmapType)
                    {
                        curDialogProperties.CopyLocalValuesTo(curExistingSetting);
                        break;
                    }

                }
            }
        }
    }
}
