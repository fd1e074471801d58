// stand-in: the properties' argument messages (in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class BaseNames
    {
        public const string DestinationNullOrEmpty = "DestinationNullOrEmpty";
        public const string SourceNullOrEmpty = "SourceNullOrEmpty";
        public const string TargetObjectIsNotCompatible = "TargetObjectIsNotCompatible";
    }
}
