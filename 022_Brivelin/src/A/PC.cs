// stand-in: the hidden-string table; decodes nothing.
namespace A
{
    /// <summary>
    /// Stand-in for the hidden-string table: a lookup returns the id as text ("#123").
    /// </summary>
    internal static class PC
    {
        public static string L(int id)
        {
            return "#" + id;
        }
    }
}
