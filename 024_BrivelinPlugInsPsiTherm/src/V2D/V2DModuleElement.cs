/*
 * Wraps a polygon drawn in a 2D view as a module and turns it into a PsiModuleElement. It keeps
 * optional module and fill property sets, which copying, cloning and serialization carry across in
 * the same way as the heat source wrapper does. There are two creation paths. CreateBaseObject is
 * called through the V2DObject interface and hands over the polygon itself.
 * CreateAsPsiModuleElement returns the typed element, built from a cloned outline and given an
 * empty super-element list.
 */
using System;
using System.Collections.Generic;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Drawing;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace Brivelin.PlugIns.PsiTherm.V2D
{
    [Serializable()]
    public class V2DModuleElement : V2DPolygon, IV2DPsiThermElement
    {
        /// <summary>
        /// Optional; null until assigned or restored, with defaults built on demand when an element
        /// is created.
        /// </summary>
        private PsiModuleProperties moduleProps;
        private Filled2DProperties fill2Dprops;

        // Constructor -----------------------------------------------------------------------------------------------------------------------------------------
        public V2DModuleElement(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags)
        {
            // Keeps this object's own copy of the polygon in place of the one the base constructor
            // stored; fill and line settings stay as the given references.
            this.poly = new Poly2Ex(poly);
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }
        public V2DModuleElement(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(poly, fillProperties, lineProperties, behaviorFlags, priority)
        {
            // Same polygon copy as above, with a drawing priority passed to the base.
            this.poly = new Poly2Ex(poly);
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }
        public V2DModuleElement(V2DModuleElement source) : base(source)
        {
            if (source.moduleProps != null)
            {
                // Non-null sets are duplicated through their copy constructors, so the copy and
                // the source can change independently.
                this.moduleProps = new PsiModuleProperties(source.moduleProps);
            }
            if (source.fill2Dprops != null)
            {
                this.fill2Dprops = new Filled2DProperties(source.fill2Dprops);
            }
        }
        protected V2DModuleElement(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context) 
        {
            // Keys must match those written in GetObjectData; a set stored as null comes back
            // null.
            this.moduleProps = (PsiModuleProperties)info.GetValue("moduleProps", typeof(PsiModuleProperties)); ;
            this.fill2Dprops = (Filled2DProperties)info.GetValue("fill2Dprops", typeof(Filled2DProperties));
        }
        // Properties ------------------------------------------------------------------------------------------------------------------------------------------

        // Members ---------------------------------------------------------------------------------------------------------------------------------------------
        public PsiModuleProperties ModuleProps
        {
            // Setters store the given instance without copying it.
            get { return this.moduleProps; }
            set { this.moduleProps = value; }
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
            // HeatSource and module only
            info.AddValue("moduleProps", this.moduleProps);
            // Both sets are written after the base data; a null set is written as null.
            info.AddValue("fill2Dprops", this.fill2Dprops);
        }
        public override object Clone()
        {
            // Clone deep copies the property sets through the copy constructor.
            return new V2DModuleElement(this);
        }

        // V2DObject implementation ----------------------------------------------------------------------------------------------------------------------------
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            // A null view manager or a missing document raises instead of returning null.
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
                // No polygon means no element.
                if (poly == null || poly.Contours == null)
                {
                    return null;
                }

                // Search for an parent object
                IIBaseObjectEnumerator viewManDocBaseObjectEnu = viewMan2D.ViewManDoc.DocumentGroup.BaseObjectList.GetEnumerator();
                // The enumerator is disposed in finally, even if the scan throws, whenever it
                // implements IDisposable.
                try
                {
                    while (viewManDocBaseObjectEnu.MoveNext())
                    {
                        BView2D b2D = viewManDocBaseObjectEnu.Current as BView2D;
                        if (b2D != null)
                        {
                            if (b2D.View.ViewMap.ViewMan == viewMan2D)
                            {
                                PsiDetailElement detPsi = PsiDetailElement.Find(b2D.View.ViewMap.ViewFoil);
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    IDisposable disposable = viewManDocBaseObjectEnu as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                
                Filled2DProperties fill2Dprops = this.fill2Dprops;
                if(fill2Dprops == null)
                    fill2Dprops = new Filled2DProperties(typeof(PsiModuleElement), 0, Filled2DType.TYPE2, lineProperties, fillProperties);

                // A missing module set falls back to a default for PsiModuleElement with 0. The
                // set is passed to the element as is, so when moduleProps was assigned, the
                // element and this object hold the same instance.
                PsiModuleProperties modProps = this.moduleProps;
                if (modProps == null)
                    modProps = new PsiModuleProperties(typeof(PsiModuleElement), 0);

                // The whole polygon, with all its contours, becomes the single entry of the
                // contour list, and the same Poly2Ex instance is handed over rather than a copy.
                Poly2ExList contourList = new Poly2ExList();
                int n = contourList.Add(poly);
                
                baseObject = new PsiModuleElement(viewMan2D.ViewManDoc, modProps, contourList);
            }
            catch(Exception ex)
            {
                // Failures are logged and yield null.
                Logging.Log(this, "CreateBaseObject<V2DHeatSource>: ", ex, LoggingType.Error);
                baseObject = null;
            }
            return baseObject;
        }
        /// <summary>
        /// Builds the module element without searching for a parent, and from a clone of the
        /// polygon, so later edits to this object do not move the element's outline.
        /// </summary>
        public PsiModuleElement CreateAsPsiModuleElement(ViewMan2D viewMan2D)
        {
            if (viewMan2D == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentNullException("viewMan2D");
            }
            if (viewMan2D.ViewManDoc == null)
            {
                throw new BaseNullReferenceException("viewMan2D.ViewManDoc");
            }
            PsiModuleElement psiModObj = null;
            try
            {
                if (poly == null || poly.Contours == null)
                {
                    return null;
                }
                
                Filled2DProperties fill2Dprops = this.fill2Dprops;
                if(fill2Dprops == null)
                    fill2Dprops = new Filled2DProperties(typeof(PsiModuleElement), 0, Filled2DType.TYPE2, lineProperties, fillProperties);

                PsiModuleProperties modProps = this.moduleProps;
                if (modProps == null)
                    modProps = new PsiModuleProperties(typeof(PsiModuleElement), 0);

                Poly2ExList contourList = new Poly2ExList();
                contourList.Add( poly.Clone() as Poly2Ex);
                
                psiModObj = new PsiModuleElement(viewMan2D.ViewManDoc, modProps, contourList);
                // The super-element list is set to a new empty list, so it is non-null and empty
                // on return.
                psiModObj.SuperElements = new List<SuperElementPoly>();
            }
            catch (Exception ex)
            {
                // Any exception is logged and the method returns null.
                Logging.Log(this, "CreateBaseObject<V2DHeatSource>: ", ex, LoggingType.Error);
                psiModObj = null;
            }
            return psiModObj;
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
