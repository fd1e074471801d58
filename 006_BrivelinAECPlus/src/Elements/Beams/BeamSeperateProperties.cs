/*
 * Splits each selected beam into pieces wherever other beams or 3D guides cross it, and acts as
 * the dialog data and 3D preview provider for that operation. SeperateBeams turns every input
 * element and every separating beam into a centre-axis ray tagged with its NcPage. It extends
 * guide lines, then hands each input ray with all separating rays to the element-level
 * BerechneZuschnitt. That overload collects the crossings along the axis, sorts them and forms
 * consecutive segments. Each segment goes to the node-level BerechneZuschnitt, which asks
 * FindZShearPlane for the bounding face of each crossing beam and places two saw cuts on a clone
 * of the beam's node. Pieces are collected with their source element in m_outputList, which must
 * be created by SeperateBeams before the cut methods or ObjectsBufferColl run.
 */
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Guides;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.Preview;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Security.Permissions;
using System.Windows.Forms;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// Holds the beams to cut, the cutting objects and the resulting pieces, and copies them
    /// between dialog data instances.
    /// </summary>
    public class BeamSeperateProperties : AECProperties, Brivelin.CyGUI.Base.ICyDialogPageProvider, Brivelin.CyGUI.Base.ICyDialogPreviewProvider
    {
        #region Declaration
        /// <summary>
        /// Preview control set by the dialog through Preview3D; the preview methods do nothing
        /// while it is null.
        /// </summary>
        private BrivelinPreview m_preview;
        /// <summary>
        /// Preview object created lazily on the first CreatePreviewObject or UpdatePreviewObject
        /// call and also stored in the preview's Tag.
        /// </summary>
        private BaseBeamSeperate m_obj;
        /// <summary>
        /// Beams to be cut. SeperateBeams reads each entry as an AECNcNodeElement, both through the
        /// enumerator and by index.
        /// </summary>
        private BaseObjectCollList m_inputList;

        /// <summary>
        /// Result pieces, each paired with the element it was cloned from; null until SeperateBeams
        /// or CopyTo assigns it.
        /// </summary>
        private List<SeperatedNcBeam> m_outputList;
        /// <summary>
        /// Cutting objects; only AECNcNodeElement and BGuide3D entries are used, other entries are
        /// skipped.
        /// </summary>
        private BaseObjectCollList m_seperateList;

        #endregion Declaration

        // Constructors
        #region
        public BeamSeperateProperties() : base(typeof(BeamSeperateProperties), 0) { }
        /// <summary>
        /// Leaves both lists null; they must be set through Objects and SeperatingObjs before
        /// cutting.
        /// </summary>
        public BeamSeperateProperties(System.Type baseObjTyp) : base(baseObjTyp, 0) { }
        /// <summary>
        /// Stores both collections by reference, so later changes to them are seen here.
        /// </summary>
        public BeamSeperateProperties(BaseObjectCollList selectedObjects, BaseObjectCollList seperatingObjects) : base(typeof(BeamSeperateProperties), 0) { m_inputList = selectedObjects; m_seperateList = seperatingObjects; }
        /// <summary>
        /// Copy constructor: the input list is cloned, the separating list reference is shared, and
        /// the output list and preview state are not carried over.
        /// </summary>
        public BeamSeperateProperties(BeamSeperateProperties source) : base(source)
        {
            if (source.m_inputList != null)
                this.m_inputList = source.m_inputList.Clone() as BaseObjectCollList;

            if (source.m_seperateList != null)
                this.m_seperateList = source.m_seperateList;
        }

        /// <summary>
        /// Only the base class is restored, so all fields of this class start out null after
        /// deserialization.
        /// </summary>
        protected BeamSeperateProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }

        #endregion Constructors

        /// <summary>
        /// Chooses the face of a crossing beam that bounds one end of a segment. In the caller, the
        /// page passed in belongs to the beam being cut, and the crossing beam's page comes from
        /// the segment end's ray Tag. It returns null when that end has no ray, as with the added
        /// start and end points, or when the ray carries no page, as with guides, and also on any
        /// exception.
        /// </summary>
        private PlanePN FindZShearPlane(bool direction/*true= top*/, NcPage seperatingPage, Segment Offset)
        {
            try
            {
                //ermittelt die entsprechende Zuschnittsebene der Säge	
                Vector3 seperatingNormal = seperatingPage.matrix.MultNormalNotNormalize(new Vector3(0, 0, 1));
                // direction true takes the crossing at the segment's start, false the one at its
                // end.
                RayXYZ shearRay = null;

                if (direction)
                    shearRay = Offset.Start.Ray;
                else
                    shearRay = Offset.End.Ray;

                if (shearRay == null)
                    return null;

                // Only separating beams set this Tag in SeperateBeams; guide rays leave it empty,
                // so guides produce no face here.
                NcPage toBeSeperatedPage = shearRay.Tag as NcPage;
                if (toBeSeperatedPage == null)
                    return null;

                // The four side faces of the crossing beam, in the order left, bottom, right, top,
                // which also decides ties below.
                NcPage[] segments = new NcPage[]
                                    {
                                        new NcPage( toBeSeperatedPage.Parent, eRefPageTyp.eLeft),
                                        new NcPage( toBeSeperatedPage.Parent, eRefPageTyp.eBottom),
                                        new NcPage( toBeSeperatedPage.Parent, eRefPageTyp.eRight),
                                        new NcPage( toBeSeperatedPage.Parent, eRefPageTyp.eTop)
                                    };

                // Picks the side whose negated Z axis points most nearly the same way as the cut
                // beam's Z axis.
                double minErrorShear = 1e+99;
                NcPage bestPage = null;
                for (int i = 0; i < 4; i++)
                {

                    Vector3 normal = segments[i].matrix.MultNormalNotNormalize(new Vector3(0, 0, -1));
                    double scal = Vector3.DotProduct(seperatingNormal, normal);
                    // With unit-length axes, a dot product of 1 gives error 0, 0 gives 1 and -1
                    // gives 2. Because the test is strict, an equal error keeps the earlier face.
                    double error = Util.Abs(1 - scal);

                    if (error < minErrorShear)
                    {
                        bestPage = segments[i];
                        minErrorShear = error;
                    }
                }

                // The planes at Y offset 0 and at sizeY of the chosen side page, that is, the two
                // opposite faces of the crossing beam across that direction.
                PlanePN topPlane = bestPage.GetPlaneXZ(0);
                PlanePN bottomPlane = bestPage.GetPlaneXZ(bestPage.sizeY);

                // The cut beam's own centre axis; the foot-point parameters below show which face
                // lies further along it.
                RayXYZ seperatingRay = seperatingPage.GetRay(0, 0);
                Vector3 topIntersection = seperatingRay.InterSection(topPlane);
                Vector3 bottomIntersection = seperatingRay.InterSection(bottomPlane);
                
                double topLambdaPlumb = Brivelin.CyNcStruct.Lib3D.RayXYZ.GetLambdaPlumb(seperatingRay, topIntersection);
                double bottomLambdaPlumb = Brivelin.CyNcStruct.Lib3D.RayXYZ.GetLambdaPlumb(seperatingRay, bottomIntersection);
                

                PlanePN topShear = null;
                
                // At the segment's start the face further along the axis is taken, and at its end
                // the nearer face. Each piece therefore stops at the side of the crossing beam
                // that faces the piece.
                if (direction)
                {
                    if (topLambdaPlumb > bottomLambdaPlumb)
                        topShear = topPlane;
                    else
                        topShear = bottomPlane;
                }
                else
                {
                    if (topLambdaPlumb < bottomLambdaPlumb)
                        topShear = topPlane;
                    else
                        topShear = bottomPlane;
                }

                return topShear;
            }
            catch ( Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
                return null;
            }
        }

        /// <summary>
        /// Builds the trimmed node for one segment of a beam, or returns null when nothing usable
        /// remains or an exception occurs.
        /// </summary>
        private NcNode BerechneZuschnitt(RayXYZ toBeSeperatedRay, Segment Offset)
        {
            try
            {
                // Both calls pass the cut beam's page; the crossing beam is taken from the
                // segment's start and end cut planes.
                PlanePN topShear = this.FindZShearPlane(true, toBeSeperatedRay.Tag as NcPage, Offset);
                PlanePN bottomShear = this.FindZShearPlane(false, toBeSeperatedRay.Tag as NcPage, Offset);

                Vector3 topZuschnitt, bottomZuschnitt;

                // Without a face, as for guides and the beam's own ends, the trim point falls back
                // to the beam axis's start or end.
                if (topShear != null)
                    topZuschnitt = toBeSeperatedRay.InterSection(topShear);
                else
                    topZuschnitt = new Vector3(toBeSeperatedRay.Org);

                if (bottomShear != null)
                    bottomZuschnitt = toBeSeperatedRay.InterSection(bottomShear);
                else
                    bottomZuschnitt = new Vector3(toBeSeperatedRay.End);

                // The separator ray runs from the segment's start crossing to its end crossing, so
                // the two parameters below give the trim points' order along it.
                RayXYZ seperatorRay = new RayXYZ(true, Offset.Start.IntersectionPoint, Offset.End.IntersectionPoint);
                double topLambdaPlumb = RayXYZ.GetLambdaPlumb(seperatorRay, topZuschnitt);
                double bottomLambdaPlumb = RayXYZ.GetLambdaPlumb(seperatorRay, bottomZuschnitt);
                

                // A reversed order means the crossing beams' faces overlap across the whole
                // segment, so no piece is made.
                if (topLambdaPlumb > bottomLambdaPlumb)
                {
                    return null;
                }

                // Pieces shorter than 0.010 are dropped. For example, trim parameters of 0.500 and
                // 0.508 differ by 0.008 and give null.
                if (bottomLambdaPlumb - topLambdaPlumb < 0.010)
                {
                    return null;
                }


                NcPage toBeSeperatedPage = toBeSeperatedRay.Tag as NcPage;

                double rayLength = toBeSeperatedRay.Dir.Length;

                // The saw cuts are placed on a clone, so the original element's node is left as it
                // is.
                NcNode s3DSearchBufferZS = toBeSeperatedPage.Parent.Clone() as NcNode;


                bool bErrorOccured = s3DSearchBufferZS.ComputeMovementsAndParameter();



                // Missing faces are replaced by planes square to the separator ray through its
                // start or end, so guide and beam-end cuts run square to the axis at the crossing
                // points.
                if (topShear == null)//Sollte nicht passieren
                {
                    topShear = new PlanePN(seperatorRay.Org, Vector3.Normalize(seperatorRay.Dir));
                }
                if (bottomShear == null)
                {
                    bottomShear = new PlanePN(seperatorRay.End, Vector3.Normalize(seperatorRay.Dir));
                }

                // The start of the beam axis takes the start-side plane and the end takes the
                // end-side plane; the clone passed to both calls is what is returned.
                NcNode geschlitzt = Brivelin.CyNcStruct.CAM.CncSaws.CNC_PlaceSaw(s3DSearchBufferZS, toBeSeperatedRay.Org, topShear, null, 0, false);
                geschlitzt = Brivelin.CyNcStruct.CAM.CncSaws.CNC_PlaceSaw(s3DSearchBufferZS, toBeSeperatedRay.End, bottomShear, null, 0, false);

                return s3DSearchBufferZS;
            }
            catch ( Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
                return null;
            }
        }

        /// <summary>
        /// Cuts one input beam at every separating ray that crosses it and adds each resulting
        /// piece to m_outputList. Because of that, SeperateBeams must have created the list first.
        /// An exception stops the remaining segments of this beam, but pieces added before it are
        /// kept.
        /// </summary>
        private void BerechneZuschnitt(AECNcNodeElement origin, RayXYZ toBeSeperatedRay, ArrayList seperatingRays)
        {
            try
            {
                // Tolerance for deciding whether a crossing lies at the beam's start or end.
                double e = 0.0001;

                //Edge Existing Beam
                NcPage beamPage = toBeSeperatedRay.Tag as NcPage;
                // Lines along the two long edges of the beam, half its sizeY on either side of the
                // centre axis; a separator counts when it meets either edge line.
                RayXYZ topEnd = beamPage.GetRay(-0.5 * beamPage.sizeY, 0);
                RayXYZ bottomEnd = beamPage.GetRay(0.5 * beamPage.sizeY, 0);
                
                //Build List of cuts along Beam

                ArrayList cutPlaneList = new ArrayList();
                foreach (RayXYZ seperatingRay in seperatingRays)
                {
                    Vector3 topIntersection = RayXYZ.InterSectionTwoLines(topEnd, seperatingRay, 1e+99);
                    Vector3 bottomIntersection = RayXYZ.InterSectionTwoLines(bottomEnd, seperatingRay, 1e+99);

                    if (topIntersection != null || bottomIntersection != null)
                    {
                        Vector3 intersection = RayXYZ.InterSectionTwoRays(toBeSeperatedRay, seperatingRay);
                        if (intersection != null)
                        {
                            // The parameter along the axis is later compared with Dir.Length, so
                            // it is treated as a distance from the axis start.
                            int add = cutPlaneList.Add(new CutPlane(intersection, seperatingRay, RayXYZ.GetLambdaPlumb(toBeSeperatedRay, intersection)));
                        }
                    }
                }

                // With no crossings, the beam produces no pieces at all.
                if (cutPlaneList.Count < 1)
                    return;

                int i = cutPlaneList.Count;
                // Shell sort by lambda in ascending order, with the gap halved each pass; for 5
                // cuts the gaps are 2, then 1.
                for (int j = i / 2; j > 0; j /= 2)
                {
                    for (int x = j; x < i; ++x)
                    {
                        for (int y = x - j; y >= 0 && ((CutPlane)cutPlaneList[y]).lambda > ((CutPlane)cutPlaneList[y + j]).lambda; y -= j)
                        {
                            CutPlane cutPlane1 = cutPlaneList[y] as CutPlane;
                            CutPlane cutPlane2 = cutPlaneList[y + j] as CutPlane;
                            CutPlane cutPlane3 = new CutPlane(cutPlane1);
                            // The swap copies contents through Set instead of swapping list slots,
                            // so the CutPlane objects keep their positions but exchange values.
                            cutPlane1.Set(cutPlane2);
                            cutPlane2.Set(cutPlane3);
                        }
                    }
                }

                ArrayList cutPlaneListSorted = new ArrayList();
                int add1 = cutPlaneListSorted.Add(cutPlaneList[0]);
                
                int last = 0;
                // After sorting, each lambda is at least the one before it. Because last advances
                // on every add, the test holds for every entry, and all cuts are copied in
                // ascending order.
                for( int k = 1; k < cutPlaneList.Count;k++ )
                {
                    CutPlane CutPlaneSmall = cutPlaneList[last] as CutPlane;
                    CutPlane CutPlaneBig = cutPlaneList[k] as CutPlane;

                    if( CutPlaneBig.lambda > CutPlaneSmall.lambda - 0.0001 )
                    {
                        int add = cutPlaneListSorted.Add(CutPlaneBig);
                        last++;
                    }
                }

                cutPlaneList.Clear();

                // Adds the beam start as an extra boundary, without a ray, unless the first
                // crossing already lies within e of it.
                if (((CutPlane)cutPlaneListSorted[0]).lambda > e)
                {
                    int add = cutPlaneList.Add(new CutPlane(toBeSeperatedRay.Org, (RayXYZ)null, 0));
                }

                foreach (CutPlane cutPlane in cutPlaneListSorted)
                {
                    int add = cutPlaneList.Add(cutPlane);
                }

                int count = cutPlaneList.Count - 1;

                // Likewise adds the beam end unless the last crossing lies within e of the full
                // length. For a beam of length 6 with crossings at 2 and 4, the boundaries become
                // 0, 2, 4 and 6.
                if (((CutPlane)cutPlaneList[count]).lambda < toBeSeperatedRay.Dir.Length - e)
                {
                    int add = cutPlaneList.Add(new CutPlane(toBeSeperatedRay.End, (RayXYZ)null, toBeSeperatedRay.Dir.Length));
                }

                //Create List of shorter rays
                ArrayList lineVectors = new ArrayList();
                // Consecutive boundaries form the segments, so in that example they are 0–2, 2–4
                // and 4–6.
                for (i = 0; i < cutPlaneList.Count - 1; i++)
                {
                    int add = lineVectors.Add((object)new Segment(cutPlaneList[i] as CutPlane, cutPlaneList[i + 1] as CutPlane));

                }

                
                //Cut segments
                foreach (Segment lv in lineVectors)
                {
                    NcNode zuschnitt = this.BerechneZuschnitt(toBeSeperatedRay, lv);

                    if (zuschnitt != null)
                    {
                        // Each piece is a clone of the source element with the trimmed node as its
                        // Bough; its solid is rebuilt before it is stored together with the source
                        // element.
                        AECNcNodeElement neu = origin.Clone() as AECNcNodeElement;
                        if (neu != null)
                        {
                            neu.NcBeamProperties.Bough = zuschnitt;
                            ((BConstructionalElement)neu).ConstructSolidGeometry();
                            m_outputList.Add(new SeperatedNcBeam(neu,origin));
                        }
                    }
                }
            }
            catch ( Exception e )
            {
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
            }
            
        }
        

        /// <summary>
        /// Replaces m_outputList with a new, empty list and fills it with the pieces of all input
        /// beams. Any exception is logged and ends the pass, but pieces already produced stay in
        /// the list.
        /// </summary>
        public void SeperateBeams()
        {
            m_outputList = new List<SeperatedNcBeam>();
            try
            {
                ArrayList toBeSeperatedRays = new ArrayList();
                ArrayList seperatingRays = new ArrayList();

                // An entry that is not an AECNcNodeElement yields null here, so the Bough access
                // throws and ends the whole pass.
                IIBaseObjectEnumerator en = m_inputList.GetEnumerator();
                while (en.MoveNext())
                {

                    // Each beam is represented by the centre-axis ray of its node, tagged with its
                    // page so the cut methods can reach the node and its faces.
                    NcPage beamPage = new NcPage((en.Current as AECNcNodeElement).Bough, eRefPageTyp.eCenter);


                    RayXYZ topEnd = beamPage.GetRay(0, 0);
                    topEnd.Tag = beamPage;
                    int add = toBeSeperatedRays.Add(topEnd);
                }
                 

                en = m_seperateList.GetEnumerator();
                while (en.MoveNext())
                {
                    BaseObject bo = en.Current as BaseObject; 
                    // Separating beams are tagged with their page as well, so FindZShearPlane can
                    // trim to their side faces. Guide rays carry no page and give square cuts
                    // instead.
                    if (bo is AECNcNodeElement)
                    {
                        AECNcNodeElement beam = bo as AECNcNodeElement;

                        NcPage beamPage = new NcPage(beam.Bough, eRefPageTyp.eCenter);
                        RayXYZ topEnd = beamPage.GetRay(0, 0);
                        topEnd.Tag = beamPage;

                        seperatingRays.Add(topEnd);
                    }
                    else if( bo is BGuide3D)
                    {
                        BGuide3D guide = bo as BGuide3D;
                        RayXYZ ray = new RayXYZ(true, guide.P1, guide.P2);

                        // Finite guides are extended by 1000 at both ends so a guide ending just
                        // short of a beam still crosses it. Endless guides are extended far enough
                        // to reach every input beam axis.
                        double reach = 1000;
                        // For an endless guide whose start is 3000 away from a beam's start, with
                        // a 2000-long beam, reach becomes max(1000, 5000) = 5000.
                        if (guide.Endless)
                        {
                            foreach (RayXYZ beamRay in toBeSeperatedRays)
                                reach = Math.Max(reach, (beamRay.Org - ray.Org).Length + beamRay.Dir.Length);
                        }
                        {
                            // This extension applies to every guide, finite or endless, moving
                            // both of its ends outward by reach along its direction.
                            Vector3 toVectorDir = Vector3.Normalize(ray.Dir);
                            Vector3 toVectorOrg = ray.Org - (toVectorDir * reach);
                            Vector3 toVectorEnd = ray.End + (toVectorDir * reach);
                            ray = new RayXYZ(true, toVectorOrg, toVectorEnd);
                        }

                        seperatingRays.Add(ray);
                    }
                }

                ArrayList calculatedRays = new ArrayList();

                

                // The rays were added in enumerator order, so m_inputList[i] must index the same
                // order for each ray to be paired with its own element.
                for (int i = 0; i < toBeSeperatedRays.Count; i++)
                {
                    this.BerechneZuschnitt(m_inputList[i] as AECNcNodeElement, toBeSeperatedRays[i] as RayXYZ, seperatingRays);
                }
                    
                
            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
            }

        }


        #region ICyDialogData
        /// <summary>
        /// Copies only the results and the separating list. The output list is a new List holding
        /// the same entries, the separating list is shared, and the input list is not copied.
        /// </summary>
        private static void CopyTo(BeamSeperateProperties To, BeamSeperateProperties From)
        {
            To.m_outputList = From.m_outputList == null ? null : new List<SeperatedNcBeam>(From.m_outputList);
            To.m_seperateList = From.m_seperateList;
        }

        /// <summary>
        /// Rejects null and non-BeamSeperateProperties targets with an exception, does nothing when
        /// the target is this instance, and copies base values before this class's fields.
        /// </summary>
        public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
        {
            if (destination == null)
                throw new CyUtil.BaseArgumentNullException("destination");

            if (destination == this)
                return;

            BeamSeperateProperties BeamSeperateDest = (destination as BeamSeperateProperties);

            if (BeamSeperateDest == null)
                throw new CyUtil.BaseArgumentException("CyGUI.Base.NotOfDialogData", "destination");

            base.CopyValuesTo(destination);

            CopyTo(BeamSeperateDest, this);
        }

        /// <summary>
        /// Mirror of CopyValuesTo, with the same checks, in the other direction.
        /// </summary>
        public override void CopyValuesFrom(Brivelin.CyGUI.Base.CyDialogData source)
        {
            if (source == null)
                throw new CyUtil.BaseArgumentNullException("source");

            if (source == this)
                return;

            BeamSeperateProperties BeamSeperateSrc = (source as BeamSeperateProperties);

            if (BeamSeperateSrc == null)
                throw new CyUtil.BaseArgumentException("CyGUI.Base.NotOfDialogData", "source");

            base.CopyValuesFrom(source);

            CopyTo(this, BeamSeperateSrc);
        }
        #endregion ICyDialogData

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Adds no pages of its own. It raises the adding and added events with the same arguments
        /// object so listeners can add pages, and always reports success.
        /// </summary>
        public bool AddDialogPages(Brivelin.CyGUI.Base.CyDialogPageArgs args)
        {
            Brivelin.CyGUI.Base.AddDialogPagesEventArgs Ergebnis = new Brivelin.CyGUI.Base.AddDialogPagesEventArgs(args);

            this.FireAddingDialogPages(Ergebnis);

            this.FireAddedDialogPages(Ergebnis);

            return true;
        }
        #endregion ICyDialogPageProvider Members

        #region ICyDialogPreviewProvider Members

        public BrivelinPreview Preview3D
        {
            get { return m_preview; }
            set { m_preview = value; }
        }

        /// <summary>
        /// Null until a preview method has created it.
        /// </summary>
        public object PreviewObject
        {
            get { return m_obj; }
        }


        /// <summary>
        /// Creates the preview object on first use and then rebuilds the scene with only its
        /// visualization.
        /// </summary>
        public void CreatePreviewObject()
        {
            if (m_preview != null)
            {
                if (m_obj == null)
                {
                    m_obj = new BaseBeamSeperate(this);
                    m_preview.Tag = m_obj;
                }


                m_preview.Scene.ClearScene();
                m_preview.Scene.AddObject(m_obj.CreateVisualizationObject());
                
                m_preview.ShowAll();
            }
        }

        /// <summary>
        /// On first use it only creates the object; afterwards it applies the changed dialog data
        /// to the existing object. In both cases the scene is cleared and rebuilt. Exceptions are
        /// caught and not rethrown.
        /// </summary>
        public void UpdatePreviewObject(Brivelin.CyGUI.Base.CyDialogChangeEventArgs eventArgs)
        {
            try
            {

                if (m_preview != null)
                {
                    if (m_obj == null)
                    {
                        m_obj = new BaseBeamSeperate(this);
                        m_preview.Tag = m_obj;


                    }
                    else
                    {
                        bool SomethingChanged = m_obj.ApplyDataToObject(this, eventArgs);
                    }
                    m_preview.Scene.ClearScene();
                    m_preview.Scene.AddObject(m_obj.CreateVisualizationObject());                    
                    m_preview.Refresh();
                }
            }
            catch (Exception ex)
            {
                ex.ToString();
            }
        }


        #endregion ICyDialogPreviewProvider Members

        /// <summary>
        /// Runs the full separation, replacing any earlier results.
        /// </summary>
        public void CutBeams()
        {
            SeperateBeams();
        }

        private void m_preview_RefCurveDoubleClick(object sender, IObjectPickedEventArgs e)
        {
            
        }

        private void m_preview_MouseDownOnRefCurve(object sender, IObjectPickedEventArgs e)
        {
           
        }

        /// <summary>
        /// Beams to be cut; each entry must be an AECNcNodeElement when SeperateBeams runs.
        /// </summary>
        public BaseObjectCollList Objects
        {
            get
            {
                return m_inputList;
            }
            set
            {
                m_inputList = value;
            }
        }

        /// <summary>
        /// Result pairs of new piece and source element, null until SeperateBeams or CopyValuesFrom
        /// assigns them.
        /// </summary>
        public List<SeperatedNcBeam> ObjectsBuffer
        {
            get
            {
                return m_outputList;
            }
            set
            {
                m_outputList = value;
            }
        }

        /// <summary>
        /// Builds a new collection of just the new pieces on each read. It throws if the results
        /// have not been computed yet, because foreach over a null list fails.
        /// </summary>
        public BaseObjectCollList ObjectsBufferColl
        {
            get
            {
                BaseObjectCollList newColl = new BaseObjectCollList();
                foreach (SeperatedNcBeam buffer in m_outputList)
                    newColl.Add(buffer.theNewElement);

                return newColl;

            }
        }

        /// <summary>
        /// Cutting objects; only beams and 3D guides in this collection have any effect.
        /// </summary>
        public BaseObjectCollList SeperatingObjs
        {
            get
            {
                return m_seperateList;
            }
            set
            {
                m_seperateList = value;
            }
        }

        // ICloneable Members

        #region
        public override System.Object Clone()
        {
            // Uses the copy constructor, so the clone has its own copy of the input list, shares
            // the separating list and starts without results.
            BeamSeperateProperties clone = new BeamSeperateProperties(this);

            return clone;
        }

        #endregion ICloneable Members

    }
}
