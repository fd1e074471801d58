using System;
using System.Runtime.Serialization;

using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Sections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;

namespace Brivelin.PlugIns.PsiTherm3D.Views
{
    /// <summary>
    /// The section of a section view in the detail: the cut line (LineLenght long, centred on the
    /// section view's origin) with the view depth, in the section view's coordinate system
    /// (SectionViewProperties3D.Transform), shown as a sheet solid and lettered A, B, … in the
    /// order of the detail's section views.
    /// </summary>
    [Serializable]
    public class SectionViewElement3D : AECElement, IPsiTherm3DElement
    {
        public SectionViewElement3D(Document doc, BFoil foil, SectionProperties sectionProperties, SectionViewProperties3D sectionViewProperties)
            : base(doc)
        {
            // The element keeps its own copies of both property sets.
            Properties.Add(sectionProperties.Clone() as SectionProperties);
            Properties.Add(sectionViewProperties.Clone() as SectionViewProperties3D);
        }

        public SectionViewElement3D(SectionViewElement3D source)
            : base(source)
        {
        }

        protected SectionViewElement3D(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override object Clone()
        {
            return new SectionViewElement3D(this) { objectGuid = Guid.NewGuid() };
        }

        public override object CloneUndo()
        {
            return new SectionViewElement3D(this);
        }

        public bool IsPartOfPsiTherm
        {
            get { return true; }
        }

        private SectionViewProperties3D ViewProps
        {
            get
            {
                foreach (BaseProperties prop in Properties)
                {
                    if (prop is SectionViewProperties3D)
                        return prop as SectionViewProperties3D;
                }
                return new SectionViewProperties3D(typeof(SectionViewElement3D), 0);
            }
        }

        /// <summary>
        /// The sheet of the cut line and the view depth, as a closed solid of the rectangle and its
        /// reversed copy.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            ClearSolidGeometry();
            Poly3 outer = GetSectionBorder(new Matrix4());
            Poly3 inner = outer.Clone() as Poly3;
            inner.Points.Reverse();
            Poly3List polys = new Poly3List();
            polys.Add(outer);
            polys.Add(inner);
            Solid solid = new Solid();
            solid.Construct(polys);
            Solids.Add(solid);
        }

        /// <summary>
        /// The section's rectangle in world coordinates, transformed by the given matrix.
        /// </summary>
        public Poly3 GetSectionBorder(Matrix4 matrix)
        {
            SectionViewProperties3D props = ViewProps;
            double half = props.LineLenght * 0.5;
            Vector3List points = new Vector3List();
            points.Add(new Vector3(-half, 0.0, 0.0));
            points.Add(new Vector3(half, 0.0, 0.0));
            points.Add(new Vector3(half, 0.0, props.Depth));
            points.Add(new Vector3(-half, 0.0, props.Depth));
            Poly3 border = new Poly3(points, true);
            border.Transform(props.Transform);
            border.Transform(matrix);
            return border;
        }

        /// <summary>
        /// A letter by the element's place among the section views of its detail (A for the first).
        /// </summary>
        public string GetSectionViewLettering()
        {
            int index = 0;
            AECElement parent = Parent as AECElement;
            if (parent != null)
            {
                foreach (IAECElement child in parent.Children)
                {
                    if (child == this)
                        break;
                    if (child is SectionViewElement3D)
                        index++;
                }
            }
            return ((char)('A' + index % 26)).ToString();
        }
    }
}
