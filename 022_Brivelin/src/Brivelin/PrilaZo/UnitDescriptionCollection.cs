/*
 * Keeps an ordered list of UnitDescription items on top of CollectionBase and refuses null
 * wherever an item is passed in. The array and collection overloads feed each element through the
 * single-item Add, so they share its null check. Lookups scan the list from the start and return
 * the first match, whether by position, by ID byte or by localized name. Clone builds a second
 * collection whose entries are each made with the UnitDescription constructor that takes an
 * existing item.
 */
using System;
using System.Collections;

namespace Brivelin.PrilaZo
{
    public class UnitDescriptionCollection : CollectionBase, ICloneable
    {
        /// <summary>
        /// public constructor
        /// </summary>
        public UnitDescriptionCollection()
        {
        }

        ///<summary>
        ///Clones the specified List.
        ///</summary>
        ///<returns>A clone of the List.</returns>
        public object Clone()
        {
            // The clone gets its own list, and each entry is built with new UnitDescription(item)
            // instead of reusing the reference being iterated.
            UnitDescriptionCollection clone = new UnitDescriptionCollection();
            foreach (UnitDescription item in this.List)
                clone.Add(new UnitDescription(item));
            return clone;
        }

        // add a UnitDescription
        public void Add(UnitDescription description)
        {
            if (description == null)
                throw new BaseArgumentNullException("UnitDescriptionCollection::Add(): description is null.'");
            this.List.Add(description);
        }

        // add a UnitDescription array
        public void AddRange(UnitDescription[] descriptions)
        {
            if (descriptions == null)
                throw new BaseArgumentNullException("UnitDescriptionCollection::AddRange(): 'descriptions' is null.");
            // Elements are added one at a time through Add, so a null element throws after the
            // ones before it were added; for {a, null, b} the collection keeps a and the call
            // throws at index 1.
            for (int i = 0; i < descriptions.Length; i++)
                this.Add(descriptions[i]);
        }

        // add the items of a UnitDescriptionCollection
        public void Add(UnitDescriptionCollection descriptions)
        {
            if (descriptions == null)
                throw new BaseArgumentNullException("UnitDescriptionCollection::AddRange(): 'descriptions' is null.");
            // Reads the source through its int indexer up to its Count, and sends each item
            // through Add and its null check.
            int i = 0;
            while (i < descriptions.Count)
                this.Add( descriptions[ i++ ] );
        }

        // insert a UnitDescription at the given index
        public void Insert(int index, UnitDescription description)
        {
            if (description == null)
                throw new BaseArgumentNullException("UnitDescriptionCollection::Insert(): 'description' is null.");
            // List.Insert accepts any index from 0 through Count, where Count appends at the end;
            // other indexes throw ArgumentOutOfRangeException.
            this.List.Insert(index, description);
        }

        // check whether the List contains a given UnitDescription
        public bool Contains(UnitDescription description)
        {
            if (description == null)
                throw new BaseArgumentNullException("UnitDescriptionCollection::Contains(): 'description' is null.");
            // Uses the same comparison as IndexOf, so containment follows the == operator between
            // UnitDescription values, not a search by ID or name.
            return ( this.IndexOf( description ) != -1 );
        }

        // get the index of the given UnitDescription
        public int IndexOf(UnitDescription description)
        {
            if (description == null)
                throw new BaseArgumentNullException("UnitDescriptionCollection::IndexOf(): 'description' is null.");
            // Linear scan from index 0 with ==; returns the first matching position, or -1 when
            // nothing matches, as for an empty collection.
            for (int i = 0; i < this.Count; i++)
                if (this[i] == description)
                    return i;
            return -1;
        }

        // remove a given UnitDescription
        public void Remove(UnitDescription description)
        {
            if (description == null)
                throw new BaseArgumentNullException("UnitDescriptionCollection::Remove(): 'description' is null.");
            // List.Remove takes out only the first entry it finds equal to the argument.
            this.List.Remove(description);
        }

        // this[index]
        public virtual UnitDescription this[int index]
        {
            get
            {
                // The as cast yields null instead of throwing if the slot holds something other
                // than a UnitDescription; an index outside 0..Count-1 throws from List.
                return this.List[ index ] as UnitDescription;
            }
        }

        // this[descriptionID]
        public virtual UnitDescription this[ byte descriptionID ]
        {
            get
            {
                // Returns the first entry whose ID equals the byte, or null when none does; Add
                // does not reject duplicate IDs, so a later entry with a repeated ID is never
                // returned here.
                foreach( UnitDescription description in this.List )
                {
                    if( description.ID == descriptionID )
                        return description;
                }
                return null;
            }
        }

        // this[descriptionName]
        public virtual UnitDescription this[ string localizedName ]
        {
            get
            {
                // Needs an exact == match on LocalizedName, not a case-insensitive one; the first
                // match wins and null comes back when nothing matches.
                foreach( UnitDescription description in this.List )
                {
                    if( description.LocalizedName == localizedName )
                        return description;
                }
                return null;
            }
        }
    } // UnitDescriptionCollection

} // namespace Brivelin.CyUtil
