using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Internal
{
    /// <summary>
    /// Implements the factory object for the standard (default) texture.
    /// </summary>
    internal class DefTextureFactory : ITextureFactory
    {
        /// <summary>
        /// Constructs a new factory object.
        /// </summary>
        public DefTextureFactory()
        {
        }

        /// <summary>
        /// See <see cref="ITextureFactory.Name"/>.
        /// </summary>
        public virtual string Name
        {
            // The name is the key SceneManager.CreateTexture uses in Clone to pick this factory.
            get { return A.LN.L(17686); }
        }

        /// <summary>
        /// See <see cref="ITextureFactory.CreateTexture"/>.
        /// </summary>
        public virtual ITexture CreateTexture()
        {
            // Each texture keeps this factory so Clone can create a texture of the same kind.
            return new DefTexture(this);
        }
    }
}
