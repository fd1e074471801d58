// stand-in: the program's string resources are not in the sources.
namespace Brivelin.CyApp
{
    /// <summary>
    /// stand-in: the program's string resources; a lookup gives the key back.
    /// </summary>
    internal static class MyResources
    {
        internal static string GetString(string name)
        {
            return name;
        }
    }
}
