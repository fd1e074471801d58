// stand-in: the hidden-string table; decodes nothing.
/// <summary>
/// The hidden-string table of the typed lists: L returns the id as text ("#123").
/// </summary>
internal static class W
{
    public static string L(int id)
    {
        return "#" + id;
    }
}
