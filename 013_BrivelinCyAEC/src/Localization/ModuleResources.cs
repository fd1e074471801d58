// stand-in: the module's resource strings (no resx in the sources); each member holds its own name.
namespace Brivelin.CyAEC.Localization
{
    internal static class ModuleResources
    {
        public const string Level2ExceptionMessage = "Level2ExceptionMessage";
    }
}
