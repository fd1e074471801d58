/*
 * A growable list of integers built on CollectionBase, where each int is held in an IntegerObject
 * wrapper and read back through its Value. The constructors, the int overloads of Add and Clone
 * all make new wrappers from the source values, so a copied collection shares no wrapper objects
 * with its source.
 */
using System;
using System.Collections;

namespace Brivelin.CyMath.Collections
{
	public class IntegerCollection: CollectionBase,ICloneable
	{
		
		#region  Constructors
		public IntegerCollection()
		{
			
		}

		public IntegerCollection(Int32[] intArray)
		{
			for (Int32 i = 0; i < intArray.Length; i++)
			{
				Int32 ignoredInt = this.Add(new IntegerObject(intArray[i]));
			}
		}
	
		public IntegerCollection(IntegerCollection intCollection)
		{
            for (Int32 i = 0; i < intCollection.Count; i++)
            {
                this.Add(new IntegerObject(intCollection[i].Value));
            }
		}
		#endregion

		#region  Methods
		public Int32 Add(IntegerObject val)
		{
			return base.List.Add(val);
		}
	
		public Int32 Add(Int32 val)
		{
			return base.List.Add(new IntegerObject(val));
		}

		
		/// <summary>
		/// A null collection is ignored and nothing is added.
		/// </summary>
		public void Add(IntegerCollection intCollection)
		{
			if(null==intCollection)
				return;
			for (Int32 i = 0, count = intCollection.Count; i < count; i++)
			{
				Int32 ignoredInt = base.List.Add(new IntegerObject(intCollection[i].Value));
			}
		}

		public Int32 IndexOf(IntegerObject val)
		{
			return base.List.IndexOf(val);
		}
	
		/// <summary>
		/// Matches by Value rather than by wrapper, scanning from the start and returning -1 when
		/// absent.
		/// </summary>
		public Int32 IndexOf(Int32 val)
		{
		
			for (Int32 i = 0; i < this.Count; i++)
			{
				if (val == this[i].Value) 
				{
					return i;
				}
			}
			return -1;
		}

		public void Remove(IntegerObject val)
		{
			base.List.Remove(val);
		}
	
		/// <summary>
		/// Removes every occurrence, searching again from the start after each removal; for
		/// example, removing 3 from [3,5,3] leaves [5].
		/// </summary>
		public void Remove(Int32 val)
		{
            for (Int32 index = this.IndexOf(val); -1 < index; index = this.IndexOf(val))
		    {
				this.RemoveAt(index );
		    }	
		}

		public Int32 GetMinValue()
		{
			// An empty collection returns int.MaxValue.
			Int32 minVal = int.MaxValue;
			foreach (IntegerObject io in this)
			{
				if(io.Value<minVal)
					minVal=io.Value;
			}
			return minVal;
		}
		#endregion

		#region  Indexer
		public IntegerObject this[Int32 i]
		{
			get{return ((IntegerObject)base.List[i]);}
			set{base.List[i] = value;}
		}
		#endregion

		#region ICloneable Members

		public object Clone()
		{
			IntegerCollection newIC =new IntegerCollection();
			foreach (IntegerObject io in this)
			{
				Int32 ignoredInt = newIC.Add(new IntegerObject(io.Value));
			}
			return newIC;
		}

		#endregion
	}
}
