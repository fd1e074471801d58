using System;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.PlugIns.Diagnostics
{
    /// <summary>
    /// Provides information about a texture. Including materials with reference to this texture.
    /// </summary>
    /// <seealso cref="ITexture"/>
    /// <seealso cref="TextureUsageInfoCollection"/>
    public class TextureUsageInfo : ICloneable
    {
        /// <summary>
        /// Texture whose users are searched; set once in the constructor and never replaced, so it
        /// can be null if a null texture was passed in.
        /// </summary>
        private ITexture  texture = null;
        private MaterialList users = null;

        /// <summary>
        /// Initializes a new instance of the <see cref="TextureUsageInfo"/> class with a reference
        /// to a texture.
        /// </summary>
        /// <param name="texture">Texture used by the <see cref="TextureUsageInfo"/> object.</param>
        public TextureUsageInfo(ITexture texture)
        {
            this.texture = texture;
            // Starts empty; FindUsers fills it, so Users is empty until that has been called.
            users = new MaterialList();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TextureUsageInfo"/> class with a reference
        /// to another one.
        /// </summary>
        /// <param name="source">Texture usage used by the <see cref="TextureUsageInfo"/> object.</param>
        public TextureUsageInfo(TextureUsageInfo source)
        {
            this.texture = source.texture;
            // The list is cloned but the texture and materials are shared, so clearing or filling
            // the copy does not touch the source's list.
            this.users = (MaterialList)source.users.Clone();
        }

        #region ICloneable Members

        /// <devdoc>
        /// <para>Creates a new <see cref="TextureUsageInfo'/> with the same value as
        /// a specified <see cref="object'/>.</para>
        /// </devdoc>
        public object Clone()
        {
            return (object)(new TextureUsageInfo(this));
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Texture handled by this object.
        /// </summary>
        public ITexture Texture
        {
            get
            {
                return (texture);
            }
        }

        /// <summary>
        /// Collection of materials used by this texture.
        /// </summary>
        public MaterialList Users
        {
            get
            {
                return (users);
            }
        }

        #endregion

        #region Operations

        /// <summary>
        /// Find users of the texture in the current scene description.
        /// </summary>
        public void FindUsers()
        {
            // A later FindUsers replaces the old result instead of adding to it.
            if (users == null)
            {
                users = new MaterialList();
            }
            else
            {
                users.Clear();
            }
            // Only the materials the scene manager returns now count; materials added later show
            // up only after FindUsers runs again.
            foreach (IMaterial material in SceneManager.GetMaterials(false))
            {
                if (material.HasTexture)
                {
                    if (material.BaseTexture == texture)
                    {
                        users.Add(material);
                    }
                }
                // Checked separately from the base texture; a material using the texture both
                // ways is added only once.
                if (material.HasNormalMap)
                {
                    if (material.NormalMap == texture && !(material.HasTexture && material.BaseTexture == texture))
                    {
                        users.Add(material);
                    }
                }
            }
        }

        #endregion

    }
}
