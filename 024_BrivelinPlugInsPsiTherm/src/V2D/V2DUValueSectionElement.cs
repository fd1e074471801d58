/*
 * Represents a U-value section as a filled 2D polygon that also carries its section properties and
 * a start and an end point. Copies, clones and serialized round trips carry these three fields
 * along with the polygon. CreateBaseObject turns the 2D object into a UValueSectionElement in the
 * view manager's document, built from the start and end points and a copy of the properties. It
 * also links the new element to the PsiDetailElement found through the view whose map uses the
 * same view manager. Transform keeps the points in step with the polygon.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.V2D
{
    /// ------------------------------------------------------------------------
    /// <summary>
    /// U-value section 2D object
    /// </summary>
    /// ------------------------------------------------------------------------ 
    [Serializable]
    internal class V2DUValueSectionElement : V2DPolygon, IV2DPsiThermElement
    {
        #region Class Members
        /// <summary>
        /// May be null, in which case CreateBaseObject uses new default properties.
        /// </summary>
        private UValueSectionProperties uValueProps;
        /// <summary>
        /// Both points may be null; Transform and the copy constructor skip a null point.
        /// </summary>
        private Vector3 startPoint;
        private Vector3 endPoint;

        #endregion Class Members

        #region CTor
        /// ------------------------------------------------------------------------
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="poly2"></param>
        /// <param name="fillProperties"></param>
        /// <param name="lineProperties"></param>
        /// <param name="behaviorFlags"></param>
        /// ------------------------------------------------------------------------
        public V2DUValueSectionElement(Poly2 poly2, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly2, fillProperties, lineProperties, behaviorFlags)
        {
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// copy constructor
        /// </summary>
        /// <param name="source"></param>
        /// ------------------------------------------------------------------------
        public V2DUValueSectionElement(V2DUValueSectionElement source)
            : base(source)
        {
            // The properties are cloned rather than shared, so editing the copy leaves the source
            // unchanged.
            if (source.uValueProps != null)
            {
                // clone properties
                this.uValueProps = source.uValueProps.Clone() as UValueSectionProperties;
            }

            // The points are cloned as well, so transforming the copy does not move the source's
            // points.
            this.startPoint = source.startPoint != null ? (Vector3)source.startPoint.Clone() : null;
            this.endPoint = source.endPoint != null ? (Vector3)source.endPoint.Clone() : null;
        }
        /// ------------------------------------------------------------------------
        /// <summary>
        /// nötig wegen ISerializable
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        /// ------------------------------------------------------------------------
        protected V2DUValueSectionElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The keys must match those written in GetObjectData. A null value stored under a key
            // comes back as null.
            this.uValueProps = (UValueSectionProperties)info.GetValue("uValueProps", typeof(UValueSectionProperties));
            this.startPoint = (Vector3)info.GetValue("startPoint", typeof(Vector3));
            this.endPoint = (Vector3)info.GetValue("endPoint", typeof(Vector3));
        }

        #endregion CTor

        #region Properties
        public UValueSectionProperties UValueProps
        {
            get { return uValueProps; }
            set
            {
                uValueProps = value;
            }
        }

        public Vector3 StartPoint
        {
            get { return startPoint; }
            set
            {
                startPoint = value;
            }
        }

        public Vector3 EndPoint
        {
            get { return endPoint; }
            set
            {
                endPoint = value;
            }
        }
        #endregion // Properties

        #region ISerializable Implementation
        /// ------------------------------------------------------------------------
        /// <summary>
        /// the ISerializable method
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        /// ------------------------------------------------------------------------
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // The three fields are written under the keys the serialization constructor reads;
            // renaming one would stop existing data from loading.
            info.AddValue(@"uValueProps", uValueProps);
            info.AddValue(@"startPoint", startPoint);
            info.AddValue(@"endPoint", endPoint);
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// the ICloneable method (calls our copy constructor)
        /// </summary>
        /// <returns></returns>
        /// ------------------------------------------------------------------------
        public override Object Clone()
        {
            // The clone goes through the copy constructor, so it gets its own properties and
            // points.
            return new V2DUValueSectionElement(this);
        }

        #endregion ISerializable Implementation

        #region IV2DPsiThermElement Implementation

        /// ------------------------------------------------------------------------
        /// <summary>
        /// ReateBaseObject wird von den 2d-actions s.g. createBaseObjects() benutzt bzw. von inheriting objects
        /// gibt ein BaseObject zurück, das vom 2D-Objekt repräsentiert wird bzw. null, wenn das BaseObject noch nicht vollständig ist.
        /// Interface: Das aufrufende ViewMan MUSS gesetzt sein.
        /// </summary>
        /// <param name="viewMan2D"></param>
        /// <returns>a BaseObject or null, or in case of an error or the BaseObject not being whole yet.</returns>
        /// ------------------------------------------------------------------------
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {

            // The argument checks throw before the try block; any failure after that is logged and
            // returns null.
            if (viewMan2D == null)
            {
                throw new BaseArgumentNullException("viewMan");
            }
            if (viewMan2D.ViewManDoc == null)
            {
                throw new BaseNullReferenceException("viewMan.ViewManDoc.");
            }

            BaseObject ret = null;

            try
            {
                // Without a polygon or a contour list, no element is created and null is returned.
                if (poly != null && poly.Contours != null)
                {
                    PsiDetailElement parentObj = null;
                    // The document's base objects are scanned for the first BView2D whose view map
                    // uses this view manager. PsiDetailElement.Find is then asked for the detail
                    // element on that view's foil, and the first match ends the search.
                    foreach (BaseObject b in viewMan2D.ViewManDoc.DocumentGroup.BaseObjectList)
                    {
                        BView2D view = b as BView2D;

                        if (view != null)
                        {
                            if (view.View.ViewMap.ViewMan == viewMan2D)
                            {
                                //NOTE: the parent for a superelement is ALWAYS a PsiDetailElement.
                                parentObj = PsiDetailElement.Find((BFoil)view.View.ViewMap.ViewFoil);
                                break;
                            }
                        }
                    }

                    // When no properties are set, defaults are built for UValueSectionElement with
                    // 0 as the second argument; either way the element gets its own copy.
                    UValueSectionProperties uvalProps = uValueProps;

                    if (uValueProps == null)
                    {
                        uvalProps = new UValueSectionProperties(typeof(UValueSectionElement), 0);
                    }

                    Poly3 poly3 = new Poly3(poly.Contours[0]);

                    //NOTE: use begin and endpoint
                    UValueSectionElement uval_element
                        = new UValueSectionElement(viewMan2D.ViewManDoc, true,
                                                    startPoint, endPoint, new UValueSectionProperties(uvalProps));

                    // If no matching view or detail element is found, the element is returned
                    // without a parent and is not registered with any detail element.
                    if (parentObj != null)
                    {
                        // Both links are made: the element refers to its detail element, and the
                        // detail element records a reference back to the element.
                        uval_element.ParentObj = parentObj; //this HAS to be set!
                        uval_element.ParentObj.AddReferenceToSuperelement(uval_element);
                    }

                    ret = uval_element;
                }
                else
                {
                    ret = null;
                }

            }
            catch (Exception ex)
            {
                // Any exception during the lookup or construction is logged and turns into a null
                // result.
                Logging.Log(this, "SuperelementPolyCreation failed.", ex, LoggingType.ExceptionCaught);
                ret = null;
            }

            return ret;
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Transform the start and end point after the symbol/element is transformed.
        /// </summary>
        /// <param name="matrix"></param>
        /// ------------------------------------------------------------------------ 
        public override void Transform(Matrix4 matrix)
        {
            // The base class transforms the polygon, and both points are then transformed in place
            // by the same matrix, so the section line stays aligned with the outline.
            base.Transform(matrix);

            if (startPoint != null)
            {
                startPoint.Transform(matrix);
            }

            if (endPoint != null)
            {
                endPoint.Transform(matrix);
            }
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// b is always true for u value sections
        /// </summary>
        /// ------------------------------------------------------------------------
        public bool IsPartOfPsiTherm
        {
            get
            {
                // Always true.
                return true;
            }
        }
        
        /// ------------------------------------------------------------------------
        /// <summary>
        /// New KONVAN calculation is needed after element properties have changed.
        /// </summary>
        /// ------------------------------------------------------------------------
        public bool NewCalculationIsNecessary
        {
            get
            {
                // Always false, so changing this object's properties never signals through this
                // flag that a new calculation is needed.
                return false;
            }
        }

        #endregion // IV2DPsiThermElement Implementation
    }
}
