using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Collections;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyNcStruct.Lib3D
{
	public class RayXYZArray
	{
		private ArrayList mRays;
		public RayXYZArray()
		{
			mRays = new ArrayList();
		}
		/// <summary>
		/// Sorts the rays by the x of their origin
		/// </summary>
		/// <param name="raysIN"></param>
		/// <returns></returns>
		public static RayXYZArray SortX(RayXYZArray raysIN)
		{
			// The result holds the same ray objects as raysIN in a list of its own; only its list
			// entries are swapped, so raysIN and its rays stay unchanged.
			RayXYZArray res = new RayXYZArray();
			res.AddRange(raysIN);
			// Shell Sort, from Wikipedia
			int i, j, k, // loop counters
				size = raysIN.Rays.Count;
			for (i = size /2; i > 0; i = i / 2)
			{
				for(j = i; j < size; j++)
				{
					for(k = j - i; k >= 0 && res.Item(k).Org.x > res.Item(k+i).Org.x; k -= i)
					{
						RayXYZ t = res.Item(k);
						res.mRays[k] = res.mRays[k+i];
						res.mRays[k+i] = t;
					}
				}
			}
			return res;
		}
		public int Count
		{
			get
			{
				return mRays.Count;
			}
		}
		public RayXYZ Item(int i)
		{
			return mRays[i] as RayXYZ;
		}
		public void Add(RayXYZ r)
		{
			int i = mRays.Add(r);
		}
		public void AddRange(RayXYZArray rays)
		{
			mRays.AddRange(rays.mRays);
		}
		public ArrayList Rays
		{
			get
			{
				return mRays;
			}
		}
	}
}
