// stand-in: the page's hidden text table L (L[0], the format of the sum) is in no file; each text gives its id back.
namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    public partial class ChiPageUValues
    {
        private static readonly string[] L = { "#0" };
    }
}
