/*
 * Generates the automatic CNC joints of the roof structure. These are birdmouth cuts where
 * rafters, hip and valley beams and valley boards rest on purlins or boards, saw and birdmouth
 * cuts between hip or valley beams and valley boards, and drillings through rafter board ends and
 * their neighbouring rafters. Each joint is requested by filling a ParaBirdmouthEvent or
 * ParaDrillingEvent, wrapping it in AECEventArgs tagged eRoofStyleCncJointsAutomatic and firing
 * AECEvents.FireOnPlaceCnc. Elements that received joints go into the shared changedElements list.
 * CreateCutJointsBetweenArringAndPurlin, CreateCutJointsOnRafterBoardEnds and
 * CreateCutJointOnRafter drive the other methods, and every method logs any exception's stack
 * trace as Fatal instead of rethrowing.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.Floor;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyMath;
using Brivelin.CyCore.Settings;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using GarmeZo;

using Brivelin.AECPlus.NcStruct;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.NcStruct.CAM.Drilling;
using Brivelin.AECPlus.NcStruct.CAM.Birdmouths;

namespace Brivelin.AECPlus.BatiRoof
{
 //-----------------------------------------------------------------------------
 public partial class RoofStaticalStructure
 {
  
  //---------------------------------------------------------------------------
  void CreateCutJointsBetweenHipAndValleyBoards(BaseRoofCrease roofCrease, BaseObjectCollList listBoards)
  {
   try {
   if (listBoards.Count < 1)
    return;
   // Rafters are searched recursively under the crease, and every rafter is tested against every
   // board, so the work grows with rafters times boards.
   BaseObjectCollList beams = roofCrease.FindChildren(typeof(BeamRafter), true);
   // One event object is shared by all firings in this method; only its element fields are
   // overwritten before each FireOnPlaceCnc.
   ParaBirdmouthEvent paraCnc = new ParaBirdmouthEvent(null, null, true);
   paraCnc.isAutoCnc = true;
   AECEventArgs eventAndPara = new AECEventArgs(paraCnc, eAECEventArgsDescription.eRoofStyleCncJointsAutomatic);
   foreach (BeamRafter br in beams)
   {
    // Rafters flagged removed_CNC by the user get no automatic joints.
    if (br.IsManuel(ComponentManuelFlags.removed_CNC))
     continue;
    // The collision test below needs the solid geometry, so it is built on demand when the bough
    // has no box object yet.
    if (br.Bough.boxObject == null)
     br.ConstructSolidGeometry();

    bool hasCut = false;
    // The foreach casts each entry to BeamPurlin; an entry of another type throws, and the catch
    // logs it and ends the pass for all remaining rafters.
    foreach (BeamPurlin lface in listBoards) {
     if (TestCollisonOfTwoElements(br, lface)) {
      paraCnc.birdMouthElement = br;
                     paraCnc.supportingElement1 = lface;
                     paraCnc.withMarkingOnSupportingElement = true;
                     AECEvents.FireOnPlaceCnc(this, eventAndPara);
                     hasCut = true;
                  }
               }
    // A rafter is recorded once even if several boards cut it.
    if (hasCut)
     changedElements.Add(br);
   }
   
   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
   }
  }
  //---------------------------------------------------------------------------
  void CreateCutJointsBetweenArringAndPurlin(BaseObjectCollList listPurlins)
  {
   try {
   //-----------------------------------------------------------------------------
   // Raus zu filtern der im Kopf ausgesparten Pfetten mit der Traufe.
   // Die Auswahl geschieht anhand des Verbindungstyps.
   BaseObjectCollList sortList = new BaseObjectCollList();
   // Only purlins whose joint-type NC attribute equals ITEMNO_JOINT_TYPE_PURLIN_IN_HEAD (compared
   // case-insensitively) are kept; purlins without that attribute are skipped.
   foreach (BeamPurlin purlin in listPurlins)
   {
    NcAttribute nc = purlin.Bough.Attributes.Find(NC_ATTRIBUTNAME_JOINT_TYPE);
    if (nc != null)
    {
     if (String.Compare(ITEMNO_JOINT_TYPE_PURLIN_IN_HEAD, nc.mVal, true) == 0)
      sortList.Add(purlin);
    }
   }
   //-----------------------------------------------------------------------------
   foreach (BaseRoofSection section in roof.FindChildren(typeof(BaseRoofSection), true))
   {
    // Each section contributes its own purlins, and FindChildren also receives
    // typeof(BaseDormerShape).
    BaseObjectCollList localListPurlins = section.FindChildren(typeof(BeamPurlin), true, typeof(BaseDormerShape));
    BaseObjectCollList listCreases = section.FindChildren(typeof(BaseRoofCrease), false);
    // The filtered purlins are merged into every section's list; the Contains check keeps a purlin
    // that already belongs to the section from being added twice.
    foreach (BeamPurlin p in sortList)
    {
     if (!localListPurlins.Contains(p))
      localListPurlins.Add(p);
    }
    // Only creases that are direct children of the section are used, and each one gets birdmouths
    // against the merged purlin list.
    foreach (BaseRoofCrease creaseHip in listCreases)
    {
     CreateCutJointsBetweenHipAndValleyBoards(creaseHip, localListPurlins);
    }
   }
   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
   }
  }
  //---------------------------------------------------------------------------
  void CreateCutJointsBetweenAngleOrBoardValleys(AECNcNodeElement beam, BaseObjectCollList listPurlins, BaseObjectCollList listBoards)
  {
   try {
   // Tolerance used in the height-overlap test below.
   double eps = 0.0001;
   ParaBirdmouthEvent paraCnc = new ParaBirdmouthEvent(null, null, null, true);
   AECEventArgs eventAndPara = new AECEventArgs(paraCnc, eAECEventArgsDescription.eRoofStyleCncJointsAutomatic);
   paraCnc.isAutoCnc = true;
   bool createdCuts = false;
   // These four lists run in parallel, index i describing the same colliding purlin in each.
   List<BeamPurlin> listSortPurlins = new List<BeamPurlin>();
   List<Vector3> listYAxes = new List<Vector3>();
   List<Vector3> listZAxes = new List<Vector3>();
   List<RayXYZ> listAsynmptote = new List<RayXYZ>();
   foreach (BeamPurlin purlin in listPurlins)
   {
    if (TestCollisonOfTwoElements(beam, purlin))
    {
                  // The bottom reference page of the purlin supplies its local frame; its Y and Z
                  // axes are kept in world orientation without normalizing.
                  NcPage ncPage = new NcPage(purlin.Bough, eRefPageTyp.eBottom, false);
                  Matrix34 m = ncPage.matrix;
     listYAxes.Add(m.MultNormalNotNormalize(new Vector3(0.0, 1.0, 0.0)));
     listZAxes.Add(m.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0)));
     // The ray's Tag holds the page and doubles as a pending flag: setting it to null marks the
     // purlin as already consumed, so the outer loop skips it.
     listAsynmptote.Add(new RayXYZ(true, m.Origin, m.MultPointX(1.0), ncPage));
     listSortPurlins.Add(purlin);
    }
   }

   // Purlin i becomes the first support; for hip and valley beams a second purlin j may be paired
   // with it or may replace it.
   for (int i = 0; i < listSortPurlins.Count; ++i)
   {
    if (listAsynmptote[i].Tag == null) continue;
    BeamPurlin pfetteI = listSortPurlins[i];
    BeamPurlin pfetteJ = null;
    // Wenn Auflagerelement ein BeamAngleValley ist dann Auflagerelement ausschneiden.
    if (beam.Bough.Typ == (int)eClientType.HipBeam || beam.Bough.Typ == (int)eClientType.ValleyBeam)
    {
     // Board valleys skip this pairing loop, so each colliding purlin gets its own birdmouth.
     for (int j = 0; j < listSortPurlins.Count; ++j)
     {
      if (j == i) continue;
      if (listAsynmptote[j].Tag == null) continue;
      // Alle horizonatl
      if (listYAxes[i].z > 0.001) continue;
      if (listYAxes[j].z > 0.001) continue;
      if (listAsynmptote[i].Dir.z > 0.001) continue;
      if (listAsynmptote[j].Dir.z > 0.001) continue;
      // newZ is the ray origin height plus a quarter of the purlin height; for example, Org.z 3.0
      // and Height 0.2 give 3.05.
      double newZ1 = listAsynmptote[i].Org.z + 0.5 * listSortPurlins[i].NcBeamProperties.Height * 0.5;
      double newZ2 = listAsynmptote[j].Org.z + 0.5 * listSortPurlins[j].NcBeamProperties.Height * 0.5;
      // Purlins at the same height within 0.001 form one joint with two supports, and j is
      // consumed so it is not processed on its own.
      if (System.Math.Abs(newZ1 - newZ2) < 0.001)
      {
       pfetteJ = listSortPurlins[j];
       listAsynmptote[j].Tag = null;
       break;
      }
      // The overlap branch only applies when both purlins' Z axes have a z component above 0.1 and
      // their axes are not parallel, which the cross product length checks.
      if (listZAxes[i].z > 0.1 && listZAxes[j].z > 0.1)
      {
       // keine paralellen Träger
       Vector3 v = Vector3.CrossProduct(Vector3.Normalize(listAsynmptote[i].Dir), Vector3.Normalize(listAsynmptote[j].Dir));
       if (v.Length > 0.0001)
       {
        // ueberlappen sich Pfetten
        double z1a = listAsynmptote[i].Org.z - 0.5 * listSortPurlins[i].NcBeamProperties.Height * 0.5;
        double z1e = listAsynmptote[j].Org.z - 0.5 * listSortPurlins[j].NcBeamProperties.Height * 0.5;
        if (
         (z1a > z1e - eps && z1a < newZ2 + eps) ||
         (newZ1 > z1e - eps && newZ1 < newZ2 + eps) ||
         (z1e > z1a - eps && z1e < newZ1 + eps) ||
         (newZ2 > z1a - eps && newZ2 < newZ1 + eps))
        {
         // When j is higher, the joint moves to purlin j, pfetteI becomes purlin j with no second
         // support, and i and j are tagged out so neither is processed again.
         if (newZ1 > newZ2)
         {
          listAsynmptote[j].Tag = null;
         }
         else
         {
          listAsynmptote[i].Tag = null;
          listAsynmptote[j].Tag = null;
          pfetteI = listSortPurlins[j];
          pfetteJ = null;
         }
        }//---
       }
      }//---
     }
    }
    // One birdmouth is fired per unconsumed i, with the possibly replaced first support and the
    // optional second one.
    if (pfetteI != null)
    {
     paraCnc.birdMouthElement = beam;
     paraCnc.supportingElement1 = pfetteI;
     paraCnc.supportingElement2 = pfetteJ;
     paraCnc.withMarkingOnSupportingElement = true;
     paraCnc.placeType = eBirdmouthPlaceType.eHipValleyRafterToPurlin;
     AECEvents.FireOnPlaceCnc(this, eventAndPara);
     createdCuts = true;
    }
   }
   // The beam is passed as BeamAngleValley; if it is another type the cast yields null and the
   // called method returns at once.
   if (listBoards != null)
    CreateCutJointsBetweenAngleValleyAndBoards(beam as BeamAngleValley, listBoards, ref createdCuts);
   // The beam is recorded in changedElements only if at least one joint was fired, by either the purlin loop or
   // the board call.
   if (createdCuts)
    changedElements.Add(beam);
   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
   }
  }
  //---------------------------------------------------------------------------
  bool CalcPlaneMillingBetweenValleyAndBoard(BeamAngleValley valley, BeamAngleValley boardValley, ref PlanePN resultPlaneForCut, ref PlanePN resultPlaneForSaw)
  {
   try {
   // The edge is used as its own start point via the Vector3 cast, with P2 as its end; both are
   // cloned so the swap and later edits leave the edge untouched.
   GarmeZoEdge boardEdge = boardValley.roofEdgeReference as GarmeZoEdge;
   Vector3 pBoard1 = (boardEdge as Vector3).Clone() as Vector3;
   Vector3 pBoard2 = boardEdge.P2.Clone() as Vector3;
   // The endpoints are ordered so that pBoard1 is the lower one and pBoard2 the upper one.
   if (pBoard1.z > pBoard2.z) { Vector3 tmp = pBoard1; pBoard1 = pBoard2; pBoard2 = tmp; }
   RayXYZ rayBoardEdge = new RayXYZ(true, pBoard1, pBoard2);
   eRefPageTyp bottomValley = NcPage.GetBottomPage(valley.Bough);
   eRefPageTyp bottomBoard = NcPage.GetBottomPage(boardValley.Bough);
   NcPage ncValley = new NcPage(valley.Bough, bottomValley, true);
   NcPage ncBoardValley = new NcPage(boardValley.Bough, bottomBoard, true);
   // H1 and H2 are the planes at plus and minus half the valley page's sizeY, its two side faces.
   PlanePN planeValleyH1 = ncValley.GetPlaneXZ(0.5 * ncValley.sizeY);
   PlanePN planeValleyH2 = ncValley.GetPlaneXZ(-0.5 * ncValley.sizeY);
   rayBoardEdge.InterSection(planeValleyH1);
   rayBoardEdge.InterSection(planeValleyH2);
   PlanePN planeValley = null;
   // Expressed in the valley's local frame, the sign of p1.y tells on which side face of the
   // valley the board's lower end lies; that face becomes planeValley.
   Vector3 p1 = ncValley.matrixInvers.MultPoint(pBoard1);
   Vector3 p2 = ncValley.matrixInvers.MultPoint(pBoard2);
   if (p1.y > 0.0)
    planeValley = planeValleyH1 * ncValley.matrixInvers;
   else
    planeValley = planeValleyH2 * ncValley.matrixInvers;
   // The board valley's two side edges at z 0 are brought into the valley frame and met with the
   // chosen side face, then converted back to world coordinates.
   RayXYZ rayValleyH1 = ncBoardValley.GetRay(0.5 * ncBoardValley.sizeY, 0.0) * ncValley.matrixInvers;
   RayXYZ rayValleyH2 = ncBoardValley.GetRay(-0.5 * ncBoardValley.sizeY, 0.0) * ncValley.matrixInvers;
   RayXYZ rayBoardEdgeInNcPage = rayBoardEdge * ncValley.matrixInvers;
   Vector3 rayValleyH1In = rayValleyH1.InterSection(planeValley);
   Vector3 rayValleyH2In = rayValleyH2.InterSection(planeValley);
   rayValleyH1In = ncValley.matrix.MultPoint(rayValleyH1In);
   rayValleyH2In = ncValley.matrix.MultPoint(rayValleyH2In);
   // Each plane normal is the horizontal perpendicular of the vector from a side-edge hit point to
   // the board's upper end, obtained by rotating (x, y) to (-y, x) with z 0.
   Vector3 v2 = pBoard2 - rayValleyH2In;
   Vector3 v3 = pBoard2 - rayValleyH1In;
   resultPlaneForCut = new PlanePN(rayValleyH2In, Vector3.Normalize(new Vector3(-v2.y, v2.x, 0.0)));
   resultPlaneForSaw = new PlanePN(rayValleyH1In, Vector3.Normalize(new Vector3(-v3.y, v3.x, 0.0)));
   // When the board's lower end is off the valley's local origin in x, one plane is rebuilt from
   // the other: its normal becomes the other normal turned by 90 degrees in XY, and its point
   // becomes the hit on the side face of a ray from pBoard2 along the other normal.
   if (Util.Abs(p1.x) > 0.001)
   {
    // Example: p1.x 0.2 and p1.y -0.1 give 0.2 times -1, which is negative, so the cut plane is
    // rebuilt from the saw plane; with p1.y 0 the sign is 0 and the else branch runs.
    if ((p1.x * System.Math.Sign(p1.y)) < 0)
    {
     RayXYZ ray = new RayXYZ(false, pBoard2, resultPlaneForSaw.Normal);
     resultPlaneForCut.Normal.x = -resultPlaneForSaw.Normal.y;
     resultPlaneForCut.Normal.y = resultPlaneForSaw.Normal.x;
     resultPlaneForCut.Point = ray.InterSection(planeValley * ncValley.matrix);
    }
    else
    {
     RayXYZ ray = new RayXYZ(false, pBoard2, resultPlaneForCut.Normal);
     resultPlaneForSaw.Normal.x = resultPlaneForCut.Normal.y;
     resultPlaneForSaw.Normal.y = -resultPlaneForCut.Normal.x;
     resultPlaneForSaw.Point = ray.InterSection(planeValley * ncValley.matrix);
    }
   }
   // On an exception the ref planes may be partly assigned, which is why callers must check the
   // false return.
   return true;
   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
    return false;
   }
  }
  //---------------------------------------------------------------------------
  void CreateCutJointsBetweenAngleValleyAndBoards(BeamAngleValley beam, BaseObjectCollList listBoardValley, ref bool createdCuts)
  {
   try {
   // Null here means the caller's beam was not a BeamAngleValley.
   if (beam == null)
    return;
   GarmeZoEdge childEdge = beam.roofEdgeReference as GarmeZoEdge;
   if (childEdge == null) { System.Diagnostics.Debug.Assert(false); return; }

   if (childEdge.IsTyp(7))
    return;

   // The beam's edge is ordered so that p1 is its lower end, which is the end matched against the
   // boards below.
   Vector3 p1 = (childEdge as Vector3).Clone() as Vector3;
   Vector3 p2 = childEdge.P2.Clone() as Vector3;
   if (p1.z > p2.z)
   {
    Vector3 tmp = p1; p1 = p2; p2= tmp;
   }
   BeamAngleValley boardValley = null;
   // The first BeamAngleValley among the boards with either edge endpoint within 0.001 of that
   // lower end is taken; entries of other types or without an edge reference are ignored.
   foreach (AECNcNodeElement lface in listBoardValley)
   {
    if (lface is BeamAngleValley)
    {
     if ((lface as BeamAngleValley).roofEdgeReference == null)
      continue;
     GarmeZoEdge edge = (lface as BeamAngleValley).roofEdgeReference as GarmeZoEdge;
     if ((edge as Vector3).GetDistanceTo(p1) < 0.001 || edge.P2.GetDistanceTo(p1) < 0.001 )
     {
      boardValley = lface as BeamAngleValley;
      break;
     }
    }
   }

   if (boardValley == null)
    return;

   // p1 and p2 are reused for the matched board's edge, again with p1 as the lower end.
   GarmeZoEdge boardEdge = boardValley.roofEdgeReference as GarmeZoEdge;
   p1 = (boardEdge as Vector3).Clone() as Vector3;
   p2 = boardEdge.P2.Clone() as Vector3;
   if (p1.z > p2.z)
   {
    Vector3 tmp = p1; p1 = p2; p2= tmp;
   }
   PlanePN cutPlaneBoard = new PlanePN();
   PlanePN sawPlaneBoard = new PlanePN();
   // If the plane calculation threw, no saw or birdmouth is placed and createdCuts stays
   // unchanged.
   if (!CalcPlaneMillingBetweenValleyAndBoard(beam, boardValley, ref cutPlaneBoard, ref sawPlaneBoard))
    return;
   // The roof level is added to the plane points and the upper board end before they are used for
   // placement.
   double leveZ = roof.GetLevelZ();
   cutPlaneBoard.Point.z += leveZ;
   sawPlaneBoard.Point.z += leveZ;
   p2.z += leveZ;

   // Copies keep the original planes for the saw on the board, while the copies get normals turned
   // to have a non-negative dot product with p2 minus p1 for the birdmouth on the beam.
   PlanePN cutPlaneBoardA = cutPlaneBoard.Clone() as PlanePN;
   PlanePN sawPlaneBoardE = sawPlaneBoard.Clone() as PlanePN;
   Vector3 dir1 = Vector3.Normalize(p2 - p1);
   if (Vector3.DotProduct(dir1, cutPlaneBoardA.Normal) < 0)
    cutPlaneBoardA.Normal *= -1.0;
   if (Vector3.DotProduct(dir1, sawPlaneBoardE.Normal) < 0)
    sawPlaneBoardE.Normal *= -1.0;
   // The saw goes on the board valley at its upper end; the birdmouth below goes on the hip or
   // valley beam.
   CncSaws.CNC_PlaceSaw(boardValley.Bough, p2, cutPlaneBoard, sawPlaneBoard, 0.0, false);
   ParaBirdmouthEvent paraCnc = new ParaBirdmouthEvent(beam, cutPlaneBoardA, sawPlaneBoardE, null, true);
   paraCnc.isAutoCnc = true;
   AECEventArgs eventAndPara = new AECEventArgs(paraCnc, eAECEventArgsDescription.eRoofStyleCncJointsAutomatic);
   AECEvents.FireOnPlaceCnc(this, eventAndPara);
   createdCuts = true;
   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
   }
  }
  //---------------------------------------------------------------------------
  void CreateCutJointsOnRafterBoardEnds(BaseObjectCollList listValleys)
  {
   try {
   AngelAndValleySetReferences();
   // Valleys whose bough type is HipBeam or ValleyBeam go into hips; every other BeamAngleValley
   // goes into boards.
   BaseObjectCollList valleys = roof.FindChildren(typeof(BeamAngleValley), true);
   BaseObjectCollList hips = new BaseObjectCollList();
   BaseObjectCollList boards = new BaseObjectCollList();
   foreach (BeamAngleValley v in valleys)
   {
    if (v.Bough.Typ == (int)eClientType.HipBeam || v.Bough.Typ == (int)eClientType.ValleyBeam)
    {
     // Nur Kehrlatten.
           hips.Add(v);
    }
    else
    {
     boards.Add(v);
    }
   }
         // Valley boards are added to the board group as well.
         boards.AddRange(roof.FindChildren(typeof(BeamValleyBoard), true));
   foreach (AECNcNodeElement beam in hips)
   {
    if (beam.IsManuel(ComponentManuelFlags.removed_CNC))
     continue;
    // Hip and valley beams are tested against the purlin list and also receive cuts against the
    // boards.
    CreateCutJointsBetweenAngleOrBoardValleys(beam, listValleys, boards);
   }
   foreach (AECNcNodeElement beam in boards)
   {
    if (beam.IsManuel(ComponentManuelFlags.removed_CNC))
     continue;
    // Board valleys get only purlin birdmouths, since a null board list skips the board cut.
    CreateCutJointsBetweenAngleOrBoardValleys(beam, listValleys, null);
   }

   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
   }
  }
  //---------------------------------------------------------------------------
  bool CalcAndCreateCutConcern(double cutProjection, double drillDiameter, NcNode boardCut, NcNode otherBoardCut, NcNode neighbour)
  {
   try {
   // A drill diameter below 0.001 means no drilling, and false tells the caller nothing was
   // placed.
   if (drillDiameter < 0.001)
   {
    return false;
   }
   // Both left pages give rays at half their sizeY and z 0, and the common perpendicular of these
   // two rays is the drill axis.
   NcPage page = new NcPage(boardCut, eRefPageTyp.eLeft, false);
   NcPage page1 = new NcPage(neighbour, eRefPageTyp.eLeft, false);
   NcPage page2 = null;
   RayXYZ ray1 = page.GetRay(page.sizeY * 0.5, 0.0);
   RayXYZ ray2 = page1.GetRay(page1.sizeY * 0.5, 0.0);
   RayXYZ spalt = RayXYZ.GetPlumbLine(ray1, ray2);
   if (spalt == null) { return false; }
   // The foot of the axis must lie within the parameter range 0 to Dir.Length on both rays,
   // otherwise the members do not cross inside their lengths.
   double u1 = RayXYZ.GetLambdaPlumb(ray2, spalt.Org);
   if (u1 < 0.0 || u1 > ray2.Dir.Length) { return false; }
   double u2 = RayXYZ.GetLambdaPlumb(ray1, spalt.Org);
   if (u2 < 0.0 || u2 > ray1.Dir.Length) { return false; }
   // A near-zero axis means the two rays meet; the board's ray is then moved to z sizeZ so the
   // perpendicular gets a direction, without repeating the range check.
   if (spalt.Dir.Length < 0.0001)
   {
    ray1 = page.GetRay(page.sizeY * 0.5, page.sizeZ);
    spalt = RayXYZ.GetPlumbLine(ray1, ray2);
    if (spalt == null) { return false; }
    if (spalt.Dir.Length < 0.0001) { return false; }
   }
   // Only horizontal drill axes are accepted, with a z component of at most 1e-5.
   Vector3 z = Vector3.Normalize(spalt.Dir);
   if (Util.Abs(z.z) > 1.0E-05)
    return false;
   if (otherBoardCut != null)
    page2 = new NcPage(otherBoardCut, eRefPageTyp.eLeft, false);
   // The axis is intersected with the z 0 and sizeZ planes of the board and of the other board end
   // when one exists, otherwise of the neighbour.
   Vector3[] points = new Vector3[4];
   PlanePN plane1 = page.GetPlaneXY(0.0);
   PlanePN plane2 = page.GetPlaneXY(page.sizeZ);
   points[0] = spalt.InterSection(plane1);
   points[1] = spalt.InterSection(plane2);
   if (page2 == null)
   {
    PlanePN plane3 = page1.GetPlaneXY(0.0);
    PlanePN plane4 = page1.GetPlaneXY(page1.sizeZ);
    points[2] = spalt.InterSection(plane3);
    points[3] = spalt.InterSection(plane4);
   }
   else
   {
    PlanePN plane3 = page2.GetPlaneXY(0.0);
    PlanePN plane4 = page2.GetPlaneXY(page2.sizeZ);
    points[2] = spalt.InterSection(plane3);
    points[3] = spalt.InterSection(plane4);
   }
   // The smallest and largest parameters along the axis bound the drill; for example -0.12 and
   // 0.18 trim it to run from Org-0.12z to Org+0.18z.
   double del;
   double max = -1e99;
   double min = 1e99;
   for (long i = 0; i < 4; ++i)
   {
    del = RayXYZ.GetLambdaPlumb(spalt, points[i]);
    if (del < min)
     min = del;
    if (del > max)
     max = del;
   }
   // The axis is trimmed only when both bounds lie inside plus or minus 100; otherwise it is kept
   // as computed.
   if ((min > -100.0) && (max < 100.0))
    spalt = new RayXYZ(true, spalt.Org + (z * min), spalt.Org + (z * max));
   ParaDrillingEvent paraDrilling = new ParaDrillingEvent(null, spalt, drillDiameter);
   paraDrilling.isAutoCnc = true;
   AECEventArgs eventAndPara = new AECEventArgs(paraDrilling, eAECEventArgsDescription.eRoofStyleCncJointsAutomatic);


   // The same event is fired once per member, first the neighbour, then the board, then the other
   // board end if present, changing only ncPage in between.
   paraDrilling.ncPage = page1;
   AECEvents.FireOnPlaceCnc(this, eventAndPara);
   paraDrilling.ncPage = page;
   AECEvents.FireOnPlaceCnc(this, eventAndPara);
   if (page2 != null)
   {
    paraDrilling.ncPage = page2;
    AECEvents.FireOnPlaceCnc(this, eventAndPara);
   }
   return true;

   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
    return false;
   }
  }
  //---------------------------------------------------------------------------
  bool CreateCutJointOnRafter(BeamTiePiece beam, BaseObjectCollList listValleys)
  {
   try {
   // The bough Tag must hold a RayXYZ whose own Tag carries the BeamDrillDestiny for this end.
   RayXYZ ray = beam.Bough.Tag as RayXYZ;
   if (ray == null) { System.Diagnostics.Debug.Assert(false); return false; }
   BeamDrillDestiny bdd = ray.Tag as BeamDrillDestiny;
   if (bdd == null)
    return false;
   if (bdd.createdCut == true) return false;
   if (beam.IsManuel(ComponentManuelFlags.removed_CNC)) return false;
   // The end is marked done before the CreateDrillRafter and side-rafter checks, so an end without
   // a drilling is not examined again.
   bdd.createdCut = true;
   if (!bdd.data.CreateDrillRafter) return false;
   SideRafters sideRafters = bdd.sideRafters;
   if (sideRafters == null) return false;
   NcNode p1 = null;
   NcNode boardCut = bdd.end.Bough;
   NcNode p2 = null;
   // The board end is recorded as changed even when a later check returns false.
   if (!changedElements.Contains(bdd.end))
   {
    changedElements.Add(bdd.end);
   }
   // When the paired end was removed from CNC, no drilling is made for either end.
   if (bdd.otherEnd != null && bdd.otherEnd.end != null)
   {
    if (bdd.otherEnd.end.IsManuel(ComponentManuelFlags.removed_CNC))
     return false;
    p2 = bdd.otherEnd.end.Bough;
    // The paired end is marked done so the same joint is not built again from its side.
    bdd.otherEnd.createdCut = true;
    if (!changedElements.Contains(bdd.otherEnd.end))
    {
     changedElements.Add(bdd.otherEnd.end);
    }
   }


   double cutProjection = bdd.data.CutProjection;
   double drillDiameterRafter = bdd.data.DrillDiameterRafter;

   // sgn 0 handles the left neighbour and sgn 1 the right one; a missing or removed neighbour is
   // skipped.
   for (int sgn = 0; sgn < 2; ++sgn)
   {
    BeamTiePieceNeighbourCarrier neighbourCarrier = null;
    if (sgn == 0 && sideRafters.leftNeighbour != null)
     neighbourCarrier = sideRafters.leftNeighbour.Tag as BeamTiePieceNeighbourCarrier;
    if (sgn == 1 && sideRafters.rightNeighbour != null)
     neighbourCarrier = sideRafters.rightNeighbour.Tag as BeamTiePieceNeighbourCarrier;
    if (neighbourCarrier != null)
    {
     if (neighbourCarrier.beam.IsManuel(ComponentManuelFlags.removed_CNC))
      continue;
     p1 = neighbourCarrier.beam.Bough;

     // A neighbour is recorded as changed only when its drilling was actually fired.
     if (this.CalcAndCreateCutConcern(cutProjection, drillDiameterRafter, boardCut, p2, p1))
     {
      if (!changedElements.Contains(neighbourCarrier.beam))
      {
       changedElements.Add(neighbourCarrier.beam);
      }
     }
    }
   }
   // True is returned after the neighbour loop even if no drilling was placed.
   return true;
   } catch (Exception ex) 
   {
    Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
    return false;
   }
  }
   
 }
}
