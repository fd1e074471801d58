/*
 * Pairs one PsiDetailElement with one IView in two public fields that the constructor sets and any
 * caller may reassign later.
 */
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Elements;
using System.Runtime.CompilerServices;

namespace A
{
	internal class DetailElementView
    {
        public PsiDetailElement Element;
        public IView View;

		public DetailElementView(PsiDetailElement element, IView view)
		{
            this.Element = element;
            this.View = view;
		}
    }

}
