/*
 * Looks up resource strings by name through one ResourceManager shared by all callers. Its base
 * name is the string at byte offset 1 of ResourceStrings.data, so first use of this class triggers
 * the decoding in ResourceStrings.
 */
namespace Brivelin.DalraVel
{
    #region Using directives

    using System.Resources;

    using Brivelin.DalraVel.Internal;

    #endregion

    public sealed class ResourceHelper
    {
        #region Static Fields

        private static ResourceManager resourceManager;

        #endregion

        #region Constructors and Destructors

        static ResourceHelper()
        {
            resourceManager = new ResourceManager(ResourceStrings.GetString(1), typeof(ResourceHelper).Assembly);
        }

        public ResourceHelper()
        {
        }

        #endregion

        #region Methods

        public static string GetString(string name)
        {
            // ResourceManager.GetString returns null when name is absent for the current UI
            // culture and its fallbacks.
            return resourceManager.GetString(name);
        }

        #endregion
    }
}
