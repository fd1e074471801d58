using System;
using System.Collections;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.PlugIns.Diagnostics
{
    /// <summary>
    /// A specialized collection for getting information about a set of textures. Including reference to users
    /// of each of those textures.
    /// </summary>
    /// <seealso cref="ITexture"/>
    /// <seealso cref="TextureUsageInfo"/>
    public class TextureUsageInfoCollection : CollectionBase, ICloneable
    {

        #region Construction

        /// <summary>
        /// Initializes a new instance of the TextureUsageInfoCollection class that is empty and has the default initial capacity.
        /// </summary>
        /// 
        public TextureUsageInfoCollection()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the TextureUsageInfoCollection class with a specified set of textures.
        /// </summary>
        /// 
        public TextureUsageInfoCollection(ITextureList textures)
        {

            // A null list throws on enumeration; an empty list gives an empty collection. Users
            // are not searched here; call FindUsers afterwards.
            foreach (ITexture texture in textures)
            {
                TextureUsageInfo info = new TextureUsageInfo(texture);
                this.Add(info);
            }
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Create a deep copy of this collection.
        /// </summary>
        /// 
        public object Clone()
        {
            // Deep only down to the material lists: each info is rebuilt with its own list, while
            // textures and materials stay shared with the source.
            TextureUsageInfoCollection clone = new TextureUsageInfoCollection();

            IEnumerator iEnum = List.GetEnumerator();
            while (iEnum.MoveNext())
            {
                TextureUsageInfo oldInfo = (TextureUsageInfo)iEnum.Current;
                TextureUsageInfo newInfo = new TextureUsageInfo(oldInfo);
                clone.Add(newInfo);
            }

            return (object)clone;
        }


        #endregion

        #region Add and Remove

        /// <summary>
        /// Add a specified info object to this collection.
        /// </summary>
        /// 
        public void Add(TextureUsageInfo info)
        {
            if (info == null)
            {
                throw new BaseArgumentNullException("info");
            }
            else
            {
                // Duplicates are not checked, so the same info can be added more than once.
                int insertedIndex = this.List.Add((object)info);
                return;
            }
        }

        /// <summary>
        /// Add a specified info  object array to this collection.
        /// </summary>
        /// 
        public void AddRange(TextureUsageInfo[] infos)
        {
            if (infos == null)
            {
                throw new BaseArgumentNullException("infos");
            }
            else
            {
                // Stops at the first null element and throws, leaving the items before it already
                // added.
                for (int i = 0; i < infos.Length; i++)
                {
                    this.Add(infos[i]);
                }
                return;
            }
        }

        /// <summary>
        /// Add a specified info  object collection to this collection.
        /// </summary>
        /// 
        public void Add(TextureUsageInfoCollection infos)
        {
            if (infos == null)
            {
                throw new BaseArgumentNullException("infos");
            }
            else
            {
                // Counts and reads infos on every pass, so adding a collection to itself never
                // ends.
                for (int i = 0; i < infos.Count; i++)
                {
                    this.Add(infos[i]);
                }
                return;
            }
        }

        /// <summary>
        /// Insert the specified info to the collection at the desired index position.
        /// </summary>
        /// 
        public void Insert(int index, TextureUsageInfo info)
        {
            if (info == null)
            {
                throw new BaseArgumentNullException("info");
            }
            else
            {
                List.Insert(index, (object)info);
                return;
            }
        }

        #endregion

        #region Query

        /// <summary>
        /// Returns true if the given info object is found in the collection.
        /// </summary>
        /// 
        public bool Contains(TextureUsageInfo info)
        {
            if (info == null)
            {
                throw new BaseArgumentNullException("info");
            }
            else
            {
                // Goes through IndexOf, so a null argument throws rather than returning false.
                return (this.IndexOf(info) == -1) ? false : true;
            }
        }

        /// <summary>
        /// Returns the index of the given info object in the collection - if found otherwise returns -1.
        /// </summary>
        /// 
        public int IndexOf(TextureUsageInfo info)
        {
            if (info == null)
            {
                throw new BaseArgumentNullException("info");
            }
            else
            {
                for (int i = 0; i < this.Count; i++)
                {
                    // Compares references, so an equal copy such as one made by Clone is not
                    // found.
                    if (this[i] == info)
                    {
                        /* found */
                        return i;
                    }
                }
                return -1;
            }
        }

        /// <summary>
        /// Remove a specified info object from this collection.
        /// </summary>
        /// 
        public void Remove(TextureUsageInfo info)
        {
            if (info == null)
            {
                throw new BaseArgumentNullException("info");
            }
            else
            {
                // Removes only the first occurrence; if the info is missing, nothing changes.
                this.List.Remove((object)info);
            }
        }

        #endregion

        #region Operations

        /// <summary>
        /// Find the users for all of the textures in this collection.
        /// </summary>
        public void FindUsers()
        {
            // Refreshes every entry against the same scene, so each pass costs one full material
            // walk per texture.
            IEnumerator iEnum = this.GetEnumerator();
            while (iEnum.MoveNext())
            {
                TextureUsageInfo info = (TextureUsageInfo)iEnum.Current;
                info.FindUsers();
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Return the info at the given index.
        /// </summary>
        /// 
        public virtual TextureUsageInfo this[int index]
        {
            get
            {
                // Returns null if the stored item is not a TextureUsageInfo rather than throwing;
                // a bad index still throws.
                return List[index] as TextureUsageInfo;
            }
        }

        /// <summary>
        /// Return the info with the given <see cref="Guid">texture Guid</see>.
        /// </summary>
        public virtual TextureUsageInfo this[Guid textureGuid]
        {
            get
            {
                IEnumerator iEnum = this.List.GetEnumerator();
                while (iEnum.MoveNext())
                {
                    TextureUsageInfo info = (TextureUsageInfo)iEnum.Current;
                    // Throws if an info holds a null texture. If several infos share the same
                    // texture, the first one wins.
                    if (info.Texture.GUID == textureGuid)
                    {
                        return (info);
                    }
                }
                // Null means no texture in the collection has that Guid.
                return null;
            }
        }

        #endregion
    }
}
