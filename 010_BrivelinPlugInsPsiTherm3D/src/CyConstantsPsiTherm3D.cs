namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Constants of the plug-in: the keys of its default materials in the material database's
    /// defaults.
    /// </summary>
    internal static class CyConstantsPsiTherm3D
    {
        internal static class MaterialTypes
        {
            internal const string Collision = "Collision";
        }
    }
}
