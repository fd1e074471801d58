/*
 * Holds the dialog data for two beam cut operations, a trim cut and a cut along the beam, chosen
 * by the eBeamCutType stored as the subtype. The selected objects, one reference point per object
 * and up to two cutting planes are kept here. CutBeams and CutAlongBeams cut a clone of each
 * selected object and put the results in a new objects buffer. As a preview provider it builds a
 * BaseBeamTrimCut from these properties and shows it in the dialog's 3D preview. The copy methods
 * transfer the buffer, planes and reference points between instances.
 */
using System;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Runtime.Serialization;
using Brivelin.Preview;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

using Brivelin.CyAEC.Elements;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements;

using Brivelin.CyNcStruct.CAM;

namespace Brivelin.AECPlus.Elements.Beams
{
    #region ---------- BeamTrimCutProperties --------------

    /// <summary>
    //  Eigenschaften des Planschnittes.
    /// </summary>
    public class BeamTrimCutProperties : AECProperties, ICyDialogPageProvider, ICyDialogPreviewProvider
    {
        #region Constructors

        /// <summary>
        /// Without arguments the subtype defaults to a trim cut.
        /// </summary>
        public BeamTrimCutProperties() :
            base(typeof(BeamTrimCutProperties), (int)eBeamCutType.CutTrimCut)
        {
        }

        public BeamTrimCutProperties(Type baseObjTyp, eBeamCutType type) :
            base(baseObjTyp, (int)type)
        {
        }

        public BeamTrimCutProperties(BaseObjectCollList baseObjects, Vector3List refPoints, List<PlanePN> planes, eBeamCutType type) :
            base(typeof(BeamTrimCutProperties), (int)type)
        {
            this.objects = baseObjects;
            this.refPoints = refPoints;
            this.planes = planes;
        }

        /// <summary>
        /// The objects list goes through Clone, while planes and refPoints refer to the same lists
        /// as the source; objectsbuffer is left unset here.
        /// </summary>
        public BeamTrimCutProperties(BeamTrimCutProperties source)
            : base(source)
        {
            if (source.objects != null)
            {//Wichtig wg. AppliedData
                this.objects = source.objects.Clone() as BaseObjectCollList;
            }

            if (source.planes != null)
            {
                this.planes = source.planes;
            }

            if (source.refPoints != null)
            {
                this.refPoints = source.refPoints;
            }

            this.addCut = source.addCut;
            this.distance = source.distance;
        }
        #endregion

        #region Serialization

        protected BeamTrimCutProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #endregion

        #region ICyDialogProvider Members

        public override string DialogTitle
        {
            get
            {
                // Unknown subtypes fall back to the base title.
                switch ((eBeamCutType)this.subType)
                {
                    case eBeamCutType.CutTrimCut:
                        return ResourceHelper.GetString("Beam.BeamTrimCutDialogTitle");
                    case eBeamCutType.CutAlongBeam:
                        return ResourceHelper.GetString("Beam.BeamAlongCutDialogTitle");
                    default:
                        return base.DialogTitle;
                }
            }
        }

        /// <summary>
        /// A null destination throws, copying to itself does nothing, and a destination of another
        /// type throws; otherwise the base values are copied first, then the cut-specific fields.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            // A destination of a different type yields null and is rejected by the null check.
            BeamTrimCutProperties destBeamTrimCut = destination as BeamTrimCutProperties;
            if (destBeamTrimCut == null)
            {
                throw new BaseArgumentException("Destination must be a BeamTrimCut property", "destination");
            }

            base.CopyValuesTo(destination);

            CopyBeamTrimCut(destBeamTrimCut, this);
        }

        /// <summary>
        /// CopyValuesFrom
        /// </summary>
        /// <param name="source"></param>
        public override void CopyValuesFrom(CyDialogData source)
        {
            // Same checks as CopyValuesTo in the other direction, with this instance as the
            // destination of CopyBeamTrimCut.
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if (source == this)
            {
                return;
            }

            BeamTrimCutProperties beamTrimCutSource = (source as BeamTrimCutProperties);
            if (beamTrimCutSource == null)
            {
                throw new BaseArgumentException("Source must be a BeamTrimCut property", "source");
            }

            base.CopyValuesFrom(source);

            BeamTrimCutProperties.CopyBeamTrimCut(this, beamTrimCutSource);
        }

        #endregion

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Add DialogPages to the Properties Dialog.
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Adds no pages of its own; it only raises the adding and added events so listeners
            // can add pages, and always returns true.
            AddDialogPagesEventArgs pageArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(pageArgs);

            FireAddedDialogPages(pageArgs);

            return true;
        }

        #endregion

        #region IBCyDialogPreviewProvider Members

        public BrivelinPreview Preview3D
        {
            set
            {
                preview3D = value;
            }
            get
            {
                return preview3D;
            }
        }

        public Object PreviewObject
        {
            get { return beamTrimCutObj; }
        }

        /// <summary>
        /// Does nothing until a preview control is set. The preview element is created once from
        /// these properties and stored as the preview's Tag; each call clears the scene, adds a new
        /// visualization of that element and shows the whole scene.
        /// </summary>
        public void CreatePreviewObject()
        {
            if (preview3D != null)
            {
                if (beamTrimCutObj == null)
                {
                    beamTrimCutObj = new BaseBeamTrimCut(this);
                    this.Preview3D.Tag = beamTrimCutObj;
                }

                preview3D.Scene.ClearScene();
                preview3D.Scene.AddObject(beamTrimCutObj.CreateVisualizationObject());
                preview3D.ShowAll();
            }
        }

        /// <summary>
        /// Unlike CreatePreviewObject, an existing preview element is updated by applying these
        /// properties with the change event, and the control is only refreshed. Any exception is
        /// caught and discarded, so it doesn't reach the caller.
        /// </summary>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            try
            {
                if (preview3D != null)
                {
                    if (beamTrimCutObj == null)
                    {
                        beamTrimCutObj = new BaseBeamTrimCut(this);
                        this.Preview3D.Tag = beamTrimCutObj;
                    }
                    else
                    {
                        beamTrimCutObj.ApplyDataToObject(this, eventArgs);
                    }

                    preview3D.Scene.ClearScene();
                    preview3D.Scene.AddObject(beamTrimCutObj.CreateVisualizationObject());
                    ((Control)preview3D).Refresh();
                }
            }
            catch (Exception ee)
            {
                ee.ToString();
            }
        }

        #endregion

        #region TrimCut/CutAlongBeam

        /// <summary>
        /// Each call replaces objectsbuffer. The saw is placed on the Bough of each object's clone;
        /// refPoints is indexed in step with objects, so it needs at least as many points. The
        /// first plane is the saving blade and the second the cutting blade, null when missing:
        /// with one plane only the saving blade is set.
        /// </summary>
        public void CutBeams(double distance, bool addCut)
        {
            this.objectsbuffer = new BaseObjectCollList();
            for (int cnt = 0; cnt < this.objects.Count; cnt++ )
            {
                AECNcNodeElement beam = (AECNcNodeElement)this.objects[cnt].Clone();
                PlanePN saveblade = null;
                PlanePN cutblade = null;

                if (this.planes.Count > 0)
                {
                    saveblade = this.Planes[0];
                }
                if (this.planes.Count > 1)
                {
                    cutblade = this.Planes[1];
                }
                CncSaws.CNC_PlaceSaw(beam.Bough, this.refPoints[cnt], saveblade, cutblade, distance, addCut);
                this.objectsbuffer.Add(beam);
            }
        }

        /// <summary>
        /// Same loop and plane assignment as CutBeams, but the saw is placed with
        /// CNC_PlaceSawValleyHipRidge, which gets no distance.
        /// </summary>
        public void CutAlongBeams(bool addCut)
        {
            this.objectsbuffer = new BaseObjectCollList();
            for (int cnt = 0; cnt < this.objects.Count; cnt++)
            {
                AECNcNodeElement beam = (AECNcNodeElement)this.objects[cnt].Clone();
                PlanePN saveblade = null;
                PlanePN cutblade = null;

                if (this.planes.Count > 0)
                {
                    saveblade = this.Planes[0];
                }
                if (this.planes.Count > 1)
                {
                    cutblade = this.Planes[1];
                }
                NcNode ncn = CncSaws.CNC_PlaceSawValleyHipRidge(beam.Bough, this.refPoints[cnt], saveblade, cutblade);
                int i = this.objectsbuffer.Add(beam);
            }
        }

        #endregion

        void StartPoint_Modified(object sender, IObjectPickedEventArgs e)
        {
        }

        void EndPoint_Modified(object sender, IObjectPickedEventArgs e)
        {
        }

        #region properties

        public BaseObjectCollList Objects
        {
            get
            {
                return objects;
            }
            set
            {
                objects = value;
            }
        }

        public BaseObjectCollList ObjectsBuffer
        {
            get
            {
                return objectsbuffer;
            }
            set
            {
                objectsbuffer = value;
            }
        }

        public List<PlanePN> Planes
        {
            get
            {
                return this.planes;
            }
            set
            {
                this.planes = value;
            }
        }

        public Vector3List RefPoints
        {
            get
            {
                return this.refPoints;
            }
            set
            {
                this.refPoints = value;
            }
        }

        public bool AddCut
        {
            get { return this.addCut; }
            set { this.addCut = value; }
        }

        public double Distance
        {
            get { return this.distance; }
            set { this.distance = value; }
        }

        /// <summary>
        /// Exposes the base class's int subtype as the cut type that also picks the dialog title.
        /// </summary>
        public eBeamCutType SubType
        {
            get
            {
                return (eBeamCutType)this.subType;
            }
        }

        #endregion

        #region Cloning
        public override object Clone()
        {
            return new BeamTrimCutProperties(this);
        }
        #endregion

        /// <summary>
        /// Only the buffer, planes and refPoints are transferred: the buffer is cloned, or null
        /// when the source has none, and the two lists are shared by reference.
        /// </summary>
        private static void CopyBeamTrimCut(BeamTrimCutProperties destBeamTrimCut, BeamTrimCutProperties sourceBeamTrimCut)
        {
            destBeamTrimCut.objectsbuffer = sourceBeamTrimCut.objectsbuffer != null ? sourceBeamTrimCut.objectsbuffer.Clone() as BaseObjectCollList : null;
            destBeamTrimCut.planes = sourceBeamTrimCut.planes;
            destBeamTrimCut.refPoints = sourceBeamTrimCut.refPoints;

        }

        #region member variables
        /// <summary>
        /// Assigned through Preview3D; while it is null both preview methods do nothing.
        /// </summary>
        private BrivelinPreview preview3D;
        /// <summary>
        /// Created on first use by the preview methods and reused afterwards.
        /// </summary>
        private BaseBeamTrimCut beamTrimCutObj;
        private BaseObjectCollList objects;
        private BaseObjectCollList objectsbuffer;
        private List<PlanePN> planes;
        /// <summary>
        /// One reference point per entry of objects, matched by index in the cut methods.
        /// </summary>
        private Vector3List refPoints;
        private bool addCut;
        private double distance;
        #endregion
    }

    #endregion
}
