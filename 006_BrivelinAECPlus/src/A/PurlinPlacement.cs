/*
 * Holds the data for placing one purlin: its kind code, transform, template, crease, index, two
 * rays and a node element. The copy constructor clones the transform but shares the purlin,
 * crease, rays and node. Tag is not copied.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    class PurlinPlacement
    {
        public const int FirstKind = 1;
        public const int SecondKind = 2;
        public const int ThirdKind = 3;
        /// <summary>
        /// Kind stays 0, which is none of the three constants above, until a constructor sets it.
        /// </summary>
        public int Kind = 0;
        public int Index = 0;
        public Matrix34 Transform = null;
        public TemplatePurlin Purlin = null;
        public BaseRoofCrease Crease = null;
        public bool Flag = false;
        public object Tag = null;
        public RayXYZ FirstRay = null;
        public RayXYZ SecondRay = null;
        public AECNcNodeElement NodeElement = null;
        public PurlinPlacement(int kind, Matrix34 transform, TemplatePurlin purlin, BaseRoofCrease crease)
        {
            this.Kind = kind;
            Transform = transform;
            Purlin = purlin;
            Crease = crease;
        }

        public PurlinPlacement(int kind, Matrix34 transform, TemplatePurlin purlin, BaseRoofCrease crease, int index)
            : this(kind, transform, purlin, crease)
        {
            this.Index = index;
        }

        /// <summary>
        /// source.Transform must not be null, because Clone is called on it. Tag keeps its default
        /// of null.
        /// </summary>
        public PurlinPlacement(PurlinPlacement source)
            : this(source.Kind, source.Transform.Clone() as Matrix34, source.Purlin, source.Crease, source.Index)
        {
            Flag = source.Flag;
            FirstRay = source.FirstRay;
            SecondRay = source.SecondRay;
            NodeElement = source.NodeElement;
        }
    }
}
