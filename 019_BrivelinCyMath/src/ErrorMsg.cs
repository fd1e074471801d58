// stand-in: the resource strings of this part (the .resx is missing); each key returns its own name.
namespace Brivelin.CyMath
{
    internal static class ErrorMsg
    {
        public static string destinationParameter { get { return "destinationParameter"; } }
        public static string indexParameter { get { return "indexParameter"; } }
        public static string objectNotVertex3 { get { return "objectNotVertex3"; } }
        public static string sourceParameter { get { return "sourceParameter"; } }
        public static string vertexNull { get { return "vertexNull"; } }
    }
}
