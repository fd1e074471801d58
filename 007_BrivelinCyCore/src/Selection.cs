/*
 * Pairs a picked object with its distance so that selections can be sorted. CompareTo orders by
 * distance alone, so sorting puts the nearest object first and equal distances compare as 0.
 * Comparing with anything that is not a Selection, null included, throws.
 */
using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	public class Selection : IComparable
	{
		public Selection(BaseObject baseObject, double distance)
		{
			selectedObject = baseObject;
			this.distance = distance;
		}

        #region Fields (2) 

		private BaseObject selectedObject;

		private double distance;

		#endregion Fields 

		#region Public Properties (2) 

		/// <summary>
		/// Gets the distance to the selected object.
		/// </summary>
		public double Distance
		{
			get
			{
				return distance;
			}
			set
			{
				distance = value;
			}
		}

		/// <summary>
		/// Gets the selected object.
		/// </summary>
		public BaseObject SelectedObject
		{
			get
			{
				return selectedObject;
			}
			set
			{
				selectedObject = value;
			}
		}

		#endregion Public Properties 

        #region Methods (1) 

		public int CompareTo(object obj)
		{
			if(obj is Selection)
			{
				Selection selection = (Selection)obj;
				// Ascending by distance. Example: 0.2 against 0.5 gives a negative result.
				return distance.CompareTo(selection.distance);
			}
			else
			{
				throw new BaseArgumentException(L1cr.L(WarningStrings.MustBeOfTypeSelection));
			}
		}

        #endregion Methods 
	}
}
