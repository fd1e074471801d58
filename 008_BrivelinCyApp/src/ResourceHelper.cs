// stand-in: the program's string resources are not in the sources.
namespace Brivelin.CyApp
{
    /// <summary>
    /// stand-in: the program's string resources; a lookup gives the name back.
    /// </summary>
    public sealed class ResourceHelper
    {
        private ResourceHelper()
        {
        }

        public static string GetString(string name)
        {
            return name;
        }
    }
}
