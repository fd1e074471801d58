// stand-in: the resource lookup of the collection texts; returns each key as text.
namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Stand-in for the missing resource lookup: Get returns the key it is given.
    /// </summary>
    internal static class Res
    {
        public static string Get(string key)
        {
            return key;
        }
    }
}
