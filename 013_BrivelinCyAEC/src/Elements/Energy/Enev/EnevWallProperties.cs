/*
 * Holds the EnEV wall classification and how deep the wall reaches into the earth, on top of the
 * shared AEC properties. The two values travel together through copying, serialization at data
 * version 2 and the dialog defaults stored in a configuration category. The dialog page method
 * adds no pages itself but raises the adding and added events. Streams older than version 2 keep
 * depthIntoEarth at its initial 2.0.
 */
namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    using Brivelin.CyAEC.Collections;
    using Brivelin.CyAEC.Materials;
    using Brivelin.CyCatalog;
    using Brivelin.CyCore;
    using ResourceHelper = Brivelin.CyAEC.ResourceHelper;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Serialization;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Attributes;
    using Brivelin.PrilaZo.Configuration;
    using System;
    using System.Runtime.Serialization;
    using System.Windows.Forms;

    [Serializable]
    public class EnevWallProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        public enum eWallEnEVTyp
        {
            wall, cellarwall, toSill
        };

        /// <summary>
        /// Starts as wall, the first enum member, since no constructor assigns it before reading
        /// defaults or a stream.
        /// </summary>
        private eWallEnEVTyp wallEnEVTyp;
        /// <summary>
        /// The initializer runs in every constructor, including the deserializing one, so a stream
        /// written before version 2 yields 2.0 here.
        /// </summary>
        private double depthIntoEarth = 2.0;

        public EnevWallProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// Has no null check of its own; source goes straight to the base constructor and to
        /// CopyValuesFrom.
        /// </summary>
        public EnevWallProperties(EnevWallProperties source) : base(source)
        {
            CopyValuesFrom(source);
        }

        protected EnevWallProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // The short key "wT" must match the one GetObjectData writes.
            wallEnEVTyp = (eWallEnEVTyp)info.GetValue("wT", typeof(eWallEnEVTyp));
            if (DataVersion >= 2)
            {
                depthIntoEarth = (double)info.GetValue("depthIntoEarth", typeof(double));
            }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Set before the base call; the deserializing constructor reads depthIntoEarth only
            // when DataVersion is at least 2.
            DataVersion = 2;
            base.GetObjectData(info, context);
            info.AddValue("wT", wallEnEVTyp);
            info.AddValue("depthIntoEarth", depthIntoEarth);
        }

        public override object Clone()
        {
            return new EnevWallProperties(this);
        }

        /// <summary>
        /// Lists the fields this class adds; a new field must be copied here to be carried over by
        /// CopyValuesTo.
        /// </summary>
        private static void copyValues(EnevWallProperties destinationProps, EnevWallProperties sourceProps)
        {
            destinationProps.wallEnEVTyp = sourceProps.wallEnEVTyp;
            destinationProps.depthIntoEarth = sourceProps.depthIntoEarth;
        }

        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            // cannot copy to itself
            if (destination == this)
            {
                return;
            }

            EnevWallProperties wallProps = destination as EnevWallProperties;
            if (wallProps == null)
            {
                throw new BaseArgumentException("destination is not of type " + typeof(EnevWallProperties).Name, "destination");
            }

            base.CopyValuesTo(destination);
            // Base values are copied first, then this class's two fields.
            copyValues(wallProps, this);
        }

        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
            FireAddingDialogPages(eventArgs);
            FireAddedDialogPages(eventArgs);
            return true;
        }

        /// <summary>
        /// A missing or null option leaves the current value in place rather than resetting it.
        /// Returns false when there is no category or on any exception, whose stack trace is logged
        /// at debug level.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory configCategory = eventArgs.ConfigCategory;
                if (configCategory != null)
                {
                    CyConfigOption configOption = configCategory.Options["wallEnEVTyp", false];
                    if (configOption != null && configOption.Value != null)
                    {
                        wallEnEVTyp = (eWallEnEVTyp)configOption.Value;
                    }

                    configOption = configCategory.Options["depthIntoEarth", false];
                    if (configOption != null && configOption.Value != null)
                    {
                        depthIntoEarth = (double)configOption.Value;
                    }

                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                return false;
            }
        }

        /// <summary>
        /// Writes an option only when it exists and already holds a value; returns true whenever no
        /// exception occurs, including when the category is missing.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory configCategory = eventArgs.ConfigCategory;
                if (configCategory != null)
                {
                    CyConfigOption configOption = configCategory.Options["wallEnEVTyp", true];
                    if (configOption != null && configOption.Value != null)
                    {
                        configOption.Value = wallEnEVTyp;
                    }

                    configOption = configCategory.Options["depthIntoEarth", true];
                    if (configOption != null && configOption.Value != null)
                    {
                        configOption.Value = depthIntoEarth;
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                return false;
            }
        }

        /// <summary>
        ///     Wall type EnEV
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strEnevWallType", AssignablePropertyType.Simple)]
        public eWallEnEVTyp WallEnEVTyp
        {
            get { return wallEnEVTyp; }
            set { wallEnEVTyp = value; }
        }

        /// <summary>
        ///     Depth of the wall into the earth
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strWallDepthIntoEarth", AssignablePropertyType.Simple)]
        public double DepthIntoEarth
        {
            get { return depthIntoEarth; }
            set { depthIntoEarth = value; }
        }
    }
}
