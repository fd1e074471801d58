using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Collections;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.Tools;

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// A field of beams laid out by its divide properties in its own frame; the callers take the
    /// beams it builds (GetBeams) as its children.
    /// </summary>
    [Serializable]
    public class BaseBeamArea : AECElement, IAECTreeElement
    {
        /// <summary>The tool that places the area; it gives the beams' matrix.</summary>
        [NonSerialized]
        internal ToolMulti3D multiTool3D;
        private Matrix34 matrix;
        [NonSerialized]
        private AECElementList beams = new AECElementList();

        public BaseBeamArea(Document doc, BeamDivideProperties props, Matrix34 matrix) : base(doc)
        {
            this.matrix = matrix;
            int index = objectProps.Add(props);
        }

        public BaseBeamArea(BaseBeamArea src) : base(src)
        {
            matrix = src.matrix == null ? null : new Matrix34(src.matrix);
        }

        protected BaseBeamArea(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            matrix = (Matrix34)info.GetValue("matrix", typeof(Matrix34));
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("matrix", matrix);
        }

        public override object Clone()
        {
            return new BaseBeamArea(this) { objectGuid = Guid.NewGuid() };
        }

        public override object CloneUndo()
        {
            return new BaseBeamArea(this);
        }

        public BeamDivideProperties DivideProperties
        {
            get { return objectProps.GetTypedObject(typeof(BeamDivideProperties)) as BeamDivideProperties; }
        }

        /// <summary>The beams the last ConstructSolidGeometry built.</summary>
        public AECElementList GetBeams()
        {
            return beams;
        }

        public void SetManuel(ComponentManuelFlags flag)
        {
            DivideProperties.SetManuelFlag(flag);
        }

        public virtual void RebuildTree(AECElement sender, object data)
        {
            ConstructSolidGeometry();
        }

        /// <summary>
        /// One beam on each axis of the divider, with the axis' beam width and height.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            beams = new AECElementList();
            BeamDivideProperties props = DivideProperties;
            if (props == null || matrix == null) return;
            ParamFieldDivider divider = props.Divider;
            foreach (Line3 axis in divider.GetBeamAxisList(matrix, null))
            {
                BaseNcBeamProperties beamProps = new BaseNcBeamProperties(typeof(BaseNcBeam), eNcBeamTypes.FreeTimber, true);
                Vector3 size = axis.p1.Tag as Vector3;
                beamProps.Width = size != null ? size.y : divider.mBeamWidth;
                beamProps.Height = size != null ? size.z : divider.mBeamHeight;
                BaseNcBeam beam = multiTool3D != null
                    ? new BaseNcBeam(Document, multiTool3D.GetBeamMatrix(axis), axis.Length, beamProps)
                    : new BaseNcBeam(Document, axis, divider.mBeamRotX, beamProps);
                beam.ConstructSolidGeometry();
                beams.Add(beam);
            }
        }

        /// <summary>The frame of an area on the crease: the crease's global matrix.</summary>
        internal static Matrix34 GetFrame(BaseRoofCrease crease)
        {
            return crease.GetGlobalMatrix();
        }
    }
}
