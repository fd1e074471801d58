namespace A
{
    /// <summary>
    /// The string hash the detail's event switches route a text by (FNV-1a, 32 bits); each case
    /// then compares the text itself.
    /// </summary>
    internal static class TextHash
    {
        internal static uint Compute(string text)
        {
            uint hash = 2166136261u;
            if (text != null)
            {
                foreach (char c in text)
                {
                    hash = (c ^ hash) * 16777619u;
                }
            }
            return hash;
        }
    }
}
