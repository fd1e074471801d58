/*
 * Groups the rafter axes of two roof sections into tie-piece regions. CollectRays gathers a
 * section's rafter axes, plus those of any parallel section registered through AddParallelSection
 * whose reference edge points the same way. GetRegions keeps the first section's rays that run
 * square to its reference edge and buckets them by origin into TiePieceRegion objects. For each
 * new region it then attaches the second section's square rays that lie on that region's plane.
 * Parallel sections must be added before GetRegions runs, or their rafters are left out.
 */
using System;
using System.Collections.Generic;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;

using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    class ParallelSectionUnion : SectionUnion
    {
        public BaseObjectCollList ParallelSections = new BaseObjectCollList();
        public ParallelSectionUnion(BaseRoofSection plane1, BaseRoofSection plane2) : base(plane1, plane2) { }

        public void AddParallelSection(BaseRoofSection section) {
            int index = this.ParallelSections.Add(section);
        }

        protected void CollectRays(BaseRoofSection section, ref RayXYZArray rays) {
            base.AddRafterAxes(section, ref rays);

            if (this.ParallelSections != null)
            {
                if (this.ParallelSections.Count > 0)
                {
                    // The direction is taken once from this section's reference edge, and each
                    // parallel section is compared against it.
                    Line3 edge = section.SectionProperties.Data.ReferenceEdge;
                    Vector3 direction = Vector3.Normalize(edge.p2 - edge.p1);
                    foreach (BaseRoofSection parallel in this.ParallelSections)
                    {
                        Line3 parallelEdge = parallel.SectionProperties.Data.ReferenceEdge;
                        Vector3 parallelDirection = Vector3.Normalize(parallelEdge.p2 - parallelEdge.p1);
                        double dot = direction.DotProduct(parallelDirection);
                        // A dot product of two unit vectors within 0.0017 of 1 means the edges
                        // point the same way, to within roughly 3.3 degrees. Edges pointing the
                        // opposite way give a dot near -1, a difference near 2, and are skipped.
                        if (Math.Abs(1 - dot) <= 0.0017)
                        {
                            base.AddRafterAxes(parallel, ref rays);
                        }
                    }
                }
            }
        }


        public override TiePieceRegionCollection GetRegions()
        {
            double tolerance = 0.001;
            TiePieceRegionCollection groups = new TiePieceRegionCollection();
            RayXYZArray firstRays = new RayXYZArray();
            RayXYZArray secondRays = new RayXYZArray();
            CollectRays(Section1, ref firstRays);
            CollectRays(Section2, ref secondRays);

            Line3 firstEdge = Section1.SectionProperties.Data.ReferenceEdge;
            Line3 secondEdge = Section2.SectionProperties.Data.ReferenceEdge;
            Vector3 direction = Vector3.Normalize(firstEdge.p2 - firstEdge.p1);

            foreach (RayXYZ ray in firstRays.Rays)
            {
                // A dot near 0 means the ray is square to the reference edge, to within about 0.1
                // degree. Rays along the edge are ignored.
                if (Math.Abs(direction.DotProduct(Vector3.Normalize(ray.Dir))) <= 0.0017)
                {
                    // Rays whose origins lie within 0.001 of an existing region's origin join that
                    // region as extra first rafters.
                    TiePieceRegion group = groups.Find(ray.Org, tolerance);
                    if (group == null)
                    {
                        group = new TiePieceRegion(this, ray.Org, direction);

                        Vector3 firstFoot = firstEdge.PerpendicularPoint(ray.Org);
                        Vector3 secondFoot = secondEdge.PerpendicularPoint(ray.Org);
                        // The reference line runs from the foot of the perpendicular on the first
                        // section's edge to the foot on the second section's edge, both dropped
                        // from the ray origin.
                        group.ReferenceLine = new RayXYZ(true, firstFoot, secondFoot);


                        group.FirstRafters.Add(ray);

                        int index = groups.Add(group);
                    }
                    else
                    {
                        group.FirstRafters.Add(ray);
                        // Only the ray that creates a region triggers the search through the
                        // second section's rays, so later rays in the same bucket skip it.
                        continue;
                    }

                    Vector3 planePoint = group.Plane.Point;
                    Vector3 normalEnd = planePoint + group.Plane.Normal;

                    foreach (RayXYZ other in secondRays.Rays)
                    {
                        if (Math.Abs(direction.DotProduct(Vector3.Normalize(other.Dir))) <= 0.0017)
                        {
                            // A second-section ray is taken when GetLambdaPlumb, measured against
                            // the region's plane point and the end of its normal, is below the
                            // tolerance.
                            if (Math.Abs(Vector3.GetLambdaPlumb(planePoint, normalEnd, other.Org)) < tolerance)
                            {
                                group.SecondRafters.Add(other);
                            }
                        }
                    }

                    // Matched rays are removed only after the scan, so the loop never edits the
                    // collection it is walking. Once removed, they cannot be claimed again by a
                    // later region.
                    foreach (RayXYZ matched in group.SecondRafters.Rays)
                    {
                        secondRays.Rays.Remove(matched);
                    }
                }
            }
            return groups;
        }
    }
}
