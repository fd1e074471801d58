// stand-in: the AEC error messages (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class AECErrorNumbers
    {
        public const string AECMaterialNotFound = "AECMaterialNotFound";
    }
}
