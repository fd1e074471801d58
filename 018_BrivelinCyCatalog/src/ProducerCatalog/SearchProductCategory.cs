using System.Collections;
using Brivelin.CyGUI.Controls.CatalogTreeView;

namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// The product categories of the producer catalogs in the database folder, for the product
    /// search: the top categories of all producers, and the sub-categories of one category.
    /// </summary>
    internal class SearchProductCategory
    {
        private readonly AccessProvider _provider;

        public SearchProductCategory(string databasePath)
        {
            _provider = new AccessProvider(databasePath);
        }

        /// <summary>
        /// The top categories of all producers, once per key.
        /// </summary>
        public ArrayList ProductCategories()
        {
            ArrayList result = new ArrayList();
            Hashtable keys = new Hashtable();
            foreach (CatalogTreeNodeProducerInfo producer in _provider.GetProducerNodes())
                AddCategories(_provider.GetProductNodes(producer, null), CategoryKeys.ROOT_KEY, keys, result);
            return result;
        }

        /// <summary>
        /// The sub-categories of the category of the given key, in every producer that has it.
        /// </summary>
        public ArrayList productSubCategories(string key)
        {
            ArrayList result = new ArrayList();
            Hashtable keys = new Hashtable();
            foreach (CatalogTreeNodeProducerInfo producer in _provider.GetProducerNodes())
            {
                foreach (object node in _provider.GetProductNodes(producer, null))
                {
                    CatalogTreeNodeCategory category = node as CatalogTreeNodeCategory;
                    if (category != null && category.CategoryDBID == key)
                        AddCategories(_provider.GetProductNodes(category, null), key, keys, result);
                }
            }
            return result;
        }

        private static void AddCategories(ArrayList nodes, string parentKey, Hashtable keys, ArrayList result)
        {
            foreach (object node in nodes)
            {
                CatalogTreeNodeCategory category = node as CatalogTreeNodeCategory;
                if (category == null || keys.ContainsKey(category.CategoryDBID))
                    continue;
                keys.Add(category.CategoryDBID, null);
                TreeCategoryItem item = new TreeCategoryItem();
                item.Key = category.CategoryDBID;
                item.ParentKey = parentKey;
                item.DisplayText = category.PreviewDescription;
                result.Add(item);
            }
        }
    }
}
