// stand-in: the verge details' text names of another version; each member gives its own name as text.
namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// stand-in for the missing name class: each member gives its own name as text.
    /// </summary>
    internal static class StringResources
    {
        internal const string NotValidLine = "NotValidLine";
    }
}
