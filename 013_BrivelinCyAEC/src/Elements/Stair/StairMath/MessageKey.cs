// stand-in: the hidden message table the landing stairs read; decodes nothing.
namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
    /// <summary>
    /// stand-in: the hidden message table; decodes nothing.
    /// </summary>
    internal static class MessageKey
    {
        /// <summary>
        /// Returns the id as text ("#123").
        /// </summary>
        internal static string Get(int id)
        {
            return "#" + id;
        }
    }
}
