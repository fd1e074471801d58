/*
 * A collection of Selection entries that also records the point where the pick was made and the
 * view map that was used.
 */
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	public class SelectionList : SelectionCollList
	{
		#region Constructors (2) 

		public SelectionList()
		{
		}

		public SelectionList(Vector3 point, IViewMapGeo viewMapGeo)
		{
			// Stores the reference it is given. Only the BangPoint setter makes its own copy.
			bangPoint = point;
			viewMap = viewMapGeo;
		}

		#endregion Constructors 

        #region Fields (2) 

		protected Vector3 bangPoint;

		protected IViewMapGeo viewMap;

		#endregion Fields 

		#region Properties (2) 

		public Vector3 BangPoint
		{
			get
			{
				return bangPoint;
			}
			set
			{
				if (value != null)
				{
					// The vector is copied, so later changes to the caller's vector do not move
					// the stored point. Null clears it.
					bangPoint = new Vector3(value);
				}
				else
				{
					bangPoint = null;
				}
			}
		}

		public IViewMapGeo ViewMap
		{
			get
			{
				return viewMap;
			}
			set
			{
				viewMap = value;
			}
		}

		#endregion Properties 

        #region Methods (1) 

		/// <summary>
		/// Linear scan comparing each entry's SelectedObject with ==. Every item must be a
		/// Selection, because foreach casts each one to it.
		/// </summary>
		public bool Contains(IBaseObject baseObject)
		{
			foreach (Selection selection in this)
			{
				if (selection.SelectedObject == baseObject)
				{
					return true;
				}
			}

			return false;
		}

        #endregion Methods 
	}
}
