using System.Collections.Generic;

using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;

namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>
    /// The detail and view of the room-matrix wizard (FormModL2L). ElementsList holds copies of the
    /// detail's boundaries taken when the wizard opens, from which it restores their properties
    /// when it is closed.
    /// </summary>
    internal class PsiModElementsListDataManager : PsiDetailView
    {
        private List<BoundaryElement> elementsList = new List<BoundaryElement>();

        public PsiModElementsListDataManager(PsiDetailElement psiDetail, IView activeView)
            : base(psiDetail, activeView)
        {
            foreach (BoundaryElement boundaryElement in BoundaryElementList)
                elementsList.Add(boundaryElement.Clone() as BoundaryElement);
        }

        public List<BoundaryElement> ElementsList
        {
            get { return elementsList; }
        }
    }
}
