/*
 * Groups an ordered list of EnevSuperLayer objects with the percentage of the superstructure that
 * this section covers. Cloning goes through the copy constructor, which hands off to CopyValuesTo
 * after the base copy. CopyValuesTo copies the percentage and has the layer list copy its values
 * into the destination's existing list. Serialization stores the list and the percentage under
 * fixed keys, and Compare walks the layers pairwise with EnevSuperLayer.Compare.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    /// <summary>
    /// Summary description for EnevSuperLayerSection.
    /// </summary>
    [Serializable()]
    public class EnevSuperLayerSection : EnevBaseObject, ICopyable<EnevSuperLayerSection>, IEnevSuperLayerSection, ICloneable, System.Runtime.Serialization.ISerializable
    {
        #region Construction and Clone
        public EnevSuperLayerSection()
        {
        }
        /// <summary>
        /// copy constructor
        /// </summary>
        /// <param name="source"></param>
        public EnevSuperLayerSection(EnevSuperLayerSection source)
            : base(source)
        {
            // Runs after base(source), so des.layerList is still the fresh list from the field
            // initializer when the list copy happens.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// deserilization constructor
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected EnevSuperLayerSection(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            try
            {
                // If this read fails, the list stays the initializer list, the percentage is not
                // read and stays 0, and the error is only logged.
                this.layerList = (BaseList<EnevSuperLayer>)info.GetValue("layerList", typeof(BaseList<EnevSuperLayer>));
                this.percentage = info.GetDouble("percentage");
            }
            catch (Exception exc)
            {
                CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// serialization function.  
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            try
            {
                // Errors while adding values are logged and swallowed, so the stream may then lack
                // one or both keys.
                info.AddValue("layerList", this.layerList);
                info.AddValue("percentage", this.percentage);
            }
            catch (Exception exc)
            {
                CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// implements ICloneable
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            return new EnevSuperLayerSection(this);
        }
        /// <summary>
        /// copies values from take into this
        /// </summary>
        /// <param name="source"></param>
        public void CopyValuesFrom(EnevSuperLayerSection source)
        {
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// copies to a destination
        /// </summary>
        /// <param name="des"></param>
        public void CopyValuesTo(EnevSuperLayerSection des)
        {
            base.CopyValuesTo(des);
            // Both lists must be non-null; a NullReferenceException here is not caught by this
            // method.
            layerList.CopyValuesTo(des.layerList);
            des.percentage = percentage;
        }
        #endregion Construction and Clone


        #region auttributes

        private BaseList<EnevSuperLayer> layerList = new BaseList<EnevSuperLayer>();
        public BaseList<EnevSuperLayer>  LayerList
        {
            get { return layerList;}
            // Setting the list replaces the reference, whereas CopyValuesTo writes into the
            // destination's existing list.
            set { layerList = value;}
        }
        private double percentage=0;
        /// <summary>
        /// percentage of the super section that belongs to this super section
        /// </summary>
        public double Percentage
        {
            get { return percentage; }
            set { percentage = value; }
        }

        #endregion auttributes

        /// <summary>
        /// Receives two sections and evaluates whether they are equal within a certain
        /// tolerance
        /// </summary>
        /// <returns>true if equal</returns>
        public static bool Compare(EnevSuperLayerSection esl1, EnevSuperLayerSection esl2, double dTol)
        {
            try
            {
                // Example: percentages 50 and 50.0004 with dTol 0.001 pass this check, while 50
                // and 60 fail at once.
                if (Math.Abs(esl1.Percentage - esl2.Percentage) > dTol)
                    return false;
                if (esl1.LayerList.Count != esl2.LayerList.Count)
                    return false;
                // Layers are matched by index, so the same layers in a different order count as
                // not equal.
                for (int i = 0; i < esl1.LayerList.Count; i++)
                {
                    if (!EnevSuperLayer.Compare(esl1.LayerList[i], esl2.layerList[i], dTol))
                        return false;
                }
                return true;
            }
            catch (Exception exc)
            {
                // Any exception, for example from a null section or a null list, is logged and
                // treated as not equal.
                CyUtil.Logging.Log(null, exc.StackTrace, LoggingType.Error);
                return false;
            }
        } 

    }
}
