/*
 * Holds the settings of a 3D section view element: a transform matrix plus line length, depth and
 * arrow size. Instances are copied through the private CopyValuesTo, which the copy constructor,
 * Clone and the public CopyValuesTo override all reach. The fields are serialised under the keys
 * Transform, LineLength, Depth and ArrowSize with data version 1. The dialog-page and defaults
 * hooks do no work and report success.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyMath;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.PlugIns.PsiTherm3D.Views
{
    /// <summary>
    /// Summary of SectionViewProperties3D.
    /// </summary>
    [Serializable]
    public class SectionViewProperties3D : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        //----------------

        private Matrix4 transform = new Matrix4();
        public Matrix4 Transform
        {
            get { return transform; }
            set { transform = value; }
        }

        /// <summary>
        /// Serialised under the key LineLength. SectionViewTool3D sets it to the distance between
        /// the first two section points.
        /// </summary>
        private double lineLenght = 1.0;
        public double LineLenght
        {
            get { return lineLenght; }
            set { lineLenght = value; }
        }

        /// <summary>
        /// SectionViewTool3D sets it from the third point's offset and clamps it to at least 0.005.
        /// </summary>
        private double depth = 1.0;
        public double Depth
        {
            get { return depth; }
            set { depth = value; }
        }

        private double arrowSize = 0.2;
        public double ArrowSize
        {
            get { return arrowSize; }
            set { arrowSize = value; }
        }

        //---------------

        #region Contructor

        public SectionViewProperties3D(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
            this.DataVersion = 1;
        }

        public SectionViewProperties3D(SectionViewProperties3D source)
            : base(source)
        {
            if (source == null) throw new BaseArgumentNullException("source", "BeamProperties");

            // This resolves to the private overload because this is statically a
            // SectionViewProperties3D. Only the four fields of this class are copied here.
            source.CopyValuesTo(this);
        }

        protected SectionViewProperties3D(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // These keys must match the ones written in GetObjectData.
            transform = (Matrix4)info.GetValue("Transform", typeof(Matrix4));
            lineLenght = (double)info.GetValue("LineLength", typeof(double));
            depth = (double)info.GetValue("Depth", typeof(double));
            arrowSize = (double)info.GetValue("ArrowSize", typeof(double));
        }

        #endregion Contructor

        #region Properties Interface

        //--------------

        #endregion Properties Interface

        #region Public Methods

        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null) throw new BaseArgumentNullException("destination");
            // Copying onto itself does nothing; a destination of any other type throws.
            if (destination == this) return;

            SectionViewProperties3D dest = destination as SectionViewProperties3D;
            if (dest == null) throw new BaseArgumentException("destination must be SectionViewProperties3D");

            CopyValuesTo(dest);
        }

        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // No pages are added; the method returns false only for null args.
            if (args == null) return false;

            return true;
        }

        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            return true;
        }

        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            return true;
        }

        #endregion Public Methods

        public override Object Clone()
        {
            return new SectionViewProperties3D(this);
        }

        #region Protected Methods

        //------------ ISerializationData -------------------
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // dataVersion value
            this.DataVersion = 1;

            // Base data is written first, then the four fields under the same keys the
            // deserialising constructor reads.
            base.GetObjectData(info, context);

            // save current Version
            info.AddValue("Transform", transform);
            info.AddValue("LineLength", lineLenght);
            info.AddValue("Depth", depth);
            info.AddValue("ArrowSize", arrowSize);
        }

        //----------------------------------------------------

        private void CopyValuesTo(SectionViewProperties3D destination)
        {
            // The matrix is filled through CopyValuesFrom instead of reassigning the field, so the
            // destination keeps its own Transform, separate from the source's.
            destination.transform.CopyValuesFrom(transform);
            destination.lineLenght = lineLenght;
            destination.depth = depth;
            destination.arrowSize = arrowSize;
        }

        #endregion Protected Methods

    }
}
