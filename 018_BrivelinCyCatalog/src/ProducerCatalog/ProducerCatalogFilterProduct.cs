/*
 * Holds the settings for a producer catalog product filter: a filter kind, a list of producer
 * nodes and a price range. The producer list is loaded from the database once, when the object is
 * built. The kind and the prices can be changed afterwards through the properties.
 */
using System;
using System.Collections;
using Brivelin.PrilaZo;


namespace Brivelin.CyCatalog.ProducerCatalog
{
    public class ProducerCatalogFilterProduct : ProducerCatalogFilter
    {		
        #region Private fields
        private CatalogFilterEnum filterType;
        private ArrayList _producerList;
        /// <summary>
        /// Both price bounds stay 0 until set, and the setters store any value without checking it
        /// against the other bound.
        /// </summary>
        private double _maxPrice;
        private double _minPrice;
        #endregion
        #region Constructor
        public ProducerCatalogFilterProduct(string ID, string searchString, CatalogFilterEnum Enum, bool filterCompanies) : base(ID, searchString)
        {
            filterType = Enum;
            // Loads producer nodes from the configured database path when the filter is built,
            // passing filterCompanies through to GetProducerNodes.
            _producerList = new AccessProvider(GlobalConfig.DatabasePath).GetProducerNodes(filterCompanies);			
        }
        #endregion
        #region PublicProperties

        public CatalogFilterEnum Type
        {
            get
            {
                return filterType;
            }
            set
            {
                filterType = value;
            }
        }
        /// <summary>
        /// The getter returns the stored list itself, so changes made through it affect this
        /// filter, and setting it replaces the nodes loaded by the constructor.
        /// </summary>
        public ArrayList ProducerList
        {
            get
            {
                return _producerList;
            }
            set
            {
                _producerList = value;
            }
        }
        public double MaxPrice
        {
            get
            {
                return _maxPrice;
            }
            set
            {
                _maxPrice = value;
            }
        }
        public double MinPrice
        {
            get
            {
                return _minPrice;
            }
            set
            {
                _minPrice = value;
            }
        }
        #endregion
    }
}
