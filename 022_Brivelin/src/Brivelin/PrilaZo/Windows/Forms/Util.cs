using System;
using System.Windows.Forms;

namespace Brivelin.PrilaZo.Windows.Forms
{
	/// <summary> static class containing utility methods
	/// </summary>
	public sealed class Util
	{
		private Util()
		{
		}

		/// <summary>
		/// swaps two items in the ListBox
		/// </summary>
		/// <param name="listBox">the ListBox</param>
		/// <param name="index1">the first ListBox item index</param>
		/// <param name="index2">the second ListBox item index</param>
		/// <returns>the success of the operation</returns>
		public static bool SwapListBoxItems(ListBox listBox, int index1, int index2)
		{
			// Returns false instead of throwing for a null box or for any index outside
			// 0..Count-1. Equal indexes succeed and leave the list unchanged.
			if (listBox == null)
				return false;
			if (index1 < 0 || index1 >= listBox.Items.Count || index2 < 0 || index2 >= listBox.Items.Count)
				return false;
			// swap items
			object item = listBox.Items[index1];
			// The first item is held aside before it is overwritten, then placed at the second
			// index.
			listBox.Items[index1] = listBox.Items[index2];
			listBox.Items[index2] = item;
			return true;
		}
	}
}
