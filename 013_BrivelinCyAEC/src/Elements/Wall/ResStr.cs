// stand-in: the wall intersection's hidden message table; each member holds its own name.
namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// stand-in: the wall intersection's hidden message table; the table is in no file, so each member holds its own name.
    /// </summary>
    internal static class ResStr
    {
        public const string DsipNXIObOVATRsGspF = "DsipNXIObOVATRsGspF";
    }
}
