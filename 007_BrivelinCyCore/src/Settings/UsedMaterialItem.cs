/*
 * Holds one material name with a use counter. CommonSettings.AddMaterialName raises the counter on
 * each repeated, case-insensitive match, and drops the entry with the lowest count when a new name
 * arrives while 20 entries are already held.
 */
namespace Brivelin.CyCore.Settings
{
    public class UsedMaterialItem
    {
        private string matName;
        internal int cntUsed; // Zähler erforderlich bei mehr als 20 genutzten Materialien

        public UsedMaterialItem(string matName)
        {
            this.cntUsed = 0;
            this.matName = matName;
        }

        public UsedMaterialItem(string matName, int cntUsed)
        {
            this.cntUsed = cntUsed;
            this.matName = matName;
        }

        public string MatName
        {
            get { return this.matName; }
        }

        public int CntUsed
        {
            get
            {
                return this.cntUsed;
            }
        }
    }
}
