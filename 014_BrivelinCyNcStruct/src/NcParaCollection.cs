/*
 * Keeps NcPara objects in a list and looks them up by name, ignoring case and taking the first
 * match. Set either overwrites the value of an existing name or appends the given object. Clone
 * copies each entry through NcPara.Clone.
 */
namespace Brivelin.CyNcStruct
{

using System;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyNcStruct.Solids;

	/// <summary>
	/// 
	/// Collection of NcPara objects.
	/// 
	/// </summary>
	[Serializable]
	public class NcParaCollection : CollectionBase
	{
		public NcParaCollection()
		{
		}

		public NcParaCollection Clone()
		{
			NcParaCollection pOut = new NcParaCollection();
			foreach (NcPara o_para in this)
			{
				pOut.Add(o_para.Clone());
			}
			return pOut;
		}
		
		public void SetCapacity(int i)
		{ InnerList.Capacity = i; }
		
		public int Add(NcPara obj)
		{ return List.Add(obj); }
		
		/// <summary>
		/// A name that differs only in case, such as "%dicke" against "%DICKE", counts as existing.
		/// Only mVal is replaced, by a clone, and the stored object is returned; otherwise obj
		/// itself is appended and returned.
		/// </summary>
		public NcPara Set(NcPara obj)
		{ 
			foreach(NcPara para in this)
			{
				if (String.Compare(para.mName,obj.mName,true) == 0)
				{
					// update existing parameter
					para.mVal = obj.mVal.Clone();
					return para;
				}
			}
			
			// add if not exists
			int i = Add(obj);
			return obj;
		}

		public int IndexOf(NcPara obj)
		{ return List.IndexOf(obj); }
		
		public void Remove(NcPara obj)
		{ List.Remove(obj); }
		
		public void Insert(NcPara obj,int iPos)
		{ List.Insert(iPos,obj); }
		
		public NcPara this[int i]
		{
			get { return((NcPara) List[i]); }
			set { List[i] = value; }
		}

		public NcPara Find(string name)
		{
			foreach (NcPara p in this)
			{
				if (String.Compare(p.mName,name,true) == 0)
				{ return p; }
			}
			return null;
		}

		/// <summary>
		/// An unknown name yields 0, the same result as a parameter whose value is 0.
		/// </summary>
		public double FindDouble(string name)
		{
			NcPara p = Find(name);
			if (p==null)
			{ return 0; }
			return p.mVal.dVal;
		}
	}
	
}
