/*
 * Holds roof-window representation settings without adding any fields, so serialization, copying
 * and defaults all run through the opening base class. It adds a stricter destination check in
 * CopyValuesTo and a dialog-page hook that only fires events.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Elements.Openings
{
    #region RoofWindowRepresentationProperties

    [Serializable()]
    public class RoofWindowRepresentationProperties : OpeningRepresentationProperties, ICyDialogPageProvider
    {
        #region Constructors & Destructors

        /// <summary>
        /// Registers BaseRoofWindow with subtype 0 as the element type for the base properties.
        /// </summary>
        public RoofWindowRepresentationProperties()
            : base(typeof(BaseRoofWindow), 0)
        {
        }

        public RoofWindowRepresentationProperties(RoofWindowRepresentationProperties source)
            : base(source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            CopyValuesFrom(source);
        }

        /// <summary>
        /// Only base data is read, since this class has no fields of its own.
        /// </summary>
        protected RoofWindowRepresentationProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #endregion // Constructors & Destructors

        #region CyDialogData Members overrides

        /// <summary>
        /// Rejects any destination that is not a roof-window instance, even another opening
        /// subclass the base would accept, then lets the base copy.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            if (!(destination is RoofWindowRepresentationProperties))
            {
                throw new BaseArgumentException("DB012065", "destination");
            }

            base.CopyValuesTo(destination);
        }

        #endregion // CyDialogData Members overrides

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Fires the adding and added events with the same args in turn, adds no pages itself, and
        /// reports true regardless.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs addArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(addArgs);

            FireAddedDialogPages(addArgs);

            return true;
        }

        #endregion // ICyDialogPageProvider Members

        #region ICyDialogDefaultsProvider Members overrides

        /// <summary>
        /// The base reads defaults first, even without a category. Its result is not used, and the
        /// missing category is checked again here to return false.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.ReadDefaults(eventArgs);

            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
            {
                return false;
            }

            return true;
        }

        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // The base class already persists the configuration. This persists it again and
            // returns false if either step fails.
            bool ok = base.WriteDefaults(eventArgs);

            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
            {
                return false;
            }

            return category.Configuration.PersistChanges() && ok;
        }

        #endregion // ICyDialogDefaultsProvider Members overrides

        #region ICloneable Members overrides

        /// <summary>
        /// Goes through the copy constructor so the clone gets its own style objects and offset
        /// rather than shared ones.
        /// </summary>
        public override object Clone()
        {
            return new RoofWindowRepresentationProperties(this);
        }

        #endregion // ICloneable Members

        #region ISerializable Members overrides

        /// <summary>
        /// Only base data is written, matching the serialization constructor.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion // ISerializable Members overrides
    }

    #endregion // RoofWindowRepresentationProperties
}
