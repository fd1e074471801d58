namespace A
{
    /// <summary>
    /// stand-in: the hidden-string table of the collection messages ("ENG:..." keys); decodes
    /// nothing and gives the key back as text while its resource is missing.
    /// </summary>
    internal static class A
    {
        public static string L(string key)
        {
            return key;
        }
    }
}
