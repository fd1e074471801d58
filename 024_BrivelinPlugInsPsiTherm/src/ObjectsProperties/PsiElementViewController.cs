using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;

namespace Brivelin.PlugIns.PsiTherm.ObjectsProperties
{
	/// <summary>The detail and the view a PsiThermDialog was opened for (the L2D pages find them through PsiDetailView.FromControl).</summary>
	internal class PsiElementViewController : PsiDetailView
	{
		public PsiElementViewController(PsiDetailElement element, IView view) : base(element, view)
		{
		}
	}
}
