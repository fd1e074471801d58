/*
 * Holds one named string value and a flag that decides whether the value counts when nodes compare
 * their attributes. Custom serialization stores the three fields under the keys m_Name, m_Val and
 * m_bForCompare. The keys written in GetObjectData and those read in the deserializing constructor
 * must stay identical, or previously stored data no longer reads back. Clone builds a new
 * attribute with the same name, value and flag.
 */
namespace Brivelin.CyNcStruct
{
    using System;
    using System.Runtime.Serialization;
    using Brivelin.CyNcStruct.Solids;
    using Brivelin.CyMath;

	[Serializable]
	public class NcAttribute : ISerializable
	{
        /// <summary>
        /// When true, NcBaseNode.CompareParameter compares this attribute's value, ignoring case.
        /// </summary>
        public bool mIsForCompare;

        public string mName = "";

        public string mVal = "";

        public NcAttribute(string name, string val, bool isForCompare)
        {
            this.mName = name;
            this.mVal = val;
            this.mIsForCompare = isForCompare;
        }

        #region Seralization

        /// <remarks>
        /// Wird beim Casting von einer Datei aufgerufen (DeSerialisieren)
        /// </remarks>
        protected NcAttribute(SerializationInfo info, StreamingContext context)
        {
            // Reads back the same keys that GetObjectData writes.
            this.mName = (string)info.GetValue("m_Name", typeof(string));
            this.mVal = (string)info.GetValue("m_Val", typeof(string));
            this.mIsForCompare = (bool)info.GetValue("m_bForCompare", typeof(bool));
        }

        /// <remarks>
        /// Wird beim Casting in eine Datei aufgerufen (Serialisieren)
        /// </remarks>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("m_Name", this.mName);
            info.AddValue("m_Val", this.mVal);
            info.AddValue("m_bForCompare", this.mIsForCompare);
        }
        #endregion Seralization

        #region Copy

        public NcAttribute Clone()
        {
            NcAttribute newObj = new NcAttribute(this.mName, this.mVal, this.mIsForCompare);
            return newObj;
        }

        #endregion
    }
} // End Namespace
