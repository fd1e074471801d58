using System.Collections;
using Brivelin.CyCatalog.Addresses;
using Brivelin.CyGUI.Controls.CatalogTreeView;

namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// The architect catalog of the database folder: its two roots, the branches read from the
    /// address catalog (200_Addresses) and the producers of the producer catalogs.
    /// </summary>
    internal class DatabaseDataElements
    {
        private readonly string _databasePath;

        public DatabaseDataElements(string databasePath)
        {
            _databasePath = databasePath;
        }

        /// <summary>
        /// The roots of the architect catalog.
        /// </summary>
        public ArrayList GetArchitectsFromDatabase()
        {
            ArrayList result = new ArrayList();
            result.Add(new UpObject(ProducerConstants.ProducerBranchId, ResourceHelper.GetString(ProducerConstants.ProducerBranchId)));
            result.Add(new UpObject(ProducerConstants.ProducerProductId, ResourceHelper.GetString(ProducerConstants.ProducerProductId)));
            return result;
        }

        /// <summary>
        /// Below the branch root: the occupation groups of the address catalog.
        /// </summary>
        public ArrayList GetDataFromArchitect(string id)
        {
            ArrayList result = new ArrayList();
            if (id == ProducerConstants.ProducerBranchId)
            {
                foreach (BusinessSegmentInfo segment in new AddressDataHandler().GetBusinessSegments())
                    result.Add(new UpObject(segment.ID, segment.Name));
            }
            return result;
        }

        /// <summary>
        /// The producers of the producer catalogs, by their folder.
        /// </summary>
        public ArrayList GetProductsFromDatabase()
        {
            ArrayList result = new ArrayList();
            foreach (CatalogTreeNodeProducerInfo producer in new AccessProvider(_databasePath).GetProducerNodes())
                result.Add(new UpObject(producer.RootDirectory, producer.PreviewDescription));
            return result;
        }
    }
}
