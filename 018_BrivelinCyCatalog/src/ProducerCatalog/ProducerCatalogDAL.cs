using System.Collections;
using Brivelin.CyCatalog.Addresses;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// The regions of the database folder for the producer search: the federal states of the
    /// address catalog (200_Addresses/BT_Regionen.xml) are the top regions; the data holds no
    /// regions below them.
    /// </summary>
    internal class ProducerCatalogDAL
    {
        /// <summary>
        /// The parent key of the top regions (its own name; the table is in no file).
        /// </summary>
        internal const string StrProducerCatalogTopNodeKey = "StrProducerCatalogTopNodeKey";

        public ProducerCatalogDAL(string databasePath)
        {
        }

        public ArrayList GetRegions()
        {
            ArrayList result = new ArrayList();
            foreach (StringObjectPair pair in new AddressDataHandler().FederalStates)
            {
                ProducerCatalogRegion region = new ProducerCatalogRegion();
                region.Key = pair.Key;
                region.Name = pair.Value as string;
                region.ParentKey = StrProducerCatalogTopNodeKey;
                result.Add(region);
            }
            return result;
        }

        /// <summary>
        /// The regions inside the given one.
        /// </summary>
        public ArrayList GetCounties(string regionKey)
        {
            ArrayList result = new ArrayList();
            foreach (ProducerCatalogRegion region in GetRegions())
            {
                if (region.ParentKey == regionKey)
                    result.Add(region);
            }
            return result;
        }
    }
}
