namespace Brivelin.CyNcStruct
{
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyNcStruct.Solids;

	/// <summary>
	/// 
	/// Basic parameter, variable.
	/// 
	/// Currently this are pairs of name and value
	/// mName	string		variable name 
	/// mVal	NcParaValue	double value and optional expression string 
	/// 
	/// </summary>
	[Serializable]
	public class NcPara : ISerializable
	{
		public NcParaValue mVal = null;
		public string mName = "";

		public NcPara ()
		{
			mVal = new NcParaValue();
		}
		
		/// <summary>
		/// A parameter holding a plain number.
		/// </summary>
		public NcPara (string name,double doubleVal) : this(name,doubleVal,"")
		{
		}

		public NcPara (string name,double doubleVal,string stringVal)
		{
			mVal = new NcParaValue(doubleVal,stringVal);
			mName = name;
		}

		// Implement Interface ISerializable
		protected NcPara(SerializationInfo info, StreamingContext context) 
		{
			// The keys read here must stay identical to those written in GetObjectData or stored
			// data will not load.
			mVal = (NcParaValue)info.GetValue("mVal",typeof(NcParaValue));
			mName = (string)info.GetValue("mName",typeof(string));
		}
		public virtual void GetObjectData(SerializationInfo info,
			StreamingContext context) 
		{
			info.AddValue("mVal",mVal);
			info.AddValue("mName",mName);
		}

		// Public Interfaces
	    public void ComputeValues(NcBaseObj baseObj,NcParaCollection parentParaList) 
		{
			// Any exception from evaluation is swallowed, leaving the previous numeric value in
			// place.
			try { mVal.ComputeValues(baseObj,parentParaList); }
			catch { } 
		}
		/// <summary>
		/// Deep copy: the value is cloned, so editing the copy never changes this parameter.
		/// </summary>
		public NcPara Clone()
		{
			NcPara pOut = new NcPara();
			pOut.mVal = mVal.Clone();
			pOut.mName = mName;
			return pOut;
		}
  	}
}
