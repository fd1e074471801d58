/*
 * Keeps a most-recently-added list of at most 20 custom hatch IDs with use counts, plus a static
 * sort that orders such a list by count, highest first. AddCustomHatchName either raises the count
 * of an existing entry or puts a new one at the front, evicting the least-used entry when the list
 * is full. UserCustomHatches returns the stored list itself, so sorting it reorders what this
 * instance keeps.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    public class UsedCustomHatches
    {
        private List<UsedCustomHatchItem> m_UsedCustomHatches = new List<UsedCustomHatchItem>();
        public UsedCustomHatches()
        {

        }

        /// <summary>
        /// Sorts in place as a shell sort with gaps n/2, n/4, down to 1, descending by CntUsed. It
        /// is not stable, and lists of 0 or 1 items are left unchanged. Example, counts [1,3,2]:
        /// n/2 is 1, giving [3,1,2] at i=1 and then [3,2,1] at i=2.
        /// </summary>
        public static void SortCustomHatches(List<UsedCustomHatchItem> sortedList)
        {
            int n = sortedList.Count;
            // Shell sort, descending by usage count
            for (int increment = n / 2; increment > 0; increment /= 2)
            {
                for (int i = increment; i < n; i++)
                {
                    int j = i - increment;
                    while (j >= 0 && sortedList[j].CntUsed < sortedList[j + increment].CntUsed)
                    {
                        int k = j + increment;
                        UsedCustomHatchItem KeyItem = sortedList[j];
                        sortedList[j] = sortedList[k];
                        sortedList[k] = KeyItem;
                        j -= increment;
                    }
                }
            }
        }

        public void AddCustomHatchName(Guid id)
        {
            try
            {
                // Guid.Empty is never stored or counted.
                if (id == Guid.Empty)
                {
                    return;
                }
                UsedCustomHatchItem Item = null;
                foreach (UsedCustomHatchItem item in m_UsedCustomHatches)
                {
                    if (object.Equals(item.HatchID, id))
                    {
                        Item = item;
                        break;
                    }
                }
                if (Item != null)
                {
                    Item.m_CntUsed++;
                    return;
                }
                // The limit of 20 is enforced only here. The scan uses <=, so among equally
                // least-used entries the last in list order is evicted; with 20 entries all at 0,
                // index 19 goes.
                if (m_UsedCustomHatches.Count >= 20)
                {
                    UsedCustomHatchItem minUsedItem = m_UsedCustomHatches[0];
                    for (int i = 1; i < m_UsedCustomHatches.Count; i++)
                    {
                        if (m_UsedCustomHatches[i].CntUsed <= minUsedItem.CntUsed)
                        {
                            minUsedItem = m_UsedCustomHatches[i];
                        }
                    }
                    bool remove = m_UsedCustomHatches.Remove(minUsedItem);
                    // New entries go to index 0 with count 0, and adding the same ID again raises
                    // that count to 1.
                    m_UsedCustomHatches.Insert(0, new UsedCustomHatchItem(id));
                }
                else
                {
                    m_UsedCustomHatches.Insert(0, new UsedCustomHatchItem(id));
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Returns the stored list, not a copy, so changes made through it apply to later
        /// AddCustomHatchName calls.
        /// </summary>
        public List<UsedCustomHatchItem> UserCustomHatches
        {
            get
            {
                return m_UsedCustomHatches;
            }
        }
    }
}
