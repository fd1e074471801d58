/*
 * Describes a custom hatch as a list of hatch lines plus an angle that defaults to Math.PI / 4.
 * The copy constructor, Clone and CloneUndo all copy through CopyValuesTo, and serialization
 * stores the two fields under fixed keys. ReadDefaults and WriteDefaults keep the angle as an
 * Angle option and each line in its own subcategory named Line1, Line2 and so on, and they pass
 * that subcategory to the line's own ReadDefaults or WriteDefaults.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    [Serializable()]
    [NineRays.Obfuscator.NotObfuscate]
    public class CustomHatchDesign : ICloneable, System.Runtime.Serialization.ISerializable, ICopyable<CustomHatchDesign>
    {
        /// <summary>
        /// Capacity 5 matches the five default lines the parameterless constructor adds; the copy
        /// path fills this empty list, and deserialization replaces it.
        /// </summary>
        private BaseList<CustomHatchLine> cHatchLineList = new BaseList<CustomHatchLine>(5);
        private double dAngle = Math.PI / 4;

        #region Constructors

        public CustomHatchDesign()
        {
            for (int cnt = 0; cnt < 5; cnt++)
            {
                cHatchLineList.Add(new CustomHatchLine());
            }
        }

        /// <summary>
        /// The field initializer leaves an empty list, which CopyValuesFrom fills from the source;
        /// a null source throws NullReferenceException, because the call to CopyValuesTo is outside
        /// its try.
        /// </summary>
        public CustomHatchDesign(CustomHatchDesign source)
        {
            CopyValuesFrom(source);
        }

        // Deserialization
        protected CustomHatchDesign(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // The as cast yields null when the stored value is not a BaseList<CustomHatchLine>, a
            // case the null checks in ReadDefaults and WriteDefaults allow for.
            this.cHatchLineList = info.GetValue("cHatchLineList", typeof(BaseList<CustomHatchLine>)) as BaseList<CustomHatchLine>;
            this.dAngle = info.GetDouble("angle");
        }

        #endregion

        #region Method

        public object Clone()
        {
            return new CustomHatchDesign(this);
        }

        public object CloneUndo()
        {
            return new CustomHatchDesign(this);
        }

        /// <summary>
        /// Copies values into the destination's existing list rather than sharing the list. An
        /// exception is logged and swallowed, and if it happens in the list copy, the angle is not
        /// copied.
        /// </summary>
        public void CopyValuesTo(CustomHatchDesign des)
        {
            try
            {
                des.cHatchLineList.CopyValuesFrom(this.cHatchLineList);
                des.dAngle = this.dAngle;
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        public void CopyValuesFrom(CustomHatchDesign source)
        {
            source.CopyValuesTo(this);
        }

        #endregion

        #region Serialization
        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            info.AddValue("cHatchLineList", this.cHatchLineList);
            info.AddValue("angle", this.dAngle);
        }
        #endregion

        #region Properties

        public BaseList<CustomHatchLine> CHatchLineList
        {
            get { return cHatchLineList; }
            // Stores the given reference, so the design and the caller share one list afterwards.
            set { cHatchLineList = value; }
        }

        public double DAngle
        {
            get
            {
                return dAngle;
            }
            set
            {
                dAngle = value;
            }
        }

        #endregion

        #region Read and Write Defaults

        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {

            try
            {
                CyConfigCategory config = eventArgs.ConfigCategory;
                // For an embedded category, values go into a subcategory created from it with
                // PrefixIndex.
                if (GlobalConfig.IsEmbeddedCategory(config, this))
                {
                    config = GlobalConfig.CreateSubCategory(config, this, eventArgs.PrefixIndex);
                }
                if (null == config)
                {
                    return false;
                }

                CyConfigOption angleOption = config.Options["Angle", true];
                if (null != angleOption)
                    angleOption.Value = dAngle;

                if (cHatchLineList != null)
                {
                    int cnt = 1;                //NOTE: CONTROL LINES IN XML SHOULD BE NAMED 1.2.3...

                    // Example: three lines are written to Line1, Line2 and Line3; each line's own
                    // WriteDefaults result is ignored.
                    foreach (CustomHatchLine cHLine in this.cHatchLineList)
                    {
                        CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
                        args.ConfigCategory = config.Categories["Line" + cnt.ToString(), true];
                        if (null != args.ConfigCategory)
                        {
                            bool success = cHLine.WriteDefaults(args);
                        }
                        cnt++;
                    }
                }

                // Reports whether the owning configuration persisted, not whether each line was
                // written.
                return config.Configuration.PersistChanges();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory config = eventArgs.ConfigCategory;
                if (GlobalConfig.IsEmbeddedCategory(config, this))
                {
                    config = GlobalConfig.CreateSubCategory(config, this, eventArgs.PrefixIndex);
                }
                if (null == config)
                {
                    return false;
                }

                // A missing Angle option or a null value resets the angle to Math.PI / 4. A value
                // that is not a boxed double makes the cast throw, and the catch turns that into
                // false.
                CyConfigOption angleOption = config.Options["Angle"];
                if (null != angleOption && angleOption.Value != null)
                    this.dAngle = (double)angleOption.Value;
                else
                    this.dAngle = Math.PI / 4;

                if (cHatchLineList != null)
                {
                    // Emptied before reading, so a configuration without Line1 leaves the design
                    // with no lines.
                    cHatchLineList.Clear();

                    CyDialogDefaultsEventArgs args = null;
                    int cnt = 1;                //NOTE: CONTROL LINES IN XML SHOULD BE NAMED 1.2.3...
                    // The condition never ends the loop; it stops at the first missing LineN, so
                    // with Line1, Line2 and Line4 only the first two are read. A line whose
                    // ReadDefaults fails is skipped, but numbering continues.
                    while ((args = new CyDialogDefaultsEventArgs()) != null)
                    {
                        args.ConfigCategory = config.Categories["Line" + cnt.ToString(), false];
                        if (null != args.ConfigCategory)
                        {
                            CustomHatchLine CHLine = new CustomHatchLine();
                            if (CHLine.ReadDefaults(args))
                                cHatchLineList.Add(CHLine);
                        }
                        cnt++;
                        if (null == args.ConfigCategory)
                            break;
                    }
                }

                // True once the angle and lines are read, even if some lines were skipped.
                return true;
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
                return false;
            }
        }
        #endregion
    }
}
