using System;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Settings, die nichts mit einem Dokument zu tun haben.
    /// Diese werden versucht, in der App.config unter den allgemeinen Settings aufzunehmen.
    /// Schlägt dies fehl, werden einmalig die Settings auf ihre Default-Werte gesetzt.
    /// Bei folgenden Programmstarts immer neu versucht zu lesen.
    /// </summary>

    public class GeneralSettings : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        // CA-Settings
        private bool useWindowsFileDialog;

        /// <summary>
        /// Konstruktor
        /// </summary>

        public GeneralSettings()
            : base()
        {
        }

        /// <summary>
        /// base(source) runs before source is used, so a null source fails in the base constructor.
        /// </summary>
        public GeneralSettings(GeneralSettings source) :
            base(source)  // nullEx
        {
            source.CopyValues(this);
        }

        /// <summary>
        /// Gets or sets a value indicating whether the Windows file dialog is used.
        /// </summary>
        /// <value><c>true</c> if the Windows file dialog is used; otherwise, <c>false</c>.</value>
        
        public bool UseWindowsFileDialog
        {
            get
            {
                return this.useWindowsFileDialog;
            }
            set
            {
                this.useWindowsFileDialog = value;
            }
        }

        #region CyDialogData Members

        /// <summary>
        /// Copies the values to.
        /// </summary>
        /// <param name="destination">The destination.</param>

        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException(StringEnvironment.ARGNULL_TARGET);
            }
            if (destination == this)
            {
                return;
            }
            GeneralSettings data = destination as GeneralSettings;
            if (data == null)
            {
                return;
            }

            this.CopyValues(data);
        }

        #endregion

        #region ICyDialogPageProvider Members
        
        /// <summary>
        /// The page is bound to this instance, so changes on the page are written into it.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            if (args == null)
            {
                return false;
            }

            GeneralSettingsPage page = new GeneralSettingsPage();
            page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap(StringEnvironment.BITMAPRESOURCE_BMP_GENERALSETTINGS);
            page.TreeImage = null;
            

            // The page is placed under the parent node when there is one, otherwise at the top
            // level.
            if (args.ParentPageNode != null)
            {
                args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                CyPageNode pageNode = args.PageContainer.PageNodes.Add(page);
            }
            return true;
        }

        #endregion

        #region ICyDialogDefaults Members

        /// <summary>
        /// Reads the defaults.
        /// </summary>
        /// <param name="eventArgs">The event args.</param>
        /// <returns></returns>

        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory == null)
           {
                return false;
            }
           // Defaults to false when the key is missing.
           this.useWindowsFileDialog = configCategory.GetValue<bool>(StringEnvironment.CONFIG_VALUE_GENERAL_USEWINDOWSFILEDIALOG, false);
            return true;
        }

        /// <summary>
        /// Writes the defaults.
        /// </summary>
        /// <param name="eventArgs">The event args.</param>
        /// <returns></returns>
        
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory == null)
            {
               return false;
            }

           configCategory.SetValue(StringEnvironment.CONFIG_VALUE_GENERAL_USEWINDOWSFILEDIALOG, this.useWindowsFileDialog);
            // The return value is whether the configuration could be saved.
            return configCategory.Configuration.PersistChanges();
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns></returns>
        
        public override object Clone()
        {
            return new GeneralSettings(this);
        }

        #endregion

        #region Sonstige Private Methoden
        
        private void CopyValues(GeneralSettings settings)
        {
            // The one setting of this class; a new field must also be copied here or clones lose
            // it.
            settings.useWindowsFileDialog = this.useWindowsFileDialog;
        }
        #endregion
    }
}
