// stand-in: the resource strings of this part (the .resx is missing); each key returns its own name.
namespace Brivelin.CyMath
{
    internal static class Cue
    {
        public static string CyMath_Vertex3ClassNameAttribute { get { return "CyMath_Vertex3ClassNameAttribute"; } }
        public static string CyMath_Vertex3IndexerAttribute { get { return "CyMath_Vertex3IndexerAttribute"; } }
    }
}
