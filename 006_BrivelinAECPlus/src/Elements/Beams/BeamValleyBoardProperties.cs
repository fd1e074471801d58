/*
 * Holds the settings of a beam valley board element: CutAlong and EditionHeight are kept as
 * attributes on the inherited node mNode, not in fields, and the rest comes from
 * AECNcNodeElementProperties. Dialog copies run the base copy first and then copyValuesInternal.
 * Defaults are read from and written to a configuration category, and a missing or wrongly typed
 * entry resets a setting to false or 0. Because both settings live in mNode's attributes,
 * GetObjectData and the serialization constructor add nothing beyond the base.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.AECPlus.Elements.Beams
{
    [Serializable()]
    public class BeamValleyBoardProperties : AECNcNodeElementProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Starts a new board at Height 0.3 and Width 0.06 through the inherited properties.
        /// </summary>
        public BeamValleyBoardProperties(Type baseObjectType, bool createDefaultMaterials)
            : base(baseObjectType, 0, createDefaultMaterials)
        {
            this.Height = 0.3;
            this.Width = 0.06;
        }

        /// <summary>
        /// After the base copy, CopyValuesFrom runs the base copy again and then
        /// copyValuesInternal, so both layers end up taken from source.
        /// </summary>
        public BeamValleyBoardProperties(BeamValleyBoardProperties source)
            : base(source)
        {
            this.CopyValuesFrom(source);
        }

        public BeamValleyBoardProperties(BeamValleyBoardProperties source, NcNode ncNode)
            : base(source, ncNode)
        {
        }

        protected BeamValleyBoardProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Clones through the copy constructor, so a clone gets the base copy plus CopyValuesFrom.
        /// </summary>
        public override object Clone()
        {
            return new BeamValleyBoardProperties(this);
        }

        static void copyValuesInternal(BeamValleyBoardProperties destination, BeamValleyBoardProperties source, bool throwExceptions)
        {
        }

        /// <summary>
        /// Shorthand that always passes throwExceptions as true.
        /// </summary>
        static void copyValuesInternal(BeamValleyBoardProperties destination, BeamValleyBoardProperties source)
        {
            copyValuesInternal(destination, source, true);
        }

        /// <summary>
        /// Throws on a null destination or on one of another class. Copying onto itself returns at
        /// once. The base part is copied before copyValuesInternal.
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

            BeamValleyBoardProperties d = destination as BeamValleyBoardProperties;
            if (d == null)
            {
                throw new BaseArgumentException("CyDialogData class mismatch.", "destination");
            }

            base.CopyValuesTo(destination);

            copyValuesInternal(d, this);
        }

        /// <summary>
        /// Mirrors CopyValuesTo with this instance as the destination, and keeps the same null,
        /// self and class-mismatch rules.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if (source == this)
            {
                return;
            }

            BeamValleyBoardProperties s = source as BeamValleyBoardProperties;
            if (s == null)
            {
                throw new BaseArgumentException("CyDialogData class mismatch.", "source");
            }

            base.CopyValuesFrom(source);

            copyValuesInternal(this, s);
        }

        /// <summary>
        /// Loads the two settings after the base defaults. If an option is missing, null or of the
        /// wrong type, the setting is reset to false or 0 instead of keeping its current value.
        /// Returns false when there is no category or when anything throws, and logs the
        /// exception's stack trace.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                base.ReadDefaults(eventArgs);

                CyConfigCategory cgCategory = eventArgs.ConfigCategory;
                bool returnValue = true;

                if (cgCategory != null)
                {
                    CyConfigOption cgOption = null;

                    // CutAlong-Defaults.
                    cgOption = cgCategory.Options["CutAlong"];

                    if (cgOption != null && cgOption.Value != null && cgOption.Value is bool)
                    {
                        this.CutAlong = (bool)cgOption.Value;
                    }
                    else
                    {
                        this.CutAlong = false;
                    }

                    // EditionHeight-Defaults.
                    cgOption = cgCategory.Options["EditionHeight"];

                    if (cgOption != null && cgOption.Value != null && cgOption.Value is double)
                    {
                        this.EditionHeight = (double)cgOption.Value;
                    }
                    else
                    {
                        this.EditionHeight = 0;
                    }
                }
                else
                {
                    returnValue = false;
                }

                return returnValue;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return (false);
            }
        }

        /// <summary>
        /// Stores the two settings after the base has written its defaults. The result is true
        /// whenever a category exists and nothing throws. It is false on a missing category or an
        /// exception, and an exception's stack trace is logged.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                bool result = base.WriteDefaults(eventArgs);
                bool returnValue = true;

                CyConfigCategory cgCategory = eventArgs.ConfigCategory;

                if (cgCategory != null)
                {
                    CyConfigOption cgOption = null;

                    // CutAlong-Default.
                    cgOption = cgCategory.Options["CutAlong", true];

                    // Requesting the option with true is expected to supply an entry. The value is
                    // only written when the option is non-null.
                    if (cgOption != null)
                    {
                        cgOption.Value = this.CutAlong;
                    }

                    // EditionHeight-Default.
                    cgOption = cgCategory.Options["EditionHeight", true];

                    if (cgOption != null)
                    {
                        cgOption.Value = this.EditionHeight;
                    }
                }
                else
                {
                    returnValue = false;
                }

                return returnValue;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return (false);
            }
        }


        /// <summary>
        /// Adds no pages of its own. It fires the adding and added events back to back with the
        /// same arguments, so handlers do all the work, and it always reports success.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs a = new AddDialogPagesEventArgs(args);
            base.FireAddingDialogPages(a);

            base.FireAddedDialogPages(a);

            return (true);
        }

        /// <summary>
        /// Reports no cross-section reference: refPoint is -1, the matrix is null and the result is
        /// false, so callers must check the return value before using either out value.
        /// </summary>
        public override bool GetCrosssectionInfo(out int refPoint, out Matrix34 localAxisMatrix)
        {
            refPoint = -1;
            localAxisMatrix = null;
            return (false);
        }

        /// <summary>
        /// Stored as the CutAlong attribute of mNode. The getter returns false when the attribute
        /// is absent or reading throws. A failed set is logged and otherwise ignored.
        /// </summary>
        public bool CutAlong
        {
            get
            {
                try
                {
                    bool cut = false;
                    if (mNode.Attributes.GetValue("CutAlong", ref cut))
                    {
                        return cut;
                    }
                    else
                    {
                        return false;
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                    return false;
                }
            }
            set
            {
                try
                {
                    mNode.Attributes.SetValue("CutAlong", value, false);
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                }
            }
        }

        /// <summary>
        /// Stored as the EditionHeight attribute of mNode. Reads give 0 when the attribute is
        /// absent or reading fails, and a failed write is only logged.
        /// </summary>
        public double EditionHeight
        {
            get
            {
                try
                {
                    double h = 0.0;
                    if (mNode.Attributes.GetValue("EditionHeight", ref h))
                    {
                        return h;
                    }
                    else
                    {
                        return 0;
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                    return 0;
                }
            }
            set
            {
                try
                {
                    mNode.Attributes.SetValue("EditionHeight", value, false);
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                }
            }
        }
    }
}
