// stand-in: the numbered string table; decodes nothing.
namespace Brivelin.CyApp
{
    /// <summary>
    /// stand-in: the numbered string table; a lookup gives the id as text ("#123").
    /// </summary>
    internal static class Str
    {
        internal static string Res(int id)
        {
            return "#" + id;
        }
    }
}
