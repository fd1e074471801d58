/*
 * Searches the list of BaseProperties by object Type and subtype using linear scans. Matching uses
 * Type equality, so a subclass of the requested object type does not match.
 */
namespace Brivelin.CyCore
{
    using Brivelin.CyCore.Collections;
    using System;

    public class BasePropertiesCollection : BasePropertiesCollList
    {
        public BasePropertiesCollection()
        {
        }

        /// <summary>
        /// Returns true if any entry matches, and appends every match to propsList without clearing
        /// it first. Passing null turns this into a plain existence test.
        /// </summary>
        public bool CollectBaseProperties(Type baseObjectType, int subType, BasePropertiesCollList propsList)
        {
            bool flag = false;
            foreach (BaseProperties current in this)
            {
                if ((current.BaseObjectType == baseObjectType) && (current.BaseObjectSubType == subType))
                {
                    flag = true;
                    if (propsList != null)
                    {
                        propsList.Add(current);
                    }
                }
            }
            return flag;
        }

        /// <summary>
        /// Returns the first match in the list's order, or null. When several properties classes
        /// share one key, which one comes back depends on that order.
        /// </summary>
        public BaseProperties FindBaseProperties(Type baseObjectType, int subType)
        {
            foreach (BaseProperties current in this)
            {
                if ((current.BaseObjectType == baseObjectType) && (current.BaseObjectSubType == subType))
                {
                    return current;
                }
            }
            return null;
        }

        public BaseProperties FindBaseProperties(Type baseObjectType, int subType, Type basePropertiesType)
        {
            foreach (BaseProperties current in this)
            {
                // Also requires the exact runtime class, so a subclass of basePropertiesType is
                // not found.
                if (((current.BaseObjectType == baseObjectType) && (current.BaseObjectSubType == subType)) && (current.GetType() == basePropertiesType))
                {
                    return current;
                }
            }
            return null;
        }

        public BasePropertiesCollList FindBasePropertiesList(Type baseObjectType, int subType)
        {
            // Always returns a new list, which is empty when nothing matches and never null.
            BasePropertiesCollList propertiesList = new BasePropertiesCollList();
            foreach (BaseProperties current in this)
            {
                if ((current.BaseObjectType == baseObjectType) && (current.BaseObjectSubType == subType))
                {
                    propertiesList.Add(current);
                }
            }
            return propertiesList;
        }
    }
}
