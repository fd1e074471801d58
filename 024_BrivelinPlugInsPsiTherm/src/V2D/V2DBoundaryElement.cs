/*
 * Provides a serializable 2D polygon shape that can be turned into a BoundaryElement in the
 * document. It carries optional BoundaryPropertries, which the copy and serialization paths keep,
 * the latter under the key "boundProps". CreateBaseObject finds the PsiDetailElement whose view
 * owns the given ViewMan2D. It then builds a BoundaryElement from the polygon's first contour, the
 * stored or default boundary properties, and the shape's fill and line settings, and attaches it
 * to that detail element as a child. Drawing is left to V2DPolygon.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;

namespace Brivelin.PlugIns.PsiTherm.V2D
{
    [Serializable]
    public class V2DBoundaryElement : V2DPolygon, IV2DPsiThermElement
    {

        /// <summary>
        /// Boundary data for the created element; when null, CreateBaseObject falls back to default
        /// free-type properties.
        /// </summary>
        private BoundaryPropertries boundProps = null;

        /// <summary>
        /// Constructor for V2DBoundaryElement
        /// </summary>
        public V2DBoundaryElement(Poly2 poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags)
        {
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }

        /// <summary>
        /// Copy-Constructor als clone Alternative. auch nicht deep.
        /// </summary>
        /// <param name="source"></param>
        public V2DBoundaryElement(V2DBoundaryElement source)
            : base(source)
        {

            // boundProps is replaced by its Clone() result when present, and a null stays null.
            if (source.boundProps != null)
            {
                boundProps =
                    source.boundProps.Clone() as BoundaryPropertries;
            }

        }

        /// <summary>
        /// Serialization Constructor for V2DBoundaryElement
        /// </summary>
        protected V2DBoundaryElement(SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            // Reads the value that GetObjectData stored under "boundProps"; both key strings must
            // stay equal or deserialization fails.
            boundProps =
                    (BoundaryPropertries)info.GetValue("boundProps", typeof(BoundaryPropertries));
        }

        public BoundaryPropertries BoundProps
        {
            get { return boundProps; }
            set { boundProps = value; }
        }

        public override void GetObjectData(SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // add infos from base
            base.GetObjectData(info, context);

            info.AddValue("boundProps" ,boundProps);
        }

        /// <summary>
        /// Clone the object. NOTE: no deep copy
        /// </summary>
        public override object Clone()
        {
            return new V2DBoundaryElement(this);
        }

        /// <summary>
        /// Create the CyCoreGraphic2D Object
        /// </summary>
        /// <param name="viewMan2D">View into which to use as owner</param>
        /// <returns></returns>
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            // Both the view manager and its document are needed to find the detail element and to
            // own the new BoundaryElement, so a missing one throws instead of returning null.
            if (viewMan2D == null)
            {
                throw new BaseArgumentNullException("viewMan2D");
            }

            if (viewMan2D.ViewManDoc == null)
            {
                throw new BaseNullReferenceException("viewMan2D.ViewManDoc");
            }

            BaseObject baseObj = null;

            try
            {
                // Without a polygon or contours there is nothing to build, so null is returned
                // before any search.
                if (poly == null || poly.Contours == null)
                    return baseObj;


                // get Detailelementobj from viewMan2D.

                PsiDetailElement psiDetailObj = null;

                // Takes the first BView2D whose view map uses this viewMan2D and looks up the
                // PsiDetailElement for that view's foil; if nothing matches, the element is
                // created without a parent.
                foreach (BaseObject currentBaseObj in viewMan2D.ViewManDoc.DocumentGroup.BaseObjectList)
                {
                    BView2D currentBView2DObj = currentBaseObj as BView2D;

                    if (currentBView2DObj != null)
                    {
                        if (currentBView2DObj.View.ViewMap.ViewMan == viewMan2D)
                        {
                            // we found the detail element!
                            psiDetailObj = PsiDetailElement.Find(currentBView2DObj.View.ViewMap.ViewFoil);
                            break;
                        }
                    }
                }


                var psiProps = this.boundProps;

                if (psiProps == null)
                {
                    psiProps = new BoundaryPropertries(typeof(BoundaryElement), 0, BoundaryType.free);
                }

                var fillProps = new Filled2DProperties(typeof(BoundaryElement), 0,
                    Filled2DType.FilledAndStroked, lineProperties, fillProperties);

                // Only the first contour becomes the 3D polygon; further contours of the shape are
                // not passed on.
                Poly3 poly3 = new Poly3(poly.Contours[0]);

                // The element receives a new BoundaryPropertries built from psiProps rather than
                // the stored field itself.
                BoundaryElement boundaryElement = new BoundaryElement(viewMan2D.ViewManDoc, true, poly3, fillProps, new BoundaryPropertries(psiProps));

                // add as "subelement" (Child) to psiDetailObj

                if (psiDetailObj != null)
                {
                    // The parent link is set first because the next call goes through ParentObj to
                    // register the element with the detail element.
                    boundaryElement.ParentObj = psiDetailObj;

                    // add the reference in the super element
                    boundaryElement.ParentObj.AddReferenceToSuperelement(boundaryElement);
                }

                baseObj = boundaryElement;
            }
            catch (Exception exception)
            {
                // Any failure is logged and turned into null, so callers see the same result as
                // for a missing polygon.
                Logging.Log(this, "Could not create V2DBoundaryElement", exception, LoggingType.Error);

                baseObj = null;
            }

            return baseObj;
        }

        /// <summary>
        /// Draw the V2DBoundaryElement.
        /// </summary>
        /// <param name="viewMap">Target map</param>
        /// <param name="graphics">Graphics context</param>
        /// <param name="drawingFlags">Drawing flags</param>
        public override void Draw(ViewMap2D viewMap, 
                                  Graphics graphics, 
                                  V2DObjectDrawingFlags drawingFlags)
        {
            base.Draw(viewMap, graphics, drawingFlags);
        }

        #region "IV2DPsiThermElement"
        /// <summary>
        /// Always true, and NewCalculationIsNecessary below is always false.
        /// </summary>
        public bool IsPartOfPsiTherm { get { return true; } }

        public bool NewCalculationIsNecessary
        {
            get { return false;}
        }
        #endregion

    }
}
