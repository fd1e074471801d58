/*
 * Wraps a polygon drawn in a 2D view as a heat source and turns it into a HeatSourceElement of the
 * thermal model. Its three property sets are optional. Copying, cloning and serialization carry
 * each of them across, and CreateBaseObject fills any missing set with a default keyed to
 * HeatSourceElement. While creating the element, it scans the view manager's document for the 2D
 * view that belongs to that manager, so the new element can be attached to the detail element
 * found for that view's foil.
 */
using System;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Drawing;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace Brivelin.PlugIns.PsiTherm.V2D
{
    [Serializable()]
    public class V2DHeatSource : V2DPolygon, IV2DPsiThermElement
    {
        /// <summary>
        /// Optional property sets; each stays null until assigned through its property or restored
        /// by copying or deserialization, and a null set is replaced by a default only inside
        /// CreateBaseObject.
        /// </summary>
        private HeatSourceProperties heatSourceProps;
        private Shape2DProperties shape2DProps;
        private Filled2DProperties fill2Dprops;

        // Constructor -----------------------------------------------------------------------------------------------------------------------------------------
        public V2DHeatSource(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags)
        {
            // Replaces the polygon stored by the base constructor with this object's own copy, so
            // later edits to the caller's Poly2Ex do not reach it; fill and line settings are kept
            // as the given references.
            this.poly = new Poly2Ex(poly);
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }
        public V2DHeatSource(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(poly, fillProperties, lineProperties, behaviorFlags, priority)
        {
            // Same polygon copy as the four-argument constructor, with a drawing priority passed
            // to the base.
            this.poly = new Poly2Ex(poly);
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }
        public V2DHeatSource(V2DHeatSource source) : base(source)
        {
            // Shape2D
            if (source.shape2DProps != null)
            {
                // Each non-null set is duplicated through its copy constructor, so a clone can be
                // edited without changing the source; null sets stay null.
                this.shape2DProps = new Shape2DProperties(source.shape2DProps);
            }
            // Heat Source
            if (source.heatSourceProps != null)
            {
                this.heatSourceProps = new HeatSourceProperties(source.heatSourceProps);
            }
            // Fill props
            if (source.fill2Dprops != null)
            {
                this.fill2Dprops = new Filled2DProperties(source.fill2Dprops);
            }
        }
        /// <summary>
        /// Reads back the keys written by GetObjectData; the names must match exactly, and a set
        /// stored as null comes back as null.
        /// </summary>
        protected V2DHeatSource(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) 
        {
            // Heat Source
            this.heatSourceProps = (HeatSourceProperties)info.GetValue("heatSourceProps", typeof(HeatSourceProperties));
            // Shape2D
            this.shape2DProps = (Shape2DProperties)info.GetValue("shape2DProps", typeof(Shape2DProperties));
            this.fill2Dprops = (Filled2DProperties)info.GetValue("fill2Dprops", typeof(Filled2DProperties));
        } 
        // Properties ------------------------------------------------------------------------------------------------------------------------------------------
         
        // Members ---------------------------------------------------------------------------------------------------------------------------------------------
        public HeatSourceProperties HeatSourceProps
        {
            // The setters store the given instance without copying; CreateBaseObject copies it
            // again before handing it to the element.
            get { return this.heatSourceProps; }
            set { this.heatSourceProps = value; }
        }
        public Shape2DProperties Shape2DProps
        {
            get { return this.shape2DProps; }
            set { this.shape2DProps = value; }
        }
        public Filled2DProperties Fill2Dprops
        {
            get { return this.fill2Dprops; }
            set { this.fill2Dprops = value; }
        }

        // ICloneable implementation ---------------------------------------------------------------------------------------------------------------------------
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
        {
            // Wichtig Basisklasse belasten
            base.GetObjectData(info, context);
            // Heat Source
            info.AddValue("shape2DProps", this.shape2DProps);
            // The three sets are written after the base data under their field names; a null set
            // is written as null, matching what the serialization constructor expects.
            info.AddValue("heatSourceProps", this.heatSourceProps);
            info.AddValue("fill2Dprops", this.fill2Dprops);
        }
        public override object Clone()
        {
            // Cloning goes through the copy constructor, so the property sets are deep copied.
            return new V2DHeatSource(this);
        }

        // V2DObject implementation ----------------------------------------------------------------------------------------------------------------------------
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            // A null view manager or one without a document raises instead of producing a null
            // result.
            if (viewMan2D == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentNullException("viewMan2D");
            }
            if (viewMan2D.ViewManDoc == null)
            {
                throw new BaseNullReferenceException("viewMan2D.ViewManDoc");
            }

            BaseObject baseObject = null;
            try
            {
                // Without a polygon there is nothing to convert, so no element is created.
                if (poly == null || poly.Contours == null)
                {
                    return null;
                }

                // Search for an parent object
                PsiDetailElement detPsi = null;
                // Walks every object in the document group until it finds the BView2D whose view
                // map belongs to this view manager; only that first match is used, and its foil is
                // searched for the PsiDetailElement that becomes the parent.
                IIBaseObjectEnumerator viewManDocBaseObjectEnu = viewMan2D.ViewManDoc.DocumentGroup.BaseObjectList.GetEnumerator();
                try
                {
                    while (viewManDocBaseObjectEnu.MoveNext())
                    {
                        BView2D b2D = viewManDocBaseObjectEnu.Current as BView2D;
                        if (b2D != null)
                        {
                            if (b2D.View.ViewMap.ViewMan == viewMan2D)
                            {
                                detPsi = PsiDetailElement.Find(b2D.View.ViewMap.ViewFoil);
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    // The enumerator is released in finally, even if the scan throws, provided it
                    // implements IDisposable.
                    IDisposable disposable = viewManDocBaseObjectEnu as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
               
                Filled2DProperties fill2Dprops = this.fill2Dprops; 
                // A missing set is replaced by a default for HeatSourceElement with 0; the fill
                // default also takes this object's line and fill settings.
                if(fill2Dprops == null)
                    fill2Dprops = new Filled2DProperties(typeof(HeatSourceElement), 0, Filled2DType.TYPE2, lineProperties, fillProperties);

                HeatSourceProperties heatSourceProps = this.heatSourceProps;
                if (heatSourceProps == null) 
                    heatSourceProps = new HeatSourceProperties(typeof(HeatSourceElement), 0);
           
                Shape2DProperties shape2DProps = this.shape2DProps;
                if(shape2DProps == null) 
                    shape2DProps = new Shape2DProperties(typeof(HeatSourceElement), 0);

                // Only the first contour becomes the element's outline; any further contours of
                // the polygon are not passed on.
                Poly3 poly3 = new Poly3(poly.Contours[0]); 
                
                // The element receives fresh copies of every property set, so it never shares them
                // with this view object.
                HeatSourceElement heatSource = new HeatSourceElement(viewMan2D.ViewManDoc, true, 
                                                                      poly3, 
                                                                      new Filled2DProperties(fill2Dprops),
                                                                      new HeatSourceProperties(heatSourceProps), 
                                                                      new Shape2DProperties(shape2DProps));
                
                // If no detail element was found, the heat source has no parent; otherwise it is
                // linked both ways, with the parent set and the heat source registered with that
                // parent.
                if (detPsi != null)
                {
                    heatSource.ParentObj = detPsi;
                    heatSource.ParentObj.AddReferenceToSuperelement(heatSource);                
                }
                baseObject = heatSource;
            }
            catch(Exception ex)
            {
                // Any failure during creation is logged and turned into a null result instead of
                // propagating.
                Logging.Log(this, "CreateBaseObject<V2DHeatSource>: ", ex, LoggingType.Error);
                baseObject = null;
            }
            return baseObject;
        }
        public bool IsPartOfPsiTherm
        {
            // Always reports membership in PsiTherm; NewCalculationIsNecessary always reports
            // false.
            get { return true; }
        }
        public bool NewCalculationIsNecessary
        {
            get { return false; }
        }
    }
}
