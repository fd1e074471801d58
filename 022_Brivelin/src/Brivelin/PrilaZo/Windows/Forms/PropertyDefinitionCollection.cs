/*
 * Wraps CollectionBase so that items go in as PropertyDefinition and come out already cast.
 * Positions follow the order of insertion and assignment.
 */
using System.Collections;

namespace Brivelin.PrilaZo.Windows.Forms
{
    /// <summary>
    /// The property definitions of a <see cref="PropertyContainer"/>, in the order they are shown.
    /// </summary>
    public class PropertyDefinitionCollection : CollectionBase
    {
        public int Add(PropertyDefinition value)
        {
            return this.InnerList.Add(value);
        }

        /// <summary>
        /// Removing a definition that is not in the list does nothing.
        /// </summary>
        public void Remove(PropertyDefinition value)
        {
            this.InnerList.Remove(value);
        }

        public bool Contains(PropertyDefinition value)
        {
            return this.InnerList.Contains(value);
        }

        public PropertyDefinition this[int index]
        {
            get { return (PropertyDefinition)this.InnerList[index]; }
            set { this.InnerList[index] = value; }
        }
    }
}
