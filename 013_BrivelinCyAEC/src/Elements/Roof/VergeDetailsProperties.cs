/*
 * Holds four verge-detail settings, three lengths and a purlin head type, and moves them between
 * instances, serialised streams and a configuration category named "VergeDetailsProperties".
 * Copying always goes through CopyValuesFrom: the copy constructor calls it and Clone calls the
 * copy constructor. CopyValuesFrom, CopyValuesTo, GetObjectData and the deserialisation
 * constructor each handle the same four fields, so a new field must be added to all of them.
 * ReadDefaults loads whatever options exist and reports whether any were missing. WriteDefaults
 * writes the options and then persists the configuration.
 */
using System;

using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// Parameter class for verge details.<br></br>
    /// </summary>
    [Serializable]
    public class VergeDetailsProperties : CyDialogData, ICyDialogDefaultsProvider
    {

        /// <summary>
        /// Gets and sets visibleLength.<br></br>
        /// </summary>
        public double VisibleLength
        {
            get { return visibleLength; }
            set { visibleLength = value; }
        }
        private double visibleLength;

        /// <summary>Gets and sets distanceRafterWall.</summary>
        public double DistanceRafterWall
        {
            get { return distanceRafterWall; }
            set { distanceRafterWall = value; }
        }
        private double distanceRafterWall;

        /// <summary>Gets and sets distanceRafterVergeLine.</summary>
        public double DistanceRafterVergeLine
        {
            get { return distanceRafterVergeLine; }
            set { distanceRafterVergeLine = value; }
        }
        private double distanceRafterVergeLine;

        /// <summary>
        /// Gets and sets type of purlin head.<br></br>        /// </summary>
        public PurlinHeadType HeadType
        {
            get { return headType; }
            set { headType = value; }
        }
        private PurlinHeadType headType;

        /// <summary>
        /// Constructor.<br></br>
        /// </summary>
        public VergeDetailsProperties()
        {
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        /// <param name="source"></param>
        public VergeDetailsProperties( VergeDetailsProperties source )
        {
            // A null source or one of another type throws inside CopyValuesFrom, so no half-built
            // copy is returned.
            CopyValuesFrom( (CyDialogData)source );
        }

        /// <summary>
        /// Deserialisation constructor.<br></br>
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        protected VergeDetailsProperties(SerializationInfo info, StreamingContext context)
        {
            // The keys must match those written in GetObjectData, since GetValue throws when a key
            // is absent; a stream lacking any of the four fields cannot be loaded.
            visibleLength = (double)info.GetValue("visibleLength", typeof(double));
            distanceRafterWall = (double)info.GetValue("distanceRafterWall", typeof(double));
            distanceRafterVergeLine = (double)info.GetValue("distanceRafterVergeLine", typeof(double));
            // GetObjectData added headType as an enum object, so asking for the enum type here
            // restores it directly.
            headType = (PurlinHeadType)info.GetValue("headType", typeof(PurlinHeadType));
        }

        /// <summary>
        /// Copies data from source.<br></br>
        /// </summary>
        /// <param name="source">The source.</param>
        public override void CopyValuesFrom(CyDialogData source)
        {
            // The as-cast gives null both for a null source and for another subclass, so both
            // cases reach the throw below.
            VergeDetailsProperties props = source as VergeDetailsProperties;
            if (props == null)
            {
                throw new BaseArgumentNullException( "CopyValuesFrom: source is not of typeof VergeDetailsProperties" );
            }
            // Reads through the source's properties, which return the backing fields unchanged.
            visibleLength = props.VisibleLength;
            distanceRafterWall = props.DistanceRafterWall;
            distanceRafterVergeLine = props.DistanceRafterVergeLine;
            headType = props.HeadType;
        }

        /// <summary>
        /// Copies data to destination.<br></br>        /// </summary>
        /// <param name="destination">The destination.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            VergeDetailsProperties props = destination as VergeDetailsProperties;
            // The is-test is also false for null, so props is guaranteed non-null past this check.
            if (destination is VergeDetailsProperties == false)
            {
                throw new BaseArgumentNullException("CopyValuesTo: destination is not of typeof VergeDetailsProperties");
            }
            // Writes through the destination's public setters, which just store each value.
            props.VisibleLength = visibleLength;
            props.DistanceRafterWall = distanceRafterWall;
            props.DistanceRafterVergeLine = distanceRafterVergeLine;
            props.HeadType = headType;
        }

        /// <summary>
        /// Serialisation method.<br></br>
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // These key names are the ones the deserialisation constructor reads back; renaming
            // either side breaks loading of stored data.
            info.AddValue("visibleLength", visibleLength);
            info.AddValue("distanceRafterWall", distanceRafterWall);
            info.AddValue("distanceRafterVergeLine", distanceRafterVergeLine);
            info.AddValue("headType", headType);
        }

        /// <summary>
        /// Member-wise clone constructor.<br></br>
        /// </summary>
        /// <returns>A copy of itself.</returns>
        public override object Clone()
        {
            // Because this goes through the copy constructor, the clone gets exactly the four
            // fields copied by CopyValuesFrom.
            return new VergeDetailsProperties(this);
        }

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Reads the defaults.<br></br>
        /// </summary>
        /// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"></see> instance containing the event data.</param>
        /// <returns>True - successful; False - failed.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool success = true;
            CyConfigCategory category = eventArgs.ConfigCategory;
            // Without a configuration category nothing is read, and the fields keep their current
            // values.
            if (category == null)
            {
                return false;
            }

            // If the subcategory is missing, success stays true and all four fields keep their
            // current values.
            CyConfigCategory miscCategory = category.FindCategory("VergeDetailsProperties");
            if (miscCategory != null)
            {
                CyConfigOption option = miscCategory.Options["visibleLength"];
                // A missing option only marks failure; reading continues so the remaining options
                // can still load.
                if (option == null)
                {
                    success = false;
                }
                else
                {
                    // A null value falls back to 0.100; a non-null value must be a boxed double,
                    // or the unboxing cast throws.
                    visibleLength = option.Value != null ? (double)option.Value : 0.100;
                }

                option = miscCategory.Options["distanceRafterWall"];
                if (option == null)
                {
                    success = false;
                }
                else
                {
                    distanceRafterWall = option.Value != null ? (double)option.Value : 0.100;
                }

                option = miscCategory.Options["distanceRafterVergeLine"];
                if (option == null)
                {
                    success = false;
                }
                else
                {
                    distanceRafterVergeLine = option.Value != null ? (double)option.Value : 0.100;
                }

                option = miscCategory.Options["headType"];
                if (option == null)
                {
                    success = false;
                }
                else
                {
                    // WriteDefaults stores the head type as an int, and unboxing to an enum
                    // accepts a boxed value of its underlying int type, so the value round-trips;
                    // null falls back to the zero member.
                    headType = option.Value != null ? (PurlinHeadType)option.Value : PurlinHeadType.PURLIN_ORTHOGONAL;
                }
            }

            return success;
        }

        /// <summary>
        /// Writes the defaults.<br></br>
        /// </summary>
        /// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"></see> instance containing the event data.</param>
        /// <returns>True - successful; False - failed.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool success = true;
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category != null)
            {
                // The subcategory is created and attached when absent, so the option lookups below
                // have a target.
                CyConfigCategory miscCategory = category.FindCategory("VergeDetailsProperties");
                if (miscCategory == null)
                {
                    miscCategory = new CyConfigCategory("VergeDetailsProperties");
                    category.Categories.Add(miscCategory);
                }

                // A value is stored only when the option exists and already holds a non-null
                // value; otherwise this field is not written.
                CyConfigOption option = miscCategory.Options["visibleLength", true];
                if (option != null && option.Value != null)
                {
                    option.Value = visibleLength;
                }

                option = miscCategory.Options["distanceRafterWall", true];
                if (option != null && option.Value != null)
                {
                    option.Value = distanceRafterWall;
                }

                option = miscCategory.Options["distanceRafterVergeLine", true];
                if (option != null && option.Value != null)
                {
                    option.Value = distanceRafterVergeLine;
                }

                option = miscCategory.Options["headType", true];
                if (option != null && option.Value != null)
                {
                    // Saved as an int rather than the enum; ReadDefaults casts it back to
                    // PurlinHeadType.
                    option.Value = (int)headType;
                }

                // The result depends only on PersistChanges; the per-option checks above never
                // change success.
                success = category.Configuration.PersistChanges();
            }
            else
            {
                // With no category nothing is written or persisted.
                success = false;
            }
            return success;
        }

        #endregion
    }
}
