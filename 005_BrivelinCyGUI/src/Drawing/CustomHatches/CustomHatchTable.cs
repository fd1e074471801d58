using System;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    /// <summary>
    /// CustomHatchTable based on DrawColorTable and the structure is called DrawCustomHatch
    /// </summary>
    [NineRays.Obfuscator.NotObfuscate]
    public class CustomHatchTable : ICloneable
    {
        #region Constructor

        public CustomHatchTable()
            : this(string.Empty)
        {
        }

        public CustomHatchTable(string groupName)
        {
            this.groupName = groupName;
            this.childTables = new BaseList<CustomHatchTable>();
            this.templates = new CustomHatchTemplates();
        }

        /// <summary>
        /// Copies the templates object of the source, so edits to the templates of the clone
        /// do not show in the original.
        /// </summary>
        private CustomHatchTable(CustomHatchTable source)
        {
            try
            {
                this.groupName = source.groupName;
                this.templates = (CustomHatchTemplates)source.templates.Clone();

                if (childTables == null)
                {
                    childTables = new BaseList<CustomHatchTable>();
                }
                childTables.CopyValuesFrom(source.childTables);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, CyUtil.LoggingType.Error);
            }
        }

        #endregion

        #region Serialization of Configuration

        /// <summary>
        /// WriteDefaults - writes all values of the current object to the ConfigCategory supplied
        /// in eventArgs (optionally a sub category is created according the PrefixIndex values)
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns>true when all settings were successfully written, otherwise false</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory config = eventArgs.ConfigCategory;
                if (GlobalConfig.IsEmbeddedCategory(config, this))
                {
                    config = GlobalConfig.CreateSubCategory(config, this);
                }

                //Customhatch Templates
                CyDialogDefaultsEventArgs templatesArgs = new CyDialogDefaultsEventArgs();
                // Creates the templates subcategory if it is missing. ReadDefaults only looks it
                // up and skips it when it is not there.
                templatesArgs.ConfigCategory = config.Categories[A.KQ.L(22101), true];

                if (templatesArgs.ConfigCategory != null)
                {
                    templates.WriteDefaults(templatesArgs);
                }

                //Group (Customhatch collection) - for future use
                return config.Configuration.PersistChanges();

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// ReadDefaults - reads all config settings from the supplied eventArgs (the ConfigCategory is
        /// passed by the event subscriber to the conf eventArgs) and sets all properties accordingly
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory config = eventArgs.ConfigCategory;
                if (GlobalConfig.IsEmbeddedCategory(config, this))
                {
                    config = GlobalConfig.CreateSubCategory(config, this);
                }

                //CustomHatch Templates
                CyDialogDefaultsEventArgs templatesArgs = new CyDialogDefaultsEventArgs();
                templatesArgs.ConfigCategory = config.Categories[A.KQ.L(22101)];

                bool result = true;
                if (templatesArgs.ConfigCategory != null)
                {
                    result = templates.ReadDefaults(templatesArgs);
                }

                //Group (Customhatch collection) - for future use

                return result;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        #endregion Serialization

        #region ICloneable Members

        public object Clone()
        {
            return new CustomHatchTable(this);
        }

        public void CopyValuesTo(CustomHatchTable des)
        {
            try
            {
                des.groupName = this.groupName;
                des.templates = (CustomHatchTemplates)this.templates.Clone();

                // Checks this table's childTables, but copies into des.childTables, so a
                // destination without a list of its own throws. The exception is logged and
                // swallowed after the name and templates have already been copied.
                if (childTables == null)
                {
                    childTables = new BaseList<CustomHatchTable>();
                }
                des.childTables.CopyValuesFrom(this.childTables);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, CyUtil.LoggingType.Error);
            }
        }

        public void CopyValuesFrom(CustomHatchTable source)
        {
            source.CopyValuesTo(this);
        }

        #endregion
    } 
}
