// stand-in: the hidden-string lookup by key; decodes nothing.
namespace Brivelin.PrilaZo
{
    /// <summary>
    /// stand-in: the hidden-string lookup by key; the table is in no file, so the key comes back.
    /// </summary>
    public static class Localize
    {
        public static string _(string key)
        {
            return key;
        }
    }
}
