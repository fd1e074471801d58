/*
 * Keeps an ordered list of BFoil entries with a selected flag for each, in two parallel lists that
 * share length and index. Add appends an entry with its flag set, and Remove drops both entries at
 * one index. The by-foil overloads look up the first matching index and forward to the by-index
 * ones. Index -1 in SetSelected stands for every entry.
 */
using System.Collections.Generic;

using Brivelin.CyCore;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	public class FoilSelectionList
	{
		/// <summary>
		/// Index i here pairs with index i in selections; each mutation changes both lists or
		/// neither.
		/// </summary>
		private readonly System.Collections.Generic.List<Brivelin.CyCore.BFoil> foils;

		private readonly System.Collections.Generic.List<bool> selections;

		public int Count
		{
			get
			{
				return this.foils.Count;
			}
		}

		public FoilSelectionList()
		{
			this.foils = new System.Collections.Generic.List<Brivelin.CyCore.BFoil>();
			this.selections = new System.Collections.Generic.List<bool>();
		}

		/// <summary>
		/// Builds independent lists holding the same entries and flags, so later adds, removes or
		/// flag changes on one list don't show in the other.
		/// </summary>
		public FoilSelectionList(Brivelin.CyCore.FoilSelectionList source)
		{
			this.foils = new System.Collections.Generic.List<Brivelin.CyCore.BFoil>(source.foils.Count);
			for (int i = 0; i < source.foils.Count; i++)
			{
				this.foils.Add(source.foils[i]);
			}
			this.selections = new System.Collections.Generic.List<bool>(source.selections.Count);
			for (int j = 0; j < source.selections.Count; j++)
			{
				this.selections.Add(source.selections[j]);
			}
		}

		/// <summary>
		/// New foils start selected, and the returned index is the new last position: 0 for the
		/// first Add, then 1 for a second. Duplicates and null are appended like any other entry.
		/// </summary>
		public int Add(Brivelin.CyCore.BFoil foil)
		{
			this.foils.Add(foil);
			this.selections.Add(true);
			return this.foils.Count - 1;
		}

		public bool Contains(Brivelin.CyCore.BFoil foil)
		{
			return this.foils.Contains(foil);
		}

		/// <summary>
		/// A foil not in the list is ignored, and with duplicates only the first match is removed.
		/// Entries after it shift down by one and keep their flags.
		/// </summary>
		public void Remove(Brivelin.CyCore.BFoil foil)
		{
			int num = this.foils.IndexOf(foil);
			if (num >= 0)
			{
				this.foils.RemoveAt(num);
				this.selections.RemoveAt(num);
			}
		}

		public Brivelin.CyCore.BFoil GetFoil(int index)
		{
			if (index < 0 || index >= this.foils.Count)
			{
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(A.UA.L(9338));
			}
			return this.foils[index];
		}

		public bool IsSelected(int index)
		{
			if (index < 0 || index >= this.selections.Count)
			{
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(A.UA.L(9338));
			}
			return this.selections[index];
		}

		/// <summary>
		/// Returns false for a foil that is not in the list instead of throwing.
		/// </summary>
		public bool IsSelected(Brivelin.CyCore.BFoil foil)
		{
			int num = this.foils.IndexOf(foil);
			if (num >= 0)
			{
				return this.IsSelected(num);
			}
			return false;
		}

		public void SetSelected(int index, bool selected)
		{
			// -1 sets every flag and does nothing on an empty list; any other index outside
			// 0..Count-1 throws.
			if (index == -1)
			{
				for (int i = 0; i < this.selections.Count; i++)
				{
					this.selections[i] = selected;
				}
				return;
			}
			if (index < 0 || index >= this.selections.Count)
			{
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(A.UA.L(9338));
			}
			this.selections[index] = selected;
		}

		/// <summary>
		/// A foil that is not in the list is ignored without an error.
		/// </summary>
		public void SetSelected(Brivelin.CyCore.BFoil foil, bool selected)
		{
			int num = this.foils.IndexOf(foil);
			if (num >= 0)
			{
				this.SetSelected(num, selected);
			}
		}

		public void InvertSelection()
		{
			for (int i = 0; i < this.selections.Count; i++)
			{
				this.selections[i] = !this.selections[i];
			}
		}
	}
}
