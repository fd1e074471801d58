/*
 * Holds a roof style's cladding settings as plain fields and moves them three ways: through binary
 * serialization, where GetObjectData writes one key per field and the protected constructor reads
 * the same keys back; through dialog defaults, where ReadDefaults and WriteDefaults map each field
 * to an option of the "RoofCladding" sub-category of the given configuration category; and by
 * Clone. The same key strings serve serialization and configuration, so changing a name means
 * changing it in the constructor, GetObjectData, ReadDefaults and WriteDefaults together. The
 * field initializers are the starting values of a new object and stay in place for every option a
 * configuration does not supply.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// Cladding settings of a roof style: cladding thickness, internal cladding, gutters, ridge
    /// tiles and valley flashings. Lengths are in metres.
    /// </summary>
    [Serializable]
    public class RoofCladdingProperties : ISerializable, ICyDialogDefaultsProvider
    {
        #region Variables Definition

        /// <summary>
        /// Starting values for a new object. ReadDefaults keeps them for any option the
        /// configuration lacks, and the deserializing constructor overwrites every one of them.
        /// </summary>
        private double mCladdingThickness = 0.05;
        private double mInternalDistance = 0.0;
        private double mInternalThickness = 0.0;
        private bool mWithGuttering = true;
        private double mGutterDiameter = 0.15;
        private double mGutterOffset = 0.0;
        private double mGutterOverhang = 0.0;
        private bool mWithRidgeTiles = true;
        private double mRidgeTilesDiameter = 0.25;
        private bool mWithValleyFlashing = true;
        /// <summary>
        /// Valley flashing defaults: 0.3 wide and 0.002 thick, which is 30 cm and 2 mm in metres.
        /// </summary>
        private double mValleyFlushingWidth = 0.3;
        private double mValleyFlushingThickness = 0.002;
        private double mValleyFlushingOffset = 0.0;

        #endregion

        #region Constructor Methods

        /// <summary>
        /// Leaves every field at its initializer, so a new object starts with cladding 0.05 thick,
        /// gutters and ridge tiles on, and no internal cladding.
        /// </summary>
        public RoofCladdingProperties()
        {
        }

        /// <summary>
        /// Reads the keys written by GetObjectData; every key must exist in the stream.
        /// </summary>
        protected RoofCladdingProperties(SerializationInfo info, StreamingContext context)
        {
            // Values are looked up by name, so their order does not matter. Each string must equal
            // its key in GetObjectData, or GetDouble or GetBoolean throws a SerializationException
            // when the stream is read.
            mCladdingThickness = info.GetDouble("CladdingThickness");
            mInternalDistance = info.GetDouble("InternalDistance");
            mInternalThickness = info.GetDouble("InternalThickness");
            mWithGuttering = info.GetBoolean("WithGuttering");
            mGutterDiameter = info.GetDouble("GutterDiameter");
            mGutterOffset = info.GetDouble("GutterOffset");
            mGutterOverhang = info.GetDouble("GutterOverhang");
            mWithRidgeTiles = info.GetBoolean("WithRidgeTiles");
            mRidgeTilesDiameter = info.GetDouble("RidgeTilesDiameter");
            mWithValleyFlashing = info.GetBoolean("WithValleyFlashing");
            mValleyFlushingWidth = info.GetDouble("ValleyFlushingWidth");
            mValleyFlushingThickness = info.GetDouble("ValleyFlushingThickness");
            mValleyFlushingOffset = info.GetDouble("ValleyFlushingOffset");
        }

        #endregion

        /// <summary>
        /// A copy of all values; every member is a value, so the copy shares nothing.
        /// </summary>
        public object Clone()
        {
            // MemberwiseClone keeps the runtime type, so a subclass instance clones as that
            // subclass; callers cast the returned object back.
            return MemberwiseClone();
        }

        /// <summary>
        /// The formatter calls this when writing, because the class implements ISerializable. A
        /// subclass that overrides it must call the base to keep these thirteen keys, and it needs
        /// its own (info, context) constructor to read them back.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("CladdingThickness", mCladdingThickness);
            info.AddValue("InternalDistance", mInternalDistance);
            info.AddValue("InternalThickness", mInternalThickness);
            info.AddValue("WithGuttering", mWithGuttering);
            info.AddValue("GutterDiameter", mGutterDiameter);
            info.AddValue("GutterOffset", mGutterOffset);
            info.AddValue("GutterOverhang", mGutterOverhang);
            info.AddValue("WithRidgeTiles", mWithRidgeTiles);
            info.AddValue("RidgeTilesDiameter", mRidgeTilesDiameter);
            info.AddValue("WithValleyFlashing", mWithValleyFlashing);
            info.AddValue("ValleyFlushingWidth", mValleyFlushingWidth);
            info.AddValue("ValleyFlushingThickness", mValleyFlushingThickness);
            info.AddValue("ValleyFlushingOffset", mValleyFlushingOffset);
        }

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Reads the "RoofCladding" sub-category; a missing or empty option keeps the current
        /// value. Returns false when no configuration category is given.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // A missing top-level category returns false, so the caller can tell that nothing was
            // read.
            CyConfigCategory cfgCategory = eventArgs.ConfigCategory;
            if (cfgCategory == null)
                return false;

            // A missing "RoofCladding" sub-category still returns true and leaves all values as
            // they are, the same result as an empty sub-category.
            CyConfigCategory category = cfgCategory.FindCategory(CategoryName);
            if (category == null)
                return true;

            CyConfigOption option;
            // Each field changes only when its option exists and holds a value. The cast expects
            // the stored value to be of the field's own type. For example, if the sub-category
            // holds only GutterDiameter = 0.2, mGutterDiameter becomes 0.2, the other twelve
            // fields keep their current values, and the method returns true.
            option = category.Options["CladdingThickness"];
            if ((option != null) && (option.Value != null)) mCladdingThickness = (double)option.Value;
            option = category.Options["InternalDistance"];
            if ((option != null) && (option.Value != null)) mInternalDistance = (double)option.Value;
            option = category.Options["InternalThickness"];
            if ((option != null) && (option.Value != null)) mInternalThickness = (double)option.Value;
            option = category.Options["WithGuttering"];
            // The boolean switches follow the same rule, so WithGuttering stays true unless the
            // configuration stores a value for it.
            if ((option != null) && (option.Value != null)) mWithGuttering = (bool)option.Value;
            option = category.Options["GutterDiameter"];
            if ((option != null) && (option.Value != null)) mGutterDiameter = (double)option.Value;
            option = category.Options["GutterOffset"];
            if ((option != null) && (option.Value != null)) mGutterOffset = (double)option.Value;
            option = category.Options["GutterOverhang"];
            if ((option != null) && (option.Value != null)) mGutterOverhang = (double)option.Value;
            option = category.Options["WithRidgeTiles"];
            if ((option != null) && (option.Value != null)) mWithRidgeTiles = (bool)option.Value;
            option = category.Options["RidgeTilesDiameter"];
            if ((option != null) && (option.Value != null)) mRidgeTilesDiameter = (double)option.Value;
            option = category.Options["WithValleyFlashing"];
            if ((option != null) && (option.Value != null)) mWithValleyFlashing = (bool)option.Value;
            option = category.Options["ValleyFlushingWidth"];
            if ((option != null) && (option.Value != null)) mValleyFlushingWidth = (double)option.Value;
            option = category.Options["ValleyFlushingThickness"];
            if ((option != null) && (option.Value != null)) mValleyFlushingThickness = (double)option.Value;
            option = category.Options["ValleyFlushingOffset"];
            if ((option != null) && (option.Value != null)) mValleyFlushingOffset = (double)option.Value;
            return true;
        }

        /// <summary>
        /// Writes every value into the "RoofCladding" sub-category, creating it and its options
        /// when missing.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // As in ReadDefaults, no configuration category means nothing is written and the
            // result is false.
            CyConfigCategory cfgCategory = eventArgs.ConfigCategory;
            if (cfgCategory == null)
                return false;

            CyConfigCategory category = cfgCategory.FindCategory(CategoryName);
            if (category == null)
            {
                // The new sub-category is attached to the parent here, so a later ReadDefaults on
                // the same configuration finds it.
                category = new CyConfigCategory(CategoryName);
                cfgCategory.Categories.Add(category);
            }

            CyConfigOption option;
            // The second argument asks the options indexer to create the option when it is
            // missing. The null check still skips a field whose option could not be had, without
            // stopping the remaining writes.
            option = category.Options["CladdingThickness", true];
            if (option != null) option.Value = mCladdingThickness;
            option = category.Options["InternalDistance", true];
            if (option != null) option.Value = mInternalDistance;
            option = category.Options["InternalThickness", true];
            if (option != null) option.Value = mInternalThickness;
            option = category.Options["WithGuttering", true];
            if (option != null) option.Value = mWithGuttering;
            option = category.Options["GutterDiameter", true];
            if (option != null) option.Value = mGutterDiameter;
            option = category.Options["GutterOffset", true];
            if (option != null) option.Value = mGutterOffset;
            option = category.Options["GutterOverhang", true];
            if (option != null) option.Value = mGutterOverhang;
            option = category.Options["WithRidgeTiles", true];
            if (option != null) option.Value = mWithRidgeTiles;
            option = category.Options["RidgeTilesDiameter", true];
            if (option != null) option.Value = mRidgeTilesDiameter;
            option = category.Options["WithValleyFlashing", true];
            if (option != null) option.Value = mWithValleyFlashing;
            option = category.Options["ValleyFlushingWidth", true];
            if (option != null) option.Value = mValleyFlushingWidth;
            option = category.Options["ValleyFlushingThickness", true];
            if (option != null) option.Value = mValleyFlushingThickness;
            option = category.Options["ValleyFlushingOffset", true];
            if (option != null) option.Value = mValleyFlushingOffset;
            // Returns true after the loop of writes, whether or not any option was skipped.
            return true;
        }

        /// <summary>
        /// Shared by ReadDefaults and WriteDefaults. If it changes, ReadDefaults no longer finds a
        /// sub-category written under the old name and keeps the current values.
        /// </summary>
        private const string CategoryName = "RoofCladding";

        #endregion

        #region Fields Description

        /// <summary>
        /// Thickness of the roof cladding above the rafters.
        /// </summary>
        public double CladdingThickness
        {
            get { return mCladdingThickness; }
            // No range check: zero, negative or any other value is stored as given and serialized
            // as is.
            set { mCladdingThickness = value; }
        }

        /// <summary>
        /// Distance of the internal cladding below the rafters' top.
        /// </summary>
        public double InternalDistance
        {
            get { return mInternalDistance; }
            // Defaults to 0, the same as InternalThickness. Like every setter here, it stores the
            // value without checking it against the other settings.
            set { mInternalDistance = value; }
        }

        /// <summary>
        /// Thickness of the internal cladding.
        /// </summary>
        public double InternalThickness
        {
            get { return mInternalThickness; }
            set { mInternalThickness = value; }
        }

        /// <summary>
        /// True if rain gutters are built along the eaves.
        /// </summary>
        public bool WithGuttering
        {
            get { return mWithGuttering; }
            // Only a switch. GutterDiameter, GutterOffset and GutterOverhang keep their values
            // when guttering is off and are still serialized and written to the defaults.
            set { mWithGuttering = value; }
        }

        /// <summary>
        /// Diameter of the rain gutter.
        /// </summary>
        public double GutterDiameter
        {
            // Default 0.15, that is 15 cm in metres.
            get { return mGutterDiameter; }
            set { mGutterDiameter = value; }
        }

        /// <summary>
        /// Vertical offset of the gutter axis.
        /// </summary>
        public double GutterOffset
        {
            get { return mGutterOffset; }
            set { mGutterOffset = value; }
        }

        /// <summary>
        /// Overhang of the gutter beyond the eaves.
        /// </summary>
        public double GutterOverhang
        {
            get { return mGutterOverhang; }
            set { mGutterOverhang = value; }
        }

        /// <summary>
        /// True if ridge tiles are built along ridges and hips.
        /// </summary>
        public bool WithRidgeTiles
        {
            get { return mWithRidgeTiles; }
            // Turning ridge tiles off leaves RidgeTilesDiameter (default 0.25) unchanged, so it
            // returns when they are turned back on.
            set { mWithRidgeTiles = value; }
        }

        /// <summary>
        /// Diameter of the ridge tiles.
        /// </summary>
        public double RidgeTilesDiameter
        {
            get { return mRidgeTilesDiameter; }
            set { mRidgeTilesDiameter = value; }
        }

        /// <summary>
        /// True if valley flashings are built along valleys.
        /// </summary>
        public bool WithValleyFlashing
        {
            get { return mWithValleyFlashing; }
            // A switch like WithGuttering: the width, thickness and offset below are kept and
            // saved whatever its value.
            set { mWithValleyFlashing = value; }
        }

        /// <summary>
        /// Width of the valley flashing.
        /// </summary>
        public double ValleyFlushingWidth
        {
            get { return mValleyFlushingWidth; }
            // The property and its serialization key share this spelling, so the two can be
            // renamed only together with ReadDefaults and WriteDefaults.
            set { mValleyFlushingWidth = value; }
        }

        /// <summary>
        /// Thickness of the valley flashing.
        /// </summary>
        public double ValleyFlushingThickness
        {
            get { return mValleyFlushingThickness; }
            set { mValleyFlushingThickness = value; }
        }

        /// <summary>
        /// Offset of the valley flashing from the cladding.
        /// </summary>
        public double ValleyFlushingOffset
        {
            // Defaults to 0, so without a configured value the flashing sits with no offset from
            // the cladding.
            get { return mValleyFlushingOffset; }
            set { mValleyFlushingOffset = value; }
        }

        #endregion
    }
}
