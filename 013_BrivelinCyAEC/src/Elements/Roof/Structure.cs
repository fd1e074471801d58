// stand-in: the roof section defaults' category name of another version; each member gives its own name as text.
namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// stand-in for the missing name class: each member gives its own name as text (read and
    /// written through the same member, so the defaults meet).
    /// </summary>
    internal static class Structure
    {
        internal const string DefaultCategoryName = "DefaultCategoryName";
    }
}
