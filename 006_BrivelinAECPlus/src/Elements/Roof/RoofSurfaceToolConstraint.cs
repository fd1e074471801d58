/*
 * Limits a point being placed or moved on a roof surface: the point is projected along the view
 * direction onto the plane of the surface's parent crease, then held within the surface's extent
 * along the crease's local x axis. The constructor computes the crease matrices and that extent
 * once, so ConstrainPoint reuses them on every call.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;


using Brivelin.AECPlus.Elements.Beams;

namespace Brivelin.AECPlus.Elements.Roof
{
    public class RoofSurfaceToolConstraint : ToolConstraint
    {
        private BConstructionalElement aNcEle;
        private BaseRoofSurface aSurface;

        /// <summary>
        /// Bounding box of the surface polygon in crease-local coordinates; only its x range is
        /// used for clamping.
        /// </summary>
        private Brivelin.CyMath.Geo3D.BBox3 aSnPanoBoundis;

        /// <summary>
        /// The crease's global matrix, whose origin and transformed Z axis define the projection
        /// plane; aCreaseEntransp is its inverse, mapping into the crease's frame.
        /// </summary>
        private Matrix34 aCreaseTransp;
        private Matrix34 aCreaseEntransp;

        public RoofSurfaceToolConstraint()
        {
            
        }

        public RoofSurfaceToolConstraint(AECNcNodeElement ncEle, BaseRoofSurface parentSurface)
        {
            aNcEle = ncEle;
            aSurface = parentSurface;
            this.Inits();
        }

        /// <summary>
        /// Requires the surface to have a BaseRoofCrease parent; a new Poly3 built from the surface
        /// is transformed into crease coordinates to get the box.
        /// </summary>
        private void Inits()
        {
            BaseRoofCrease aCrease = this.aSurface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
            this.aCreaseTransp = aCrease.GetGlobalMatrix();
            this.aCreaseEntransp = Matrix34.Invert(this.aCreaseTransp);
            
            //Panoboundis
            Poly3 aPan = new Poly3(this.aSurface.RoofSurface);
            aPan.Transform(new Matrix4(this.aCreaseEntransp));
            this.aSnPanoBoundis = aPan.GetBBox();
        }

        /// <summary>
        /// Returns true and overwrites point when the view ray through it meets the crease plane,
        /// false otherwise or on an exception; a ToolMove has DisableZ switched off first.
        /// </summary>
        public override bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
            try
            {
                //Control of the ToolMove
                ToolMove aBbmTl = tool as ToolMove;
                if (aBbmTl != null)
                {
                    if (aBbmTl.DisableZ)
                    {
                        aBbmTl.DisableZ = false;
                    }
                }

                System.Drawing.Point aDcMx = tool.CurrentViewMap.WCtoDC(point);
                Ray aRz = (tool.CurrentViewMap as ViewMapGeo).GetViewRay(aDcMx);

                // The plane normal is unit Z transformed by the crease matrix without normalizing;
                // the line runs from point along the view ray direction.
                Vector3 aXisect = new PlanePN(this.aCreaseTransp.Origin, this.aCreaseTransp.MultNormalNotNormalize(Vector3.unitZ)).Intersection(point, point + aRz.direction);
                if (aXisect != (Vector3)null)
                {
                    double aEps = 1E-3;
                    Vector3 aPin = this.aCreaseEntransp.MultPoint(aXisect);

                    // Only local x is clamped, snapping to a bound within 1e-3 of it: with x from
                    // 0 to 4, local x -0.5 becomes 0, 3.9995 becomes 4, and 2 stays unchanged.
                    if (aPin.x < this.aSnPanoBoundis.min.x + aEps)
                    {
                        aPin.x = this.aSnPanoBoundis.min.x; ;
                        aXisect = this.aCreaseTransp.MultPoint(aPin);
                    }
                    else if (aPin.x > this.aSnPanoBoundis.max.x - aEps)
                    {
                        aPin.x = this.aSnPanoBoundis.max.x;
                        aXisect = this.aCreaseTransp.MultPoint(aPin);
                    }
                    point.CopyValuesFrom(aXisect);

                    return true;
                }
                return false;
            }
            catch (Exception aEx)
            {
                Brivelin.PrilaZo.Logging.Log(this, aEx.StackTrace, Brivelin.PrilaZo.LoggingType.ExceptionCaught);
                return false;
            }
        }
    }
}
