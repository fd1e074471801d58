/*
 * Holds the settings shared by beam angle and beam valley elements, with the two subclasses
 * deciding only IsValley and Clone. Width and height get starting values in the main constructor.
 * The three option flags and MinThickness are not fields but attributes of mNode, read and written
 * through the properties with logging on failure. ReadDefaults and WriteDefaults move the three
 * flags between these attributes and a configuration category under the same names. The copy
 * methods check their argument before handing the copy to the base class, and cross-section info
 * is never offered.
 */
using System;

using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CySolid;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Brivelin.AECPlus.Elements.Common;
using System.Runtime.Serialization;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// Base properties for the BeamAngle and BeamValley classes
    /// </summary>
    [Serializable()]
    public abstract partial class BeamAngleValleyProperties : AECNcNodeElementProperties,
            ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        // Names of the defaults options and NC attributes of the valley options (each its own name).
        private const string GroundMoveOption = "GroundMoveOption";
        private const string DeepMoveOption = "DeepMoveOption";
        private const string BotGrooveOption = "BotGrooveOption";
        /// <summary>
        /// Only stored as a node attribute through MinThickness; unlike the other three names it is
        /// never read or written as a defaults option.
        /// </summary>
        private const string MinThicknessOption = "MinThicknessOption";

        #region constructors

        // Constructor
        public BeamAngleValleyProperties(Type baseObjectType,
                bool createDefaultMaterials)
            : base(baseObjectType, 0, createDefaultMaterials)
        {
            // Starting size for a new element; the copy and deserialization constructors leave
            // these to the base class and the copied data.
            this.Height = 0.26;
            this.Width = 0.12;
        }

        // Copy constructor
        public BeamAngleValleyProperties(BeamAngleValleyProperties source)
            : base(source)
        {
            // The value copy runs a second time through CopyValuesFrom after the base copy; the
            // source is another instance, so the self-copy return there is not taken.
            this.CopyValuesFrom(source);
        }

        // Copy constructor
        public BeamAngleValleyProperties(BeamAngleValleyProperties source,
                NcNode ncNode)
            : base(source, ncNode)
        {
        }

        // protected deserialization constructor
        protected BeamAngleValleyProperties(SerializationInfo info,
                StreamingContext context)
            : base(info, context)
        {
        }

        #endregion constructors

        #region serialization

        /// <summary>
        /// Serializes the object.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Streaming context.</param>
        public override void GetObjectData(SerializationInfo info,
                StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion

        #region methods

        private static void InitializeFromBeamAngleValleyProperties(
                BeamAngleValleyProperties dest, BeamAngleValleyProperties src,
                bool operateOnBaseClass)
        {
        }

        private static void InitializeFromBeamAngleValleyProperties(
                BeamAngleValleyProperties dest, BeamAngleValleyProperties src)
        {
            InitializeFromBeamAngleValleyProperties(dest, src, true);
        }

        /// <summary>
        /// Copies values from this object to the destination object.
        /// </summary>
        /// <remarks>
        /// Deep copy.
        /// </remarks>
        /// <param name="destination">Destination.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // All argument checks come before the base copy, so a rejected destination is left
            // untouched.
            if (destination == null)
            {
                throw new BaseArgumentNullException(
                        "BeamAngleValleyProperties_CopyValuesTo_First_Parameter");
            }

            // Copying onto itself is a no-op and returns without calling the base copy.
            if (destination == this)
            {
                // Do nothing
                return;
            }

            // A destination of a different type yields null and is rejected by the null check.
            BeamAngleValleyProperties dest = destination as BeamAngleValleyProperties;

            if (dest == null)
            {
                throw new BaseArgumentException("CyBase_Exception_WrongArgType",
                        "BeamAngleValleyProperties_CopyValuesTo_First_Parameter");
            }

            // Call base method
            base.CopyValuesTo(destination);

            InitializeFromBeamAngleValleyProperties(dest, this);
        }

        /// <summary>
        /// Copies values from the source object to this object.
        /// </summary>
        /// <remarks>
        /// Deep copy.
        /// </remarks>
        /// <param name="source">Source.</param>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException(
                        "BeamAngleValleyProperties_CopyValuesFrom_First_Parameter");
            }

            if (source == this)
            {
                // Do nothing
                return;
            }

            // Angle and valley properties pass this cast in either direction, since both derive
            // from this class; any other type becomes null and is rejected below.
            BeamAngleValleyProperties src = source as BeamAngleValleyProperties;

            if (src == null)
            {
                throw new BaseArgumentException("CyBase_Exception_WrongArgType",
                        "BeamAngleValleyProperties_CopyValuesFrom_First_Parameter");
            }

            // Call base method
            base.CopyValuesFrom(source);

            InitializeFromBeamAngleValleyProperties(this, src);
        }

        /// <summary>
        /// The same event arguments go to the adding and the added events back to back, so pages
        /// come only from event handlers, and the method returns true.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Add own dialog pages
            AddDialogPagesEventArgs myMDPEventArgs = new AddDialogPagesEventArgs(args);

            // Fire starting event
            this.FireAddingDialogPages(myMDPEventArgs);

            // Fire finished event
            this.FireAddedDialogPages(myMDPEventArgs);

            return true;
        }

        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                // The base result is not used; only a missing category or an exception makes this
                // method return false.
                base.ReadDefaults(eventArgs);
                bool result = true;
                CyConfigCategory config = eventArgs.ConfigCategory;
                if (config != null)
                {
                    // Each flag takes the stored value only when the option exists and holds a
                    // boolean; a missing option, or one holding for example the string "true",
                    // sets the flag to false.
                    CyConfigOption option = config.Options[GroundMoveOption];
                    if (option != null && option.Value != null && option.Value is bool)
                        this.GroundMove = (bool)option.Value;
                    else
                        this.GroundMove = false;

                    option = config.Options[DeepMoveOption];
                    if (option != null && option.Value != null && option.Value is bool)
                        this.DeepMove = (bool)option.Value;
                    else
                        this.DeepMove = false;

                    option = config.Options[BotGrooveOption];
                    if (option != null && option.Value != null && option.Value is bool)
                        this.BotGroove = (bool)option.Value;
                    else
                        this.BotGroove = false;

                }
                else
                {
                    // Without a category all three flags are reset to false rather than kept, and
                    // the call reports false.
                    this.BotGroove = false;
                    this.DeepMove = false;
                    this.GroundMove = false;
                    result = false;
                }
                return result;
            }
            catch (Exception exc)
            {
                // An exception leaves any flags already set by this call in place and only logs
                // the stack trace.
                Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                return false;
            }

        }

        /// <summary>
        /// The true argument lets the lookup create the option, and each option gets its flag
        /// written, including a newly created one.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                // A failed base write, a missing category or an exception gives
                // false.
                bool res = base.WriteDefaults(eventArgs);
                // A false base result does not stop the flags from being written below; it only
                // carries through to the return value.
                bool result = res;
                CyConfigCategory config = eventArgs.ConfigCategory;
                if (config != null)
                {
                    // MinThickness is not written here, so it never reaches the defaults.
                    CyConfigOption option = config.Options[GroundMoveOption, true];
                    if (option != null)
                        option.Value = this.GroundMove;

                    option = config.Options[DeepMoveOption, true];
                    if (option != null)
                        option.Value = this.DeepMove;

                    option = config.Options[BotGrooveOption, true];
                    if (option != null)
                        option.Value = this.BotGroove;
                }
                else
                {
                    result = false;
                }
                return result;
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                return false;
            }
        }

        public override bool GetCrosssectionInfo(out int refPoint,
                        out Matrix34 localAxisMatrix)
        {
            // No cross-section is offered: -1 and null fill the out values, and callers must test
            // the false return before using them.
            refPoint = -1;
            localAxisMatrix = null;
            return false;
        }

        #endregion methods

        #region properties

        /// <summary>
        /// Property GroundMove
        /// </summary>
        public bool GroundMove
        {
            // Reads the attribute from mNode; a missing attribute, which GetValue reports by
            // returning false, and an exception both give false.
            get
            {
                try
                {
                    bool moveOut = false;
                    if (mNode.Attributes.GetValue(GroundMoveOption, ref moveOut))
                    {
                        return moveOut;
                    }
                    return false;
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                    return false;
                }
            }
            // A failed write is only logged, so the caller is not told that the attribute may not
            // hold the new value.
            set
            {
                try
                {
                    mNode.Attributes.SetValue(GroundMoveOption, value, false);
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                }
            }
        }

        /// <summary>
        /// Property DeepMove
        /// </summary>
        public bool DeepMove
        {
            // Same lookup as GroundMove under its own attribute name; false when missing or on
            // error.
            get
            {
                try
                {
                    bool moveOut = false;
                    if (mNode.Attributes.GetValue(DeepMoveOption, ref moveOut))
                    {
                        return moveOut;
                    }
                    return false;
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                    return false;
                }
            }
            set
            {
                try
                {
                    mNode.Attributes.SetValue(DeepMoveOption, value, false);
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                }
            }
        }

        /// <summary>
        /// Property BotGroove
        /// </summary>
        public bool BotGroove
        {
            // Same lookup pattern under BotGrooveOption; a missing attribute reads as false.
            get
            {
                try
                {
                    bool moveOut = false;
                    if (mNode.Attributes.GetValue(BotGrooveOption, ref moveOut))
                    {
                        return moveOut;
                    }
                    return false;
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                    return false;
                }
            }
            set
            {
                try
                {
                    mNode.Attributes.SetValue(BotGrooveOption, value, false);
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                }
            }
        }

        public double MinThickness
        {
            // A missing attribute or an error reads as 0.0, so a stored zero and no stored value
            // look the same to callers.
            get
            {
                try
                {
                    double thicknessOut = 0.0;
                    if (mNode.Attributes.GetValue(MinThicknessOption, ref thicknessOut))
                    {
                        return thicknessOut;
                    }
                    return 0.0;
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                    return 0.0;
                }
            }
            // Stored only as a node attribute; ReadDefaults and WriteDefaults leave it alone, so
            // only the element itself keeps it.
            set
            {
                try
                {
                    mNode.Attributes.SetValue(MinThicknessOption, value, false);
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, CyUtil.LoggingType.Debug);
                }
            }
        }

        /// <summary>
        /// Gets or sets the prefered dialog style.
        /// </summary>
        public PageDialogType PreferedPageDialogType
        {
            get
            {
                // Plain field access with no checks or change notification.
                return this.preferedPageDialog;
            }
            set
            {
                this.preferedPageDialog = value;
            }
        }

        #endregion properties

        #region abstract members

        #region method overrides

        /// <summary>
        /// Deep Clone.
        /// </summary>
        /// <returns></returns>
        public abstract override object Clone();
        #endregion

        #region properties

        /// <summary>
        /// Each subclass fixes this: BeamAngleProperties returns false and BeamValleyProperties
        /// returns true.
        /// </summary>
        public abstract bool IsValley
        {
            get;
        }

        #endregion

        #endregion abstract members

    }


}
