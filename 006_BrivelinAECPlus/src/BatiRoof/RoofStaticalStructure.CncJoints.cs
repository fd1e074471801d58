/*
 * Places automatic CNC joints on a roof. PlaceCncJointsAutomatic resets the shared changedElements
 * list and rebuilds the solids of geometrical joints. It then runs the purlin cut-joint steps and
 * pairs each tie piece with the horizontal purlins parallel to its section's reference edge,
 * rebuilding the solids of everything recorded as changed. For each pair, the vertical overlap of
 * the two cross sections picks a birdsmouth or a marking, and a purlin drilling is added when the
 * tie piece placement asks for one. Each joint is requested by firing a place-CNC event and counts
 * as placed when the handler sets returned data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brivelin.AECPlus.Elements;
using Brivelin.AECPlus;
using Brivelin.CyNcStruct;
using Brivelin.CyMath;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.AECPlus.NcStruct.CAM.Drilling;
using Brivelin.AECPlus.NcStruct.CAM.Birdmouths;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.NcStruct.CAM.Marking;
using CyUtil = Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof
{
    public partial class RoofStaticalStructure
    {
        //firt solution tiepiece nearby purlin edge has no cnc.  if not, create cnc
        private bool GenerateJointTiePiece1(BeamTiePiece tiePiece, RayXYZArray rayArrayPurlin)
        {
            // Returns true when at least one fired event came back with returned data. Any
            // exception is logged with its stack trace and gives false, including one from a
            // purlin ray whose tag is not a BeamPurlin.
            try
            {
                // A tie piece whose CNC was removed by hand gets no joints at all.
                if (tiePiece.IsManuel(ComponentManuelFlags.removed_CNC) == true)
                    return false;
                /* Precondition */
                RayXYZ tiePieceRay = tiePiece.Bough.Tag as RayXYZ;
                if (tiePieceRay == null) return false;
                // The ray's tag must be the tie piece placement, which supplies the drilling
                // settings used further down.
                A.TiePiecePlacement el = tiePieceRay.Tag as A.TiePiecePlacement;
                if (el == null) return false;
                double tolDist = 0.001;

                // The ray origin is taken as the top face, so the bottom is the top minus the
                // cross-section height.
                Double tiePieceTop = tiePieceRay.Org.z;
                Double tiePieceBottom = tiePieceRay.Org.z - tiePiece.CrossSectionHeight;

                bool Processed = false;

                // One event-args object is reused for every event fired for this tie piece; only
                // its data is replaced before each firing.
                AECEventArgs v = new AECEventArgs(null, eAECEventArgsDescription.eRoofStyleCncJointsAutomatic);

                foreach (RayXYZ purlinRay in rayArrayPurlin.Rays)
                {
                    BeamPurlin purlin = purlinRay.Tag as BeamPurlin;
                    if (purlin.IsManuel(ComponentManuelFlags.removed_CNC) == true)
                        continue;
                    Double purlinTop = purlinRay.Org.z;
                    Double purlinBottom = purlinRay.Org.z - purlin.CrossSectionHeight;

                    bool inside = false;
                    Double dist = 0;
                    // Case one: the tie piece top lies inside the purlin height, and dist is how
                    // far it rises above the purlin bottom. Example: purlin from 2.40 to 2.60 and
                    // tie top at 2.50 gives dist 0.10. A tie top exactly at 2.40 gives dist 0.
                    if (tiePieceTop > purlinBottom - tolDist && tiePieceTop < purlinTop - tolDist)
                    {
                        dist = tiePieceTop - purlinBottom;
                        inside = true;
                    }

                    if (!inside)
                    {
                        // Case two: the tie piece bottom lies inside the purlin height, and dist
                        // is how far the purlin top rises above it. This is only tried when case
                        // one failed.
                        if (tiePieceBottom < purlinTop + tolDist && tiePieceBottom > purlinBottom + tolDist)
                        {
                            dist = purlinTop - tiePieceBottom;
                            inside = true;
                        }
                    }
                    if (inside == false)
                        continue;

                    // The plan intersection tolerance is the larger cross-section height plus 1%,
                    // e.g. heights 0.20 and 0.16 give 0.202.
                    double tol = Util.Max(tiePiece.CrossSectionHeight, purlin.CrossSectionHeight) * 1.01;
                    /* If projections of tiepiece and purlin are intersecting, find Cnc jointspos */
                    if (RayXYZ.InterSectionTwoLines(tiePieceRay, purlinRay, tol, 0.001) != null)
                    {
                        // A dist above 0.001 means the sections really overlap, so a birdsmouth is
                        // requested. A dist within 0.001 of zero means the faces only touch, so
                        // only a marking is requested.
                        if (dist > 0.001)
                        {
                            //Cnc Birdsmouth
                            v.data = new ParaBirdmouthEvent(tiePiece, purlin, true);
                            (v.data as ParaBirdmouthEvent).isAutoCnc = true;
                            AECEvents.FireOnPlaceCnc(this, v);
                            if (v.returnedData != null)
                            {
                                Processed = true;
                            }
                        }
                        else
                        {
                            if (Math.Abs(dist) < 0.001)
                            {
                                //Cnc marking
                                v.data = new ParaMarkingEvent(purlin, tiePiece);
                                (v.data as ParaMarkingEvent).isAutoCnc = true;
                                AECEvents.FireOnPlaceCnc(this, v);
                                if (v.returnedData != null)
                                {
                                    Processed = true;
                                }
                            }
                        }
                        //Cnc DrillPurlin
                        if (el.TiePiece.CreateDrillPurlin)
                        {
                            v.data = new ParaDrillingEvent(tiePiece, purlin, el.TiePiece.DrillDiameterPurlin);
                            (v.data as ParaDrillingEvent).isAutoCnc = true;
                            AECEvents.FireOnPlaceCnc(this, v);
                            if (v.returnedData != null)
                            {
                                Processed = true;
                            }
                        }
                    }
                }
                return Processed;
            }
            catch (Exception ex)
            {
                CyUtil.Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }


        //second solution : check in essert eaves and ridges tiepiece anly
        private bool GenerateJointTiePiece2(BaseObjectCollList purlinList)
        {

	        /* WORKING WITH PLACED CncJOINTS */
	        try
	        {
		        /* 1. find purlins and transform into rayArray */
                RayXYZArray rayArrayPurlin = new RayXYZArray();
		        foreach(BeamPurlin purlin in purlinList)
		        {
			        Matrix34 purlinMatrix = purlin.Bough.ComputeGlobalMatrix();
                    // The purlin is turned into a ray from its global origin to the point at its
                    // length along the local X axis.
                    RayXYZ ray = new RayXYZ(true, purlinMatrix.Origin, purlinMatrix.MultPointX(purlin.NcBeamProperties.Length), purlin);
			        // A near-zero vertical component of the direction keeps only horizontal
			        // purlins.
			        if(Util.Abs(ray.Dir.z) < 0.0001) 
			        {
				        rayArrayPurlin.Add(ray); /* we are only dealing with horizontal beams */
			        }
		        }

		        /* 2. Fore each BeamTiePiece in each section */
                BaseObjectCollList sectionList = roof.FindChildren(typeof(BaseRoofSection), true);
		        foreach(BaseRoofSection section in sectionList)
		        {
			        /* now find tiepieces */

                    BaseObjectCollList TieList = section.FindChildren(typeof(BeamTiePiece), true);
			        if(TieList.Count < 1) 
				        continue;

			        /* Find direction of referenceEdge */
			        RayXYZ sectionRef = new RayXYZ(section.SectionProperties.Data.ReferenceEdge, null);
			        // The normalized reference edge direction is used to select the purlins that
			        // run along this section.
			        Vector3 dir = Vector3.Normalize(sectionRef.Dir);
			        /* Find all purlins in section */
			        RayXYZArray purlinArray = new RayXYZArray();
			        foreach(RayXYZ ray in rayArrayPurlin .Rays)

			        {
                        // The absolute dot product accepts both parallel and opposite directions.
                        // A limit of 1e-5 allows an angle of about 0.26 degrees, since cos θ ≥ 1 −
                        // 1e-5.
                        double test = Util.Abs(Util.Abs(Vector3.DotProduct(dir, Vector3.Normalize(ray.Dir))) - 1.0);
                        if (test < 0.00001)
                            purlinArray.Add(ray);

			        }

			        bool somethingInths_Section = false;
			        foreach(BeamTiePiece tiePiece in TieList)
			        {
				        // Tie pieces are only matched against this section's parallel purlins, not
				        // against every purlin of the roof.
				        if (this.GenerateJointTiePiece1(tiePiece, purlinArray) == true)
				        {
					        // The check keeps changedElements free of duplicates, so each element
					        // is rebuilt only once later.
					        if(!changedElements.Contains(tiePiece))
						        changedElements.Add(tiePiece);

					        somethingInths_Section = true;
				        }
			        }
			        if(somethingInths_Section)
			        {
				        // Once any tie piece in the section got a joint, every parallel purlin of
				        // the section is marked changed, not only the ones that were joined.
				        foreach(RayXYZ purlinray in purlinArray.Rays)
				        {
					        if(!changedElements.Contains(purlinray.Tag as BaseObject))
						        changedElements.Add(purlinray.Tag as BaseObject);
				        }
			        }

		        }
		        // Returns true even when no joint was placed; false only follows an exception.
		        return true;
	        }
	        catch(Exception ex)
	        {
                CyUtil.Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
	        }

	        /* END: use placed cncjoints */
        }

    
        /// <summary>
        /// Runs GenerateJointTiePiece1 for every tie piece of the roof against purlinImplied, then
        /// the per-section pass. The results are not used, and errors are logged without being
        /// rethrown.
        /// </summary>
        private void GetPurlins1(BaseObjectCollList purlinList)
        {
	        try
	        {
		        /* find all tiepieces */
                BaseObjectCollList TiePieceList = roof.FindChildren(typeof(BeamTiePiece), true);
		        /* for each tiepiece, compare with each purlins -> place CNC if needed*/
                RayXYZArray purlinImplied = new RayXYZArray();
		        IIBaseObjectEnumerator enumTiePiece = TiePieceList.GetEnumerator();
		        while(enumTiePiece.MoveNext())
		        {
                    BeamTiePiece tiePiece = (BeamTiePiece)enumTiePiece.Current;
			        bool somethingInTiePiece = GenerateJointTiePiece1(tiePiece, purlinImplied);

		        }
                // The per-section pass both places tie piece joints and fills changedElements.
                bool result = GenerateJointTiePiece2(purlinList);
	        }
	        catch(Exception ex)
	        {
                CyUtil.Logging.Log(this, ex.StackTrace, LoggingType.Error);
	        }
        }

        /// <summary>
        /// Walks every descendant of the roof and collects node elements flagged as geometrical
        /// whose geometrical nodes were applied.
        /// </summary>
        internal BaseObjectCollList GetGeometricalJoints()
        {
            BaseObjectCollList cncList = new BaseObjectCollList();
            IIBaseObjectEnumerator enumChildren = roof.FindChildren(null, true).GetEnumerator();
            while (enumChildren.MoveNext())
            {
                /* NcNode could be child of an element. */
                BaseObject next = (BaseObject)enumChildren.Current;
                if (next is AECNcNodeElement) /* all AEC elements are not necessarily node */
                {
                    AECNcNodeElement node = next as AECNcNodeElement;
                    NcNode child = node.Bough;
                    if (node.IsManuel(ComponentManuelFlags.geometrical) == true)
                    {
                        // The && short-circuits, so ApplyGeometricalNodes only runs for nodes
                        // whose CNC was not removed by hand.
                        if (node.IsManuel(ComponentManuelFlags.removed_CNC) == false && this.ApplyGeometricalNodes(child, null) == true)
                        {
                            cncList.Add(node);
                        }
                    }
                }
            }
            return cncList;
        }


        public bool PlaceCncJointsAutomatic()
        {
            try
            {
                // This list must be new before the tie piece pass, which only appends to it.
                changedElements = new BaseObjectCollList();

                /* 1. Update geometrical nodes */
                foreach (AECElement s in this.GetGeometricalJoints())
                {
                    // Each geometrical joint returned above gets its solid rebuilt before the
                    // automatic joints are generated.
                    s.ConstructSolidGeometry();
                }


                /* 2. find all MemberPurlin -> and place BeamTiePiece into  List*/
                BaseObjectCollList purlinList = roof.FindChildren(typeof(BeamPurlin), true);
                // Cut joints with arrings and on rafter board ends are created before the tie
                // piece joints, all using the same purlin list.
                CreateCutJointsBetweenArringAndPurlin(purlinList);
                CreateCutJointsOnRafterBoardEnds(purlinList);
                GetPurlins1(purlinList);

                // Only the tie pieces and purlins recorded during the tie piece pass are rebuilt
                // here.
                foreach (AECElement s in changedElements)
                {
                    s.ConstructSolidGeometry();
                }

                return true;
            }
            catch (Exception ex)
            {
                CyUtil.Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }
    }
}
