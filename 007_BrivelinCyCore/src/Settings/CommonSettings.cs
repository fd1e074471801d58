using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing.CustomHatches;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Settings, die nichts mit einem Dokument zu tun haben.
    /// Diese werden versucht, in der App.config unter den allgemeinen Settings aufzunehmen.
    /// Schlägt dies fehl, werden einmalig die Settings auf ihre Default-Werte gesetzt.
    /// Bei folgenden Programmstarts immer neu versucht zu lesen.
    /// </summary>

    public class CommonSettings : CyDialogData, ICyDialogDefaultsProvider
    {

        /// <summary>
        /// Recently used materials; entry 0 is the newest addition.
        /// </summary>
        private List<UsedMaterialItem> usedMaterials = new List<UsedMaterialItem>();

        /// <summary>
        /// Taken from DrawUtil at construction.
        /// </summary>
        private UsedCustomHatches usedHatches = DrawUtil.UsedCustomHatches;

        // CA-Settings
        private bool showLineWidth;

        private bool showGuides;

        /// <summary>
        /// Default 500 is used both here and as the fallback when reading from the configuration.
        /// </summary>
        private int maxCursorLineCount;


        /// <summary>
        /// Konstruktor
        /// </summary>

        public CommonSettings()
            : base()
        {
            this.showLineWidth = true;
            this.showGuides = true;
            this.maxCursorLineCount = 500;
        }

        public CommonSettings(CommonSettings source) :
            base(source)  // nullEx
        {
            // Only the three flag and count values are copied; the material list is not.
            source.CopyValues(this);
        }

        /// <summary>
        /// Shell sort in descending order of CntUsed; equal counts are not swapped, and an empty
        /// list does nothing.
        /// </summary>
        public static void SortMaterials( List<UsedMaterialItem> sortedList )
        {
            int n = sortedList.Count;

            for (int gap = n / 2; gap > 0; gap /= 2)
                for (int i = gap; i < n; i++)
                    for (int j = i - gap; j >= 0; j -= gap)
                    {
                        if (sortedList[j].CntUsed >= sortedList[j + gap].CntUsed)
                            break;

                        int nextGap = j + gap;
                        UsedMaterialItem temp = sortedList[j];
                        sortedList[j] = sortedList[nextGap];
                        sortedList[nextGap] = temp;
                    }
        }


        /// <summary>
        /// /// Fügt eine neue genutzte Materialbezeichnung in die Liste ein.
        /// </summary>
        /// <param name="name"></param>
        
        public void AddMaterialName(string name)
        {
            try
            {
                // An empty name is ignored; a null name throws and is swallowed by the catch.
                if (name.Length < 1)
                {
                    return;
                }
                UsedMaterialItem selectedItem = null;
                foreach (UsedMaterialItem usedItem in usedMaterials)
                {
                    // Names match ignoring case, so a differing spelling only raises the count.
                    if (string.Compare(usedItem.MatName, name, true) == 0)
                    { 
                      // Eintrag gefunden
                        selectedItem = usedItem;
                        break;
                    }
                }

                if (selectedItem != null)
                {
                    selectedItem.cntUsed++;
                }
                else
                {
                    // At 20 entries the least used of all entries is dropped; on a tie the later
                    // entry is chosen because of the <= test.
                    if (this.usedMaterials.Count >= 20)
                    {
                        UsedMaterialItem leastItem = this.usedMaterials[0];
                        for (int i = 1; i < this.usedMaterials.Count; i++)
                        {
                            if (this.usedMaterials[i].CntUsed <= leastItem.CntUsed)
                                leastItem = this.usedMaterials[i];
                        }
                        if (this.usedMaterials.Remove(leastItem))
                        {
                            // The new name goes in front with a count of 0.
                            this.usedMaterials.Insert(0, new UsedMaterialItem(name));
                        }
                    }
                    else
                    {
                        this.usedMaterials.Insert(0, new UsedMaterialItem(name));
                    }
                }

            }
            catch
            { } // ignore
        }
        
        /// <summary>
        /// /// Gets the used materials.
        /// </summary>
        /// <value>The used materials.</value>
        
        public List<UsedMaterialItem> UsedMaterials
        {
            get
            {
                return this.usedMaterials;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [show line width].
        /// </summary>
        /// <value><c>true</c> if [show line width]; otherwise, <c>false</c>.</value>
        
        public bool ShowLineWidth
        {
            get
            {
                return this.showLineWidth;
            }
            set
            {
                this.showLineWidth = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [show guides].
        /// </summary>
        /// <value><c>true</c> if [show guides]; otherwise, <c>false</c>.</value>
        
        public bool ShowGuides
        {
            get
            {
                return this.showGuides;
            }
            set
            {
                this.showGuides = value;
            }
        }
        public int MaxCursorLineCount
        {
            get
            {
                return this.maxCursorLineCount;
            }
            set
            {
                this.maxCursorLineCount = value;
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
            CommonSettings data = destination as CommonSettings;
            if (data == null)
            {
                return;
            }

            this.CopyValues(data);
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
            // Each value falls back to its constructor default when missing.
            this.showLineWidth = configCategory.GetValue<bool>(StringEnvironment.CONFIG_VALUE_COMMON_SHOWLINEWIDTH, true);
            // ShowGuides is stored under the SHOWBACKGROUND key; readers and writers must use the
            // same key.
            this.showGuides = configCategory.GetValue<bool>(StringEnvironment.CONFIG_VALUE_COMMON_SHOWBACKGROUND, true);
            this.maxCursorLineCount = configCategory.GetValue<int>(StringEnvironment.CONFIG_VALUE_COMMON_LINECOUNT,500);

            // +++++++++++++++++++++++++++++++++++++ Neu genutzte Materialien auslesen
            for (int i = 20; i >= 1; i--)
            {
                string key = StringEnvironment.CONFIG_VALUE_COMMON_USEDMATERIAL + i.ToString();
                string value = configCategory.GetValue<string>(key, "");
                if (value != null)
                {
                    // Values of a single character are skipped, not just empty ones.
                    if (value.Length > 1)
                    {
                        // Names are added to the shared settings object, not necessarily to this
                        // instance.
                        Application.Settings.Common.AddMaterialName(value);
                    }
                }
            }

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

            configCategory.SetValue(StringEnvironment.CONFIG_VALUE_COMMON_SHOWLINEWIDTH, this.showLineWidth);
            configCategory.SetValue(StringEnvironment.CONFIG_VALUE_COMMON_SHOWBACKGROUND, this.showGuides);
            configCategory.SetValue(StringEnvironment.CONFIG_VALUE_COMMON_LINECOUNT, this.maxCursorLineCount);

            // neu genutzte Materialien speichern
            for (int i = 1; i <= this.usedMaterials.Count; i++)
            {
                string key = StringEnvironment.CONFIG_VALUE_COMMON_USEDMATERIAL + i.ToString();
                configCategory.SetValue(key, this.usedMaterials[i-1]);
            }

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
            return new CommonSettings(this);
        }

        #endregion

        #region Sonstige Private Methoden

        private void CopyValues(CommonSettings settings)
        {
            settings.showLineWidth = this.showLineWidth;
            settings.showGuides = this.showGuides;
            settings.maxCursorLineCount = this.maxCursorLineCount;
        }

        #endregion
    }
}
