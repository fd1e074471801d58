/*
 * Defines the tie-piece beam, a BaseNcBeam whose drawing type is fixed to eBeamTiePiece and whose
 * cross-section height, width and texture transform are read straight from its BeamProperties.
 * Clone gives the copy a fresh object guid while CloneUndo keeps the original one, and
 * serialization only delegates to the base class.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;

using Brivelin.CyAEC.Elements;

using Brivelin.AECPlus.Elements.Common;

namespace Brivelin.AECPlus.Elements.Beams
{
    #region ----------- BeamTiePiece -------------

    /// <summary>
    /// 
    /// </summary>
    [Serializable]
    public class BeamTiePiece : BaseNcBeam
    {
        #region Construction / Destruction

        /// <summary>
        /// The solids are built as soon as the element is constructed from a document and
        /// properties.
        /// </summary>
        public BeamTiePiece(Document doc, BaseNcBeamProperties properties)
            : base(doc, properties, true)
        {
            ConstructSolidGeometry();
        }

        #region Copy / Clone

        public BeamTiePiece(BeamTiePiece src)
            : base(src)
        {
        }

        /// <summary>
        /// The new guid makes the clone a separate object; CloneUndo below keeps the guid of the
        /// source.
        /// </summary>
        public override object Clone()
        {
            BeamTiePiece member = new BeamTiePiece(this);
            member.objectGuid = Guid.NewGuid();
            return member;
        }

        public override object CloneUndo()
        {
            return new BeamTiePiece(this);
        }

        #endregion

        #region Serialization

        public BeamTiePiece(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion

        #endregion

        /// <summary>
        /// Only the Short case gives the tie-piece name; Long and any other case give the generic
        /// beam name.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                default:
                    return ResourceHelper.GetString("BEAM");

                case TypeNameCase.Short:
                    return ResourceHelper.GetString("BEAMTIEPIECE");

                case TypeNameCase.Long:
                    return ResourceHelper.GetString("BEAM");
            }
        }

        public override eBeamDrawingType BeamDrawingType
        {
            get
            {
                return eBeamDrawingType.eBeamTiePiece;
            }
        }

        /// <summary>
        /// Both cross-section sizes come from the properties with no adjustment.
        /// </summary>
        public override double CrossSectionHeight
        {
            get
            {
                return this.BeamProperties.Height;
            }
        }

        public override double CrossSectionWidth
        {
            get
            {
                return this.BeamProperties.Width;
            }
        }

        public override Transform3D TextureTransform
        {
            get
            {
                return this.BeamProperties.TextureTransform;
            }
        }
    }

    #endregion
}
