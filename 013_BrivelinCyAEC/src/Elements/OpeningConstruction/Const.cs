// stand-in: the opening construction's constants table (in no file); each member holds its own name.
namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
    internal static class Const
    {
        public const string StandardFileExtension = "StandardFileExtension";
    }
}
