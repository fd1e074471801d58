using System.Collections;
using System.Collections.Generic;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D.V2D
{
    /// <summary>
    /// A calculation element to draw in the calculation mesh protocol (ProtocolControl,
    /// V2DMeshFaceGroup): the element (ProjeView3DData) and its mesh boundary faces (L).
    /// </summary>
    internal class PVAtoView3DData
    {
        public IPsiTherm3DCalculationElement ProjeView3DData;

        public PVAtoView3DData(IPsiTherm3DCalculationElement element)
        {
            ProjeView3DData = element;
        }

        public Faces L
        {
            get { return new Faces(ProjeView3DData); }
        }

        /// <summary>
        /// The element's mesh boundary faces, with the detail whose mesh they index.
        /// </summary>
        internal class Faces : IEnumerable<MacroSolidSurface>
        {
            private IPsiTherm3DCalculationElement element;

            public Faces(IPsiTherm3DCalculationElement element)
            {
                this.element = element;
            }

            public PsiDetail3DElement ParentDetail
            {
                get { return element.ParentDetail; }
            }

            public IEnumerator<MacroSolidSurface> GetEnumerator()
            {
                return element.MeshBoundaryList.GetEnumerator();
            }

            IEnumerator IEnumerable.GetEnumerator()
            {
                return GetEnumerator();
            }
        }
    }
}
