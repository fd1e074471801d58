/*
 * Holds one setting on top of the shared AEC property data: whether an ENEV ceiling element is a
 * ceiling or a sole. The value moves four ways. It is copied between instances through
 * CopyValuesTo, which the copy constructor and Clone reach. It is written to and read from a
 * serialization stream under the key "ceilEnEVTyp". It is read from and written to a configuration
 * category as a dialog default. It is exposed through CeilingEnEVTyp. AddDialogPages contributes
 * no pages itself; it only raises the adding and added events for subscribers.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyAEC.Materials;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    /// <summary>
    /// Properties of ENEV Ceiling
    /// </summary>
    [Serializable]
    public class EnevCeilingProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider,ICyDialogDefaultsProvider
    {

        #region eCeilingEnEVTyp
        /// <summary>
        /// Serialized data and stored defaults hold these values, so they need to stay stable.
        /// </summary>
        public enum eCeilingEnEVTyp
        {
            ceiling = 0,
            sole = 1
        }
        #endregion


        #region Attributes

        /// <summary>
        /// Starts as ceiling (0), the enum default, until a default, a copy or deserialization sets
        /// it.
        /// </summary>
        private eCeilingEnEVTyp ceilEnEVTyp;

        #endregion


        #region Constructors
        /// <summary>
        /// Constructs a new EnevCeilingProperties
        /// </summary>
        /// <param name="baseObjectType"></param>
        /// <param name="subType"></param>
        public EnevCeilingProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// sets the values of this to another instance
        /// </summary>
        /// <param name="source">the instance to set this value</param>
        public EnevCeilingProperties(EnevCeilingProperties source)
            : base(source)
        {
            // Takes over the ceiling type from source once the base part has been built by
            // base(source).
            this.CopyValuesFrom(source);
        }


        [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand,
           Flags = System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
        protected EnevCeilingProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // Reads back the key written by GetObjectData. SerializationInfo throws when a key is
            // missing, so the key names in both methods must match.
            this.ceilEnEVTyp = (eCeilingEnEVTyp)info.GetValue("ceilEnEVTyp", typeof(eCeilingEnEVTyp));
        }

        [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, Flags = System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base data is written first, then the ceiling type under the key the deserialization
            // constructor reads.
            base.GetObjectData(info, context);
            info.AddValue("ceilEnEVTyp", this.ceilEnEVTyp);
        }

        #endregion

        /// <summary>
        /// Clone
        /// </summary>
        public override object Clone()
        {
            // Goes through the copy constructor, so the clone gets both the base values and the
            // ceiling type.
            return new EnevCeilingProperties(this);
        }

        /// <summary>
        /// Copies only the field this class adds; CopyValuesTo calls base.CopyValuesTo for the base
        /// fields before calling this.
        /// </summary>
        private static void CopyValuesFromHere(EnevCeilingProperties dest, EnevCeilingProperties source)
        {
            dest.ceilEnEVTyp = source.ceilEnEVTyp;
        }

        /// <summary>
        /// sets the values of this to another instance
        /// </summary>
        /// <param name="destination">the instance to set this value</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            // Copying onto itself changes nothing, so it returns before the type check.
            if (destination == this)
            {
                return;
            }
            // A destination of a different type yields null and is rejected by the null check.
            EnevCeilingProperties dest = destination as EnevCeilingProperties;
            if (dest == null)
            {
                throw new BaseArgumentException(Localization.ModuleResources.Level2ExceptionMessage, "destination");
            }
            // Base values are copied before the ceiling type, so both layers of dest end up
            // matching this.
            base.CopyValuesTo(destination);
            CopyValuesFromHere(dest, this);
        }

        /// <summary>
        /// adds dialog pages
        /// </summary>
        /// <param name="args">CyDialogPageArgs</param>
        /// <returns></returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // fire the two required (Adding and Added) events
            AddDialogPagesEventArgs eventArgs;

            eventArgs = new AddDialogPagesEventArgs(args);

            // Adding and Added are raised in that order on the same args object, so handlers of
            // both see the same page list.
            FireAddingDialogPages(eventArgs);


            FireAddedDialogPages(eventArgs);

            return true;
        }

        /// <summary>
        /// Read default values
        /// </summary>
        /// <param name="eventArgs"></param>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory category = eventArgs.ConfigCategory;

                if (category != null)
                {
                    CyConfigOption option;

                    // Unlike WriteDefaults, which passes true, this lookup passes false. A null
                    // result leaves the current type as it is.
                    option = category.Options[ResourceHelper.strEnevCeilType,false];
                    // Both null checks guard the cast, which unboxes the stored value as the enum.
                    // A value that cannot be unboxed throws and is caught below.
                    if (option != null)
                        if (option.Value != null)
                        this.ceilEnEVTyp = (eCeilingEnEVTyp)(option.Value);


                    // True only means a category was present, even when the option was missing.
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, and the method then reports failure with false.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Writes the default values
        /// </summary>
        /// <param name="eventArgs"></param>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory category = eventArgs.ConfigCategory;

                if (category != null)
                {
                    CyConfigOption option;
                    option = category.Options[ResourceHelper.strEnevCeilType, true];

                    if (option != null)
                        option.Value = this.ceilEnEVTyp;

                }
                // Also returns true when there is no category, unlike ReadDefaults, which returns
                // false in that case.
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);

                return false;
            }
        }


        #region Properties
    /// <summary>
    /// Type of ceiling from the ENEV-View
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strEnevCeilType", AssignablePropertyType.Value)]
    public eCeilingEnEVTyp CeilingEnEVTyp
    {
        get { return this.ceilEnEVTyp; }
        set { this.ceilEnEVTyp = value; }
    }

    #endregion
    }
}
