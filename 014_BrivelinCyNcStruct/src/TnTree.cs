/*
 * TnActiveFlags records two node references and a three-state flag (nothing set, standing,
 * overhead). TnActiveFlagsCollection is a typed list of these objects.
 */
using System;

namespace Brivelin.CyNcStruct
{
	namespace Solids
	{
		using System.Collections;
		using Brivelin.PrilaZo;
		using Brivelin.CyMath;
		using Brivelin.CySolid;

		class TnActiveFlags
		{
			public NcNode rootAddedNode;
			public NcNode currentNodeFrontier;

			/// <summary>
			/// 0 means nothing is set. Each setter overwrites the other's value, so
			/// pIsValidStanding and pIsValidOverhead are never both true.
			/// </summary>
			int flags=0;

			// Set primary flag : allow 3 states:
			//     nothing set / standing only / overhead only
			public void SetPrimaryFlagStanding() 
				{ flags = 1; }
			public void SetPrimaryFlagOverhead() 
				{ flags = 2; }

			public bool pIsValidStanding 
				{ get { return flags == 1; } }
			public bool pIsValidOverhead 
				{ get { return flags ==2 ; } }

		}
		
		class TnActiveFlagsCollection : CollectionBase
		{
			public TnActiveFlagsCollection()
			{
			}

			public int Add(TnActiveFlags obj)
			{ return List.Add(obj); }
	    
			public int IndexOf(TnActiveFlags obj)
			{ return List.IndexOf(obj); }
	    
			public void Remove(TnActiveFlags obj)
			{ List.Remove(obj); }
	    
			public void Insert(TnActiveFlags obj,int iPos)
			{ List.Insert(iPos,obj); }
	    
			public TnActiveFlags this[int i]
			{
				get { return((TnActiveFlags) List[i]); }
				set { List[i] = value; }
			}
		}
	}

}
