/*
 * Creates one ResourceManager for the base name "CyMath.Expression.Resource1" in this assembly in
 * the static constructor; GetString returns that manager's string for the given name.
 */
using System.Resources;

namespace Brivelin.CyMath
{
    /// <summary>
    /// Summary description for ResourceHelper.
    /// </summary>
    public sealed class ResourceHelper
    {
        private static ResourceManager _resourceManager;

        static ResourceHelper()
        {
			_resourceManager = new ResourceManager("CyMath.Expression.Resource1", typeof (ResourceHelper).Assembly);
		}

		public ResourceHelper()
		{
		}

		public static string GetString(string name)
		{
            return _resourceManager.GetString(name);
		}
    }
}
