/*
 * Lays out rafters on roof creases by carrying each rafter as a ray whose Tag is a
 * RafterPlacement, which collects the rafter, surface, edge pair and node as the rays move through
 * the methods. ComputeRoofRafter gathers axis rays, drops duplicates and excluded ones, sorts them
 * by origin x and runs TrimmerJointInsert. ClipRafterRays then clips them to the crease surfaces
 * and builds beams, and LiftToLevel raises the resulting nodes to roof level. CreateBeamAreas and
 * CreateRaftersToCopy read the crease's temp matrices and surface lists, so those must be filled
 * before either is called. GetSectionUnions pairs opposite roof sections, and SetPurlinPlane
 * places a plane at a matching purlin.
 */
using System;
using System.Collections;

using A;
using GarmeZo;
using Brivelin.AECPlus.Elements;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof
{
    public partial class RoofStaticalStructure
    {
        /// <summary>
        /// Returns null when there are no surfaces, when clipping leaves no ray, or on any
        /// exception. Otherwise it returns only those clipped rays whose tag received a Node during
        /// the beam-building step.
        /// </summary>
        internal RayXYZArray ClipRafterRays(BaseRoofCrease crease, RayXYZArray rays, RayXYZArray excludedRays, Poly3List surfaces, bool assignEdges)
        {
            try
            {
                // Each ray that survives clipping is re-expressed in this crease frame before it
                // is stored.
                Matrix34 creaseMatrix = crease.CreaseProperties.Data.GetMatrix();
                if (surfaces.Count <= 0)
                {
                    return null;
                }
                RayXYZArray clippedRays = new RayXYZArray();
                IPoly3Enumerator surfaceEnumerator = surfaces.GetEnumerator();
                while (surfaceEnumerator.MoveNext())
                {
                    GarmeZoSurface surface = (GarmeZoSurface)surfaceEnumerator.Current;
                    // A null result means nothing of the input lies on this surface, and the
                    // surface is skipped.
                    RayXYZArray surfaceRays = crease.ClippAxisList(rays, surface);
                    if (surfaceRays != null)
                    {
                        IEnumerator rayEnumerator = surfaceRays.Rays.GetEnumerator();
                        while (rayEnumerator.MoveNext())
                        {
                            RayXYZ ray = (RayXYZ)rayEnumerator.Current;
                            // A clipped piece is dropped when it is collinear with an excluded ray
                            // within 0.005.
                            if (this.FindCollinearRay(ray, excludedRays, true, 0.005) == null)
                            {
                                RayXYZ localRay = RayXYZ.TransCoordinates(ray, creaseMatrix);
                                RafterPlacement sourceTag = ray.Tag as RafterPlacement;
                                // Each clipped piece gets its own new tag. If one source ray is
                                // cut by two surfaces, the two pieces keep separate Surface values
                                // and share only the Rafter.
                                RafterPlacement tag = new RafterPlacement();
                                // sourceTag is dereferenced without a check, so every incoming ray
                                // must carry an RafterPlacement tag. Otherwise the method logs and returns
                                // null.
                                tag.Rafter = sourceTag.Rafter;
                                tag.Surface = surface;
                                localRay.Tag = tag;
                                clippedRays.Add(localRay);
                            }
                        }
                    }
                }
                // Only the local parameter is replaced, so the caller's array is left unchanged.
                rays = clippedRays;
                if (rays.Rays.Count < 1)
                {
                    return null;
                }
                // For every global surface, each ray looks for an edge at its start and at its end
                // within 0.001. When several surfaces match, each match overwrites Union, so the
                // last matching surface in the list wins.
                if (assignEdges)
                {
                    IPoly3Enumerator globalEnumerator = crease.tempGlobalSurfaceList.GetEnumerator();
                    while (globalEnumerator.MoveNext())
                    {
                        GarmeZoSurface globalSurface = (GarmeZoSurface)globalEnumerator.Current;
                        IEnumerator rayEnumerator = rays.Rays.GetEnumerator();
                        while (rayEnumerator.MoveNext())
                        {
                            RayXYZ ray = (RayXYZ)rayEnumerator.Current;
                            GarmeZoEdge startEdge = globalSurface.FindEdge(ray.Org, ray.Dir, 0.001);
                            // Org + Dir is used as the end point, so Dir here carries the full
                            // segment length, not a unit length.
                            GarmeZoEdge endEdge = globalSurface.FindEdge(ray.Org + ray.Dir, ray.Dir, 0.001);

                            // A pair is stored when either end finds an edge, so one side of the
                            // EdgePair may be null.
                            if (startEdge != null || endEdge != null)
                            {
                                (ray.Tag as RafterPlacement).Union = new EdgePair(startEdge, endEdge);
                            }
                        }
                    }
                }
                // The choice of beam builder depends only on whether the crease reference has
                // curve points: without them crease beams are built, with them ridge beams that
                // stick to the curve.
                if (crease.CreaseProperties.Data.CreaseReference.CurvePoints == null)
                {
                    this.CreateCreaseBeams(crease, rays);
                }
                else
                {
                    this.CreateStickedRidgeBeams(crease, rays);
                }
                // Rays whose tag still has no Node after beam building are dropped here. Callers
                // such as LiftToLevel rely on every returned tag having a Node.
                RayXYZArray validRays = new RayXYZArray();
                IEnumerator validEnumerator = rays.Rays.GetEnumerator();
                while (validEnumerator.MoveNext())
                {
                    RayXYZ candidate = (RayXYZ)validEnumerator.Current;
                    if ((candidate.Tag as RafterPlacement).Node != null)
                    {
                        validRays.Add(candidate);
                    }
                }
                rays = validRays;
                return rays;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Performs an in-place Shell sort by ascending Org.x, halving the gap each round. For 5
        /// rays the gaps are 2 and then 1, and for 0 or 1 rays the loop never runs. Equal x values
        /// may change their relative order.
        /// </summary>
        internal void SortByOriginX(RayXYZArray rays)
        {
            int count = rays.Count;
            int gap = 0;
            int index = 0;
            int start = 0;
            RayXYZ swap = null;
            for (gap = count / 2; gap > 0; gap /= 2)
            {
                for (start = gap; start < count; start++)
                {
                    // The inner loop walks back by the gap, swapping while the earlier ray has the
                    // larger x.
                    for (index = start - gap; index >= 0 && rays.Item(index).Org.x > rays.Item(index + gap).Org.x; index -= gap)
                    {
                        swap = rays.Item(index);
                        rays.Rays[index] = rays.Rays[index + gap];
                        rays.Rays[index + gap] = swap;
                    }
                }
            }
        }

        /// <summary>
        /// A null array does nothing. Every tag must have a Node, which the rays returned by
        /// ClipRafterRays satisfy. Each call appends one more translation, so lifting the same rays
        /// twice raises them twice.
        /// </summary>
        internal void LiftToLevel(RayXYZArray rays)
        {
            if (rays != null)
            {
                double levelZ = roof.GetLevelZ();
                IEnumerator enumerator = rays.Rays.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    RafterPlacement tag = ((RayXYZ)enumerator.Current).Tag as RafterPlacement;
                    // The z translation equals the roof level. The new movement index and the
                    // compute result are both ignored.
                    int movementIndex = tag.Node.Movements.Add(new NcMovementTranslation(new Vector3(0.0, 0.0, levelZ)));
                    bool computed = tag.Node.ComputeMovementsAndParameter();
                }
            }
        }

        /// <summary>
        /// Returns null for an empty element list, when clipping yields nothing, or on an
        /// exception. Otherwise it returns clipped, node-bearing rays already lifted to roof level.
        /// </summary>
        internal RayXYZArray ComputeRoofRafter(BaseRoofCrease crease, BaseObjectCollList elements, BaseObjectCollList excludedElements, BaseObjectCollList extraElements, RayXYZArray extraRays)
        {
            try
            {
                if (elements.Count < 1)
                {
                    return null;
                }

                RayXYZArray elementRays = this.GetRafterAxisRays(crease, elements);
                RayXYZArray excludedRays = this.GetRafterAxisRays(crease, excludedElements);
                RayXYZArray uniqueRays = new RayXYZArray();

                // The first ray on each line is kept. Later collinear rays and rays collinear with
                // an excluded element within 0.005 are skipped.
                IEnumerator rayEnumerator = elementRays.Rays.GetEnumerator();
                while (rayEnumerator.MoveNext())
                {
                    RayXYZ ray = (RayXYZ)rayEnumerator.Current;
                    if (this.FindCollinearRay(ray, uniqueRays) == null)
                    {
                        if (this.FindCollinearRay(ray, excludedRays, true, 0.005) == null)
                        {
                            uniqueRays.Add(ray);
                        }
                    }
                }

                // Sorting happens before the joint insertion and the clipping, so both see the
                // rays in ascending origin x.
                this.SortByOriginX(uniqueRays);

                // The result is not checked, and clipping runs whether or not the insertion
                // succeeded.
                bool prepared = this.TrimmerJointInsert(crease, uniqueRays, extraElements, extraRays);

                // Clipping uses the crease's local surface list with edge assignment on. A null
                // result flows through LiftToLevel unchanged.
                elementRays = this.ClipRafterRays(crease, uniqueRays, excludedRays, crease.tempLocalSurfaceList, true);
                this.LiftToLevel(elementRays);
                return elementRays;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Used when there are no excluded elements, extra elements or extra rays.
        /// </summary>
        internal RayXYZArray ComputeRoofRafter(BaseRoofCrease crease, BaseObjectCollList elements)
        {
            return this.ComputeRoofRafter(crease, elements, null, null, null);
        }

        /// <summary>
        /// Builds one beam area on the roof surface held in surface.Tag and sizes its divider from
        /// the rays, then adds a BeamRafter child for each ray returned by CollectUnmatchedRafters.
        /// Returns null on an exception.
        /// </summary>
        private BaseBeamArea CreateBeamArea(RayXYZArray rays, BaseRoofCrease crease, GarmeZoSurface surface)
        {
            try
            {
                BaseRoofSurface roofSurface = surface.Tag as BaseRoofSurface;
                double rafterWidth = crease.CreaseProperties.Data.Rafter.Width;
                double rafterHeight = crease.CreaseProperties.Data.Rafter.Height;
                // The span covers every ray plus half a rafter width on each side. For rays at x =
                // 0, 1 and 2 with width 0.1, minX is -0.05 and maxX is 2.05.
                double minX = 1e+99;
                double maxX = -1e+99;
                IEnumerator rayEnumerator = rays.Rays.GetEnumerator();
                while (rayEnumerator.MoveNext())
                {
                    RayXYZ ray = (RayXYZ)rayEnumerator.Current;
                    minX = Util.Min(minX, ray.Org.x - 0.5 * rafterWidth);
                    maxX = Util.Max(maxX, ray.Org.x + 0.5 * rafterWidth);
                }

                BeamDivideProperties divideProperties = new BeamDivideProperties(eDivideType.between_variable, typeof(BaseBeamArea), 0);
                divideProperties.ManuelStatus |= 1;

                ParamFieldDivider divider = divideProperties.Divider;
                // Continuing that example, AxisMeasure = (2.1 - 0.1) / 3 ≈ 0.667. The rays must
                // not be empty; CreateBeamAreas only calls this with at least one ray.
                divider.AxisMeasure = (maxX - minX - rafterWidth) / rays.Count;
                divider.mStartPos = minX;
                divider.mEndPos = maxX;
                divider.mBeamHeight = rafterHeight;
                divider.mBeamWidth = divider.mBeamWidthLeft = divider.mBeamWidthRight = rafterWidth;

                divider.mAngleZ = 0.0;

                // The area is placed with crease.tempGlobalMatrix, which CreateBeamAreas sets
                // before calling here.
                BaseBeamArea beamArea = new BaseBeamArea(roof.Document, divideProperties, crease.tempGlobalMatrix);
                roofSurface.AddChildElement(beamArea, false);

                beamArea.ConstructSolidGeometry();

                // The beams are read only after the solid geometry has been constructed.
                AECElementList beams = beamArea.GetBeams();
                BaseObjectCollList rafterList = new BaseObjectCollList();
                BaseObjectCollList beamList = new BaseObjectCollList();

                foreach (IBaseObject obj in beams)
                {
                    BaseObject beam = (BaseObject)obj;
                    int index = beamList.Add(beam);
                }

                RayXYZArray resultRays = new RayXYZArray();
                // The area's beams and an empty result array are passed in. Each returned ray
                // needs a RafterPlacement tag holding both Rafter and Node, because both are used
                // to build the rafter below.
                RayXYZArray rafterRays = this.CollectUnmatchedRafters(crease, rafterList, beamList, resultRays);

                IEnumerator rafterEnumerator = rafterRays.Rays.GetEnumerator();
                while (rafterEnumerator.MoveNext())
                {
                    RayXYZ rafterRay = (RayXYZ)rafterEnumerator.Current;
                    RafterPlacement tag = rafterRay.Tag as RafterPlacement;
                    BaseNcBeamProperties beamProperties = new BaseNcBeamProperties(tag.Rafter.BeamProperties, tag.Node);
                    // Each rafter is created by the crease and attached as a child of the new beam
                    // area, not of the roof surface.
                    BeamRafter rafter = crease.CreateRafter(roof.Document, beamProperties);
                    int childIndex = beamArea.AddChildElement(rafter, false);
                }
                return beamArea;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Verge creases are skipped and report success. Returns false only when an exception is
        /// caught.
        /// </summary>
        internal bool CreateBeamAreas(BaseRoofCrease crease, RayXYZArray rays)
        {
            try
            {
                if (crease.CreaseProperties.Data.IsVerge)
                {
                    return true;
                }
                Matrix34 globalMatrix = crease.GetGlobalMatrix();
                // The crease matrix and its inverse must be set before TiePiecePlacement and before the rays are
                // transformed, because both read these temp fields.
                crease.tempGlobalMatrix = BaseBeamArea.GetFrame(crease);
                crease.tempGlobalMatrixInv = Matrix34.Invert(crease.tempGlobalMatrix);
                crease.ComputeRoofSurfaceParameters();
                double tolerance = 0.0001;
                RayXYZArray localRays = new RayXYZArray();
                IEnumerator rayEnumerator = rays.Rays.GetEnumerator();
                while (rayEnumerator.MoveNext())
                {
                    RayXYZ ray = (RayXYZ)rayEnumerator.Current;
                    // Both ends are mapped into the beam-area frame, and a ray is kept only when
                    // both ends have the same z within 0.0001.
                    Vector3 start = crease.tempGlobalMatrixInv.MultPoint(ray.Org);
                    Vector3 end = crease.tempGlobalMatrixInv.MultPoint(ray.End);
                    if (!(Util.Abs(start.z - end.z) > tolerance))
                    {
                        // When both ends share the same x, start z must equal the height offset
                        // times the horizontal share of the direction, within 0.001. For Dir (3,
                        // 0, 4) that share is 3 / 5 = 0.6, while for a level Dir (3, 4, 0) it is
                        // 1.
                        if (Util.Abs(start.x - end.x) < tolerance)
                        {
                            double slopeFactor = Util.Sqrt(ray.Dir.x * ray.Dir.x + ray.Dir.y * ray.Dir.y) / ray.Dir.Length;
                            double expectedZ = RoofStaticalStructure.GetHeightOffset(crease.CreaseProperties.Data.Rafter.Width, globalMatrix, ray) * slopeFactor;
                            if (Util.Abs(start.z - expectedZ) > 0.001)
                            {
                                continue;
                            }
                        }
                        else if (Util.Abs(start.z) > tolerance)
                        {
                            continue;
                        }
                        else if (Util.Abs(end.z) > tolerance)
                        {
                            continue;
                        }
                        // A new ray is built from the local endpoints, so the original tags are
                        // not carried into the beam areas.
                        localRays.Add(new RayXYZ(true, start, end));
                    }
                }
                // Collinear duplicates in the local frame are removed, and the first ray on each
                // line is kept.
                RayXYZArray uniqueRays = new RayXYZArray();
                rayEnumerator = localRays.Rays.GetEnumerator();
                while (rayEnumerator.MoveNext())
                {
                    RayXYZ candidate = (RayXYZ)rayEnumerator.Current;
                    if (this.FindCollinearRay(candidate, uniqueRays) == null)
                    {
                        uniqueRays.Add(candidate);
                    }
                }
                localRays = uniqueRays;
                IPoly3Enumerator surfaceEnumerator = crease.tempLocalSurfaceList.GetEnumerator();
                while (surfaceEnumerator.MoveNext())
                {
                    GarmeZoSurface surface = (GarmeZoSurface)surfaceEnumerator.Current;
                    // Clipping is done separately for each local surface, and each non-empty
                    // result becomes its own beam area. If one area fails, the failure is logged
                    // inside CreateBeamArea and the loop goes on.
                    RayXYZArray clippedRays = AxisClipping.ClippAxisList(localRays, surface);
                    if (clippedRays != null)
                    {
                        if (clippedRays.Count > 0)
                        {
                            this.CreateBeamArea(clippedRays, crease, surface);
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Builds new, unparented rafters for des from the rafters found under src. Each result
        /// carries its lifted ray in Tag, and the list is empty when nothing survives clipping.
        /// Returns null on an exception.
        /// </summary>
        public static BaseObjectCollList CreateRaftersToCopy(BaseRoofSurface src, BaseRoofSurface des, bool cutRafters)
        {
            try
            {
                BaseObjectCollList result = new BaseObjectCollList();
                BaseRoofCrease sourceCrease = ((AECElement)src).FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                BaseRoofCrease targetCrease = ((AECElement)des).FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
                BaseObjectCollList rafters = ((AECElement)src).FindChildren(typeof(BeamRafter), true);
                Matrix34 sourceMatrix = sourceCrease.GetGlobalMatrix();
                Matrix34 targetMatrix = targetCrease.GetGlobalMatrix();
                Vector3 axisX = new Vector3(1.0, 0.0, 0.0);
                Vector3 axisZ = new Vector3(0.0, 0.0, 1.0);
                Vector3 sourceAxis = sourceMatrix.MultNormalNotNormalize(axisX);
                Vector3 targetAxis = targetMatrix.MultNormalNotNormalize(axisX);
                // The crease x axes are not normalized, so the -0.0017 threshold is applied to the
                // raw dot product.
                bool reversed = Vector3.DotProduct(sourceAxis, targetAxis) < -0.0017;
                RayXYZArray rafterRays = new RayXYZArray();
                double direction;
                Matrix34 targetMatrixInv;
                RayXYZArray projectedRays;
                RayXYZ targetAxisRay;
                Vector3 targetNormal;
                GarmeZoSurface targetSurface;
                Poly3List surfaceList;
                RoofStaticalStructure roofStaticalStructure;
                RayXYZArray cutRays;
                IIBaseObjectEnumerator rafterEnumerator = rafters.GetEnumerator();
                while (rafterEnumerator.MoveNext())
                {
                    BeamRafter rafter = (BeamRafter)rafterEnumerator.Current;
                    RafterPlacement tag = new RafterPlacement();
                    tag.Rafter = rafter;
                    Matrix34 rafterMatrix = rafter.Bough.ComputeGlobalMatrix();
                    // Each source rafter becomes a horizontal unit ray from its bough origin along
                    // the bough x axis. Its tag keeps the source rafter.
                    RayXYZ rafterRay = new RayXYZ(false, rafterMatrix.Origin, rafterMatrix.MultNormalNotNormalize(axisX), tag);
                    rafterRay.Dir.z = 0.0;
                    double length = rafterRay.Dir.Normalize();
                    rafterRays.Add(rafterRay);
                }
                direction = 1.0;
                if (reversed)
                {
                    direction = -1.0;
                }
                targetMatrixInv = Matrix34.Invert(targetMatrix);
                projectedRays = new RayXYZArray();
                targetAxisRay = new RayXYZ(false, targetMatrix.Origin, targetAxis);
                targetNormal = targetMatrix.MultNormalNotNormalize(axisZ);
                IEnumerator rayEnumerator = rafterRays.Rays.GetEnumerator();
                while (rayEnumerator.MoveNext())
                {
                    RayXYZ ray = (RayXYZ)rayEnumerator.Current;
                    // Rays that do not intersect the target crease axis are skipped.
                    Vector3 intersection = RayXYZ.InterSectionTwoRays(targetAxisRay, ray);
                    if (intersection != null)
                    {
                        // The direction is flipped when the creases face opposite ways. It is then
                        // flattened and normalized, so End lies one unit along it.
                        RayXYZ projectedRay = new RayXYZ(false, intersection, ray.Dir * direction, ray.Tag);
                        projectedRay.Dir.z = 0.0;
                        double projectedLength = projectedRay.Dir.Normalize();
                        // That end point is dropped onto the target crease's vertical plane, and
                        // the ray is redirected from the intersection to the piercing point. If
                        // there is no piercing point, the ray is skipped.
                        Vector3 piercing = Vector3.PiercingVertialWidthPlane(projectedRay.End, targetMatrix.Origin, targetNormal);
                        if (piercing != null)
                        {
                            projectedRay.Dir = piercing - intersection;
                            // The ray is taken into the target crease frame and flattened again,
                            // to match the local surface from GetRoofSurface.
                            projectedRay = RayXYZ.TransCoordinates(projectedRay, targetMatrixInv);
                            projectedRay.Dir.z = 0.0;
                            double localLength = projectedRay.Dir.Normalize();
                            projectedRays.Add(projectedRay);
                        }
                    }
                }
                targetSurface = des.GetRoofSurface(targetMatrixInv);
                surfaceList = new Poly3List();
                surfaceList.Add((Poly3)targetSurface);
                roofStaticalStructure = new RoofStaticalStructure(((AECElement)des).FindParent(typeof(AECRoofElement)) as AECRoofElement);
                // A separate structure for des's roof clips against the single target surface with
                // no excluded rays. cutRafters decides whether edges are assigned.
                cutRays = roofStaticalStructure.ClipRafterRays(targetCrease, projectedRays, null, surfaceList, cutRafters);
                if (cutRays != null)
                {
                    double levelZ = roofStaticalStructure.roof.GetLevelZ();
                    rayEnumerator = cutRays.Rays.GetEnumerator();
                    while (rayEnumerator.MoveNext())
                    {
                        RayXYZ cutRay = (RayXYZ)rayEnumerator.Current;
                        RafterPlacement cutTag = cutRay.Tag as RafterPlacement;
                        // Unlike LiftToLevel, ComputeMovementsAndParameter is not called after
                        // this translation is added.
                        int movementIndex = cutTag.Node.Movements.Add(new NcMovementTranslation(new Vector3(0.0, 0.0, levelZ)));
                        BaseNcBeamProperties beamProperties = new BaseNcBeamProperties(cutTag.Rafter.BeamProperties, cutTag.Node);
                        // The rafter is created in src's document. The ray origin is raised by the
                        // same level as its node before the ray is stored in Tag.
                        BeamRafter newRafter = new BeamRafter(src.Document, beamProperties);
                        cutRay.Org.z += levelZ;
                        newRafter.Tag = cutRay;
                        int index = result.Add((IBaseObject)newRafter);
                    }
                }
                return result;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// The first pass creates one union per opposite pair. The second pass adds a single union
        /// for each section that has no opposite. A roof without sections gives an empty
        /// collection, and an exception gives null.
        /// </summary>
        internal SectionUnionCollection GetSectionUnions()
        {
            try
            {
                SectionUnionCollection sectionPairs = new SectionUnionCollection();
                AECRoofElement roofElement = this.roof;
                BaseObjectCollList sections = ((AECElement)roofElement).FindChildren(typeof(BaseRoofSection), true);
                IIBaseObjectEnumerator sectionEnumerator = sections.GetEnumerator();
                while (sectionEnumerator.MoveNext())
                {
                    BaseRoofSection section = (BaseRoofSection)sectionEnumerator.Current;
                    BaseRoofSection opposite = section.OpposideSection;
                    if (opposite != null)
                    {
                        // A pair is stored only once for both directions. When the pair already
                        // exists and this section is not its Section2 side, the section is recorded on
                        // it as the other side.
                        SectionUnion pair = sectionPairs.Find(section, opposite);
                        if (pair == null)
                        {
                            int index = sectionPairs.Add(section, opposite);
                        }
                        else
                        {
                            ParallelSectionUnion sectionPair = pair as ParallelSectionUnion;
                            if (sectionPair != null)
                            {
                                if (!section.Equals(sectionPair.Section2))
                                {
                                    sectionPair.AddParallelSection(section);
                                }
                            }
                        }
                    }
                }

                sectionEnumerator = sections.GetEnumerator();
                while (sectionEnumerator.MoveNext())
                {
                    BaseRoofSection single = (BaseRoofSection)sectionEnumerator.Current;
                    if (single.OpposideSection == null)
                    {
                        int singleIndex = sectionPairs.Add(new SingleSectionUnion(single));
                    }
                }
                return sectionPairs;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Leaves plane unchanged when tag is null or no purlin matches. Otherwise it sets plane's
        /// point and normal from the section's reference edge. Exceptions are logged and not
        /// rethrown.
        /// </summary>
        private void SetPurlinPlane(bool flag, RafterPlacement tag, TiePiece tiePiece, RayXYZ ray, ref PlanePN plane)
        {
            try
            {
                if (tag == null)
                {
                    return;
                }
                double tolerance = 0.001;
                double supportHeight = tiePiece.SupportHeight;
                double height = tiePiece.Height;
                Crease crease = tag.Crease.CreaseProperties.Data;
                TemplatePurlin purlin = null;
                IEnumerator purlinEnumerator = ((CollectionBase)crease.Purlins).GetEnumerator();
                // The first purlin whose support height is within 0.001 of the tie piece's support
                // height is used.
                while (purlinEnumerator.MoveNext())
                {
                    TemplatePurlin candidate = (TemplatePurlin)purlinEnumerator.Current;
                    double candidateHeight = candidate.SuppHeight;
                    Vector2 candidateSize = candidate.Size;
                    double candidateWidth = candidateSize.y;
                    if (Util.Abs(supportHeight - candidateHeight) < tolerance)
                    {
                        purlin = candidate;
                        break;
                    }
                }

                if (purlin == null) return;

                Line3 referenceEdge = (tag.Crease.FindParent(typeof(BaseRoofSection)) as BaseRoofSection).SectionProperties.Data.ReferenceEdge;
                Vector3 edgeDirection = referenceEdge.p2 - referenceEdge.p1;
                // The normal is the edge direction turned 90 degrees counterclockwise in plan
                // view. For an edge from (0, 0) to (10, 0) it is (0, 1, 0).
                Vector3 normal = Vector3.Normalize(new Vector3(-edgeDirection.y, edgeDirection.x, 0.0));
                // With GroundDist 2 and Size.x 0.2, the point lies 2.2 along that normal from p1,
                // at the ray's origin height.
                plane.Point = referenceEdge.p1 + normal * (purlin.GroundDist + purlin.Size.x);
                plane.Point.z = ray.Org.z;
                // The stored normal points back toward the reference edge, here (0, -1, 0).
                plane.Normal = normal * -1.0;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
    }
}
