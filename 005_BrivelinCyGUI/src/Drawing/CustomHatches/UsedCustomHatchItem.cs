/*
 * Pairs a hatch Guid with a use count. The count is internal so UsedCustomHatches can increment
 * it, while other code reads it only through CntUsed.
 */
using System;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    public class UsedCustomHatchItem
    {
        Guid m_CustomHatchID;
        internal int m_CntUsed;

        public UsedCustomHatchItem(Guid hatchID)
        {
            m_CntUsed = 0;
            m_CustomHatchID = hatchID;
        }

        /// <summary>
        /// Lets a caller restore a known count, for example when rebuilding the list.
        /// </summary>
        public UsedCustomHatchItem(Guid hatchID, int cntUsed)
        {
            m_CntUsed = cntUsed;
            m_CustomHatchID = hatchID;
        }
        public Guid HatchID
        {
            get { return m_CustomHatchID; }
        }
        public int CntUsed
        {
            get { return m_CntUsed; }
        }
    }
}
