using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Internal
{
    /// <summary>
    /// Implements the factory object for the standard (default) material.
    /// </summary>
    internal class DefMaterialFactory : IMaterialFactory
    {
        /// <summary>
        /// Constructs a new factory object.
        /// </summary>
        public DefMaterialFactory()
        {
        }

        /// <summary>
        /// See <see cref="IMaterialFactory.Name"/>.
        /// </summary>
        public virtual string Name
        {
            // The name is the key SceneManager.CreateMaterial uses in Clone to pick this factory.
            get { return A.LN.L(239037); }
        }

        /// <summary>
        /// See <see cref="IMaterialFactory.CreateMaterial"/>.
        /// </summary>
        public virtual IMaterial CreateMaterial()
        {
            // Each material keeps this factory so Clone can create a material of the same kind.
            return new DefMaterial(this);
        }
    }
}
