namespace Brivelin.CyNcStruct
{

using System;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath;

	/// <summary>
	/// 
	/// Base Class for matching NcNodes.
	/// 
	/// </summary>
	public class NcNodeFilterBase
	{
		private object tag=null;
		
		public NcNodeFilterBase ()
		{
		}

		// Tags
		public object Tag { get { return tag; } set { tag=value; } }
		// Methods
		public virtual bool IsIn(NcBaseNode n) { return false; }
	}

	
	/// <summary>
	/// 
	/// Matches NcNode by a given Typ
	/// 
	/// </summary>
	public class NcNodeFilterSingle : NcNodeFilterBase
	{
		private int typ=-1;
		
		public NcNodeFilterSingle (int id)
		{ typ=id; }

		/// <summary>
		/// Matches only the one exact Typ given at construction; the default -1 is replaced by
		/// every constructor call.
		/// </summary>
		public override bool IsIn(NcBaseNode n)
		{ 
			return n.Typ == typ; 
		}
	}

	
	/// <summary>
	/// 
	/// Matches NcNode by first and last Typ
	/// (the NcNode Typ has to be in range [first..last]).
	/// 
	/// </summary>
	public class NcNodeFilterPair : NcNodeFilterBase
	{
		private int begintype=-1;
		private int endtype=-1;

		public NcNodeFilterPair (int begin,int end)
		{ begintype=begin; endtype=end; } 

		/// <summary>
		/// Both bounds are inclusive, so a pair with begin greater than end matches no node.
		/// </summary>
		public override bool IsIn(NcBaseNode n)
		{
			return (n.Typ >= begintype && n.Typ <= endtype);
		}
	}

	
	/// <summary>
	/// 
	/// Collection of NcNodeFilter objects.
	/// Uses NcNodeFilterBase for Matching Logic.
	/// 
	/// (Useful for FindNodes().)
	/// 
	/// </summary>
	public class NcNodeFilterCollection : CollectionBase
	{
		public NcNodeFilterCollection ()
		{
		}

		/// <summary>
		/// True if any filter matches; an empty collection matches nothing.
		/// </summary>
		public bool IsIn(NcBaseNode n)
		{  
			foreach (NcNodeFilterBase o_filter in this)
			{
				if (o_filter.IsIn(n))
				{   return true;   }
			}
			
			return false;
		}

		/// <summary>
		/// Filters are tried in list order and the first match wins, so insertion order decides
		/// which Tag a caller gets back.
		/// </summary>
		public NcNodeFilterBase FindEntry(NcBaseNode n)
		{
			foreach (NcNodeFilterBase o_filter in this)
			{
				if (o_filter.IsIn(n))
				{  return o_filter;  }
			}
			
			return null;
		}

		public int Add(NcNodeFilterBase obj)
		{ return List.Add(obj); }

		public int IndexOf(NcNodeFilterBase obj)
		{ return List.IndexOf(obj); }

		public void Remove(NcNodeFilterBase obj)
		{ List.Remove(obj); }

		public void Insert(NcNodeFilterBase obj,int iPos)
		{ List.Insert(iPos,obj); }

		public NcNodeFilterBase this[int i]
		{
			get { return((NcNodeFilterBase) List[i]); }
			set { List[i] = value; }
		}
	}
	
}
