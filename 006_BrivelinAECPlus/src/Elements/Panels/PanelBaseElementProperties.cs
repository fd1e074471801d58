/*
 * Holds the settings of a panel element on top of AECNcNodeElementProperties. One is a
 * cross-section type string that is serialized, copied and read and written as a dialog default.
 * The other two are info texts stored as NC attributes on the node reached through Bough, not in
 * this object. The constructor sets a size of 0.015 by 1.25 by 2.5 and a localized name. Loading
 * accepts a stream without the cross-section entry, and CheckThicknessBH checks a minimum
 * thickness for a given type key.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Infragistics.Win;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyAEC.Materials;

namespace Brivelin.AECPlus.Elements.Panels
{
    /// <summary>
    /// Only crossSectionType is persisted by this class; the two info texts are not part of its
    /// serialized fields.
    /// </summary>
    [Serializable]
    public class PanelBaseElementProperties : AECNcNodeElementProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        // The NC attributes of the panel's top and bottom info (set and read here only).
        private const string PANEL_INFO_TOP_ATTRIBUTE = "PANEL_INFO_TOP_ATTRIBUTE";
        private const string PANEL_INFO_BTM_ATTRIBUTE = "PANEL_INFO_BTM_ATTRIBUTE";
        /// <summary>
        /// Empty is the value used whenever loading or ReadDefaults finds no stored type.
        /// </summary>
        private string crossSectionType = "";

        public PanelBaseElementProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
            : base(baseObjectType, subType, createDefaultMaterials)
        {
            // Height, Width and Length come from the base class; because they are assigned after
            // the base constructor, these values replace whatever it set.
            Height = 0.015;
            Width = 1.25;
            Length = 2.5;
            Name = ResourceHelper.GetString("ELEMENT_NAME_PLATEWORK_TRAPEZPLATE"); //$NON-NLS-1$
        }

        public PanelBaseElementProperties(PanelBaseElementProperties source)
            : base(source)
        {
            // CopyValuesFrom is virtual, so the override of the most derived type runs here and
            // copies crossSectionType along with the base members.
            CopyValuesFrom(source);
        }

        #region SERIALIZATION
        protected PanelBaseElementProperties(SerializationInfo info, StreamingContext context)
        : base(info, context)
        {
            // Unlike the drilling properties, a missing or unreadable mCrossSectionType entry does
            // not fail the load: the exception is caught and the type becomes empty.
            try
            {
                crossSectionType = (string)info.GetValue("mCrossSectionType", typeof(string)); //$NON-NLS-1$
            }
            catch
            {
                crossSectionType = "";
            }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // The key mCrossSectionType differs from the field name and must match the one read in
            // the serialization constructor and used for the defaults.
            info.AddValue("mCrossSectionType", this.crossSectionType); //$NON-NLS-1$
        }

        #endregion

        #region ICloneable Members

        public override object Clone()
        {
            return new PanelBaseElementProperties(this);
        }
        #endregion

        #region ICyDialogPageProvider Members

        /*----------------------------------------------------------------------
      * AddDialogPages
      *--------------------------------------------------------------------*/
        /// <summary>
        /// Fügt Seiten zum Dialog 
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // No page of its own: only the adding and added events fire, and true is always
            // returned.
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(eventArgs);
            FireAddedDialogPages(eventArgs);

            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// With no category the type is unchanged and false is returned; otherwise a missing option
        /// or null value clears the type to empty instead of keeping it.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.ReadDefaults(eventArgs);

            bool returnVal = true;

            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory != null)
            {
                // Cross section type
                crossSectionType = ReadDoubleValue(configCategory, "mCrossSectionType"); //$NON-NLS-1$
            }
            else
                returnVal = false;

            return returnVal;

        }

        /// <summary>
        /// Returns the option value cast to string, or empty when the option or its value is
        /// missing; a non-string value makes the cast throw, which is logged and also gives empty.
        /// </summary>
        private string ReadDoubleValue(CyConfigCategory configCategory, string propertyName)
        {
            try
            {
                CyConfigOption option = configCategory.Options[propertyName];
                if (option != null)
                {
                    if (option.Value != null)
                        return (string)option.Value;
                }
                return "";
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);

                return "";
            }
        }

        /// <summary>
        /// Writes crossSectionType under the key ReadDefaults reads; the return value is false only
        /// for a missing category, whatever WriteDoubleValue reports.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool baseResult = base.WriteDefaults(eventArgs);

            bool returnVal = true;

            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory != null)
            {
                // Cross section type
                bool baseResult1 = this.WriteDoubleValue(configCategory, "mCrossSectionType", crossSectionType);
            }
            else
                returnVal = false;

            return returnVal;
        }

        /// <summary>
        /// True only when an option was found or created and the value assigned; a null option
        /// gives false, and any exception is logged and gives false.
        /// </summary>
        private bool WriteDoubleValue(CyConfigCategory configCategory, string propertyName, string val)
        {
            try
            {
                // The second argument asks the options collection to create the entry if absent;
                // the value is then written to it.
                CyConfigOption option = configCategory.Options[propertyName, true];
                if (option != null)
                {
                    option.Value = val;
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);

                return false;
            }
        }
        #endregion

        #region Internal Functions

        /// <summary>
        /// Destination first, source second, matching the calls in CopyValuesTo and CopyValuesFrom
        /// below.
        /// </summary>
        private static void CopyValuesTo(PanelBaseElementProperties thisProps, PanelBaseElementProperties source)
        {
            // fill member variables from source object
            thisProps.crossSectionType = source.crossSectionType;
        }

        #endregion

        #region ICyDialogData Members

        /// <summary>
        /// All checks run before any copy, so a wrong-typed destination is left untouched; base
        /// members are copied before crossSectionType.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination"); //$NON-NLS-1$

            if (destination == this)
                return;

            PanelBaseElementProperties d = destination as PanelBaseElementProperties;
            if (d == null)
                throw new BaseArgumentException("ArgumentException_TypeMismatch", "destination"); //$NON-NLS-1$ //$NON-NLS-2$

            // let base class copy its values to destination
            base.CopyValuesTo(destination);

            // fill member variables to destination object 
            CopyValuesTo(d, this);
        }

        /// <summary>
        /// Mirror of CopyValuesTo that pulls from source, with the same checks before any field
        /// changes.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source"); //$NON-NLS-1$

            if (source == this)
                return;

            PanelBaseElementProperties s = source as PanelBaseElementProperties;
            if (s == null)
                throw new BaseArgumentException("ArgumentException_TypeMismatch", "source"); //$NON-NLS-1$ //$NON-NLS-2$

            // let base class copy the source's members
            base.CopyValuesFrom(source);

            // fill member variables from source object
            CopyValuesTo(this, s);
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Minimum thickness per type key, bounds inclusive: BH22 needs at least 0.138, BH18 0.21
        /// and BH20 0.166, and any other key, empty included, passes. For example thickness 0.2
        /// fails for strCrossSectionTypeBH18, yet passes for strCrossSectionTypeBH22 because 0.2 is
        /// at least 0.138.
        /// </summary>
        public bool CheckThicknessBH(string type, double thickness)
        {
            //wenn Thickness zu klein, nicht akzeptieren
            if (type == "strCrossSectionTypeBH22")
            {
                if (thickness >= 0.138)
                {
                    return true;
                }
                return false;
            }
            else
                if (type == "strCrossSectionTypeBH18")
                {
                    if (thickness >= 0.21)
                    {
                        return true;
                    }
                    return false;
                }
                else
                    if (type == "strCrossSectionTypeBH20")
                    {
                        if (thickness >= 0.166)
                        {
                            return true;
                        }
                        return false;
                    }
            return true;
        }

        #endregion

        #region Properties
        /*----------------------------------------------------------------------
         * Crosssectiontype
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert den Querschnitttyp
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strCrossSectionType", AssignablePropertyType.CyGUIDialogControlTag)]//$NON-NLS-1$
        public string CrossSectionType
        {
            get { return crossSectionType; }
            set { crossSectionType = value; }
        }

        /*----------------------------------------------------------------------
         * PageInfoTop
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die PageInfoTop Information
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strPageInfoTop", AssignablePropertyType.CyGUIDialogControlTag)]//$NON-NLS-1$
        public string PageInfoTop
        {
            // Looks the attribute up on the node each time; a missing attribute reads as empty, so
            // an unset text and an empty text look the same.
            get
            {
                NcAttribute a = this.Bough.Attributes.Find(PANEL_INFO_TOP_ATTRIBUTE);
                if (a == null)
                    return string.Empty;
                else
                    return a.mVal;
            }
            set
            {
                // The value is stored on the node, not in this object, so neither GetObjectData
                // nor CopyValuesTo here carries it.
                this.Bough.Attributes.SetValue(PANEL_INFO_TOP_ATTRIBUTE, value, true);
            }
        }

        /*----------------------------------------------------------------------
        * PageInfoBtm
        *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die PageInfoBtm Information
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strPageInfoBtm", AssignablePropertyType.CyGUIDialogControlTag)]//$NON-NLS-1$
        public string PageInfoBtm
        {
            get
            {
                // Same scheme as PageInfoTop, under the bottom attribute key.
                NcAttribute a = this.Bough.Attributes.Find(PANEL_INFO_BTM_ATTRIBUTE);
                if (a == null)
                    return string.Empty;
                else
                    return a.mVal;
            }
            // Writes through to the node's attributes, just like the PageInfoTop setter.
            set { this.Bough.Attributes.SetValue(PANEL_INFO_BTM_ATTRIBUTE, value, true); }
        }
        #endregion
    }
}
