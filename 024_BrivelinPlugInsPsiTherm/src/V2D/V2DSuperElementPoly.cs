using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyAEC;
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
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace Brivelin.PlugIns.PsiTherm.V2D
{
    #region V2DSuperElementPoly

    /// <summary>
    /// 2D drawing object for a super element. It carries the super element and fill properties that
    /// CreateBaseObject copies into a new SuperElementPoly model object.
    /// </summary>
    [Serializable]
    public class V2DSuperElementPoly : V2DPolygon, IV2DPsiThermElement
    {
        #region Class Members

        //wenn man bei einem Super Element auf Eigenschaften wählt kommt man zu dem ANOther3DManagedObject element
        //in diesem Fall wird der element name auf supper element gesetzt (Element Name im Dialog)
        //zuätzlich wird das fill 2dprops objekt gesetzt in dem die Fill und LineProperties gespeichert sind und in das die
        //Daten aus dem Elementeigenschaftendialog wieder zurück geschrieben werden
        // bei der Zuweisung eines Materials wird die Material Coll auch im superProps gespeichert
        //wird eine Wärmebrücke bzw. einen TXyz-Wert zugewiesen wird der im WB Objekt bzw. TEXT_xyz instazierte Managed Objekt
        //in die SuperElementBaseProps gespeichert.   

        private SuperElementBaseProperties superProps;
        private Filled2DProperties fill2Dprops;

        #endregion //Class Members

        #region CTor

        // the polygon is copied
        public V2DSuperElementPoly(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags)
        {
            // Keeps a private copy of the polygon, so later edits to the caller's polygon do not
            // move this element.
            this.poly = new Poly2Ex(poly);

            // Stored here again from the constructor arguments, so CreateBaseObject has them when
            // it builds default fill properties.
            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }

        /// <summary>
        /// Same as the constructor above, with a drawing priority passed to the base class.
        /// </summary>
        public V2DSuperElementPoly(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(poly, fillProperties, lineProperties, behaviorFlags, priority)
        {
            this.poly = new Poly2Ex(poly);

            this.fillProperties = fillProperties;
            this.lineProperties = lineProperties;
        }
        /// <summary>
        /// copy constructor
        /// </summary>
        /// <param name="source"></param>
        public V2DSuperElementPoly(V2DSuperElementPoly source)
            : base(source)
        {
            // Deep-copies both property objects so that a clone and its source never share them. A
            // null source value stays null.
            if (source.superProps != null)
            {
                this.superProps = new SuperElementBaseProperties(source.superProps);
            }

            if (source.fill2Dprops != null)
            {
                this.fill2Dprops = new Filled2DProperties(source.fill2Dprops);
            }
        }

        /// <summary>
        /// nötig wegen ISerializable
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected V2DSuperElementPoly(SerializationInfo info,
            StreamingContext context)
            : base(info, context)
        {
            // These keys must match the names written in GetObjectData, or the stored values fail
            // to load.
            superProps = (SuperElementBaseProperties)info.GetValue("superElementProps", typeof(SuperElementBaseProperties));
            fill2Dprops = (Filled2DProperties)info.GetValue("Filled2DProperties", typeof(Filled2DProperties));
        }

        #endregion //CTor

        #region Properties

        public SuperElementBaseProperties SuperProps
        {
            get { return superProps; }
            set
            {
                superProps = value;
            }
        }

        public Filled2DProperties Fill2Dprops
        {
            get { return fill2Dprops; }
            set
            {
                fill2Dprops = value;
            }
        }

        #endregion //Properties

        #region ISerializable

        /// <summary>
        /// the ISerializable method
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info,
            StreamingContext context)
        {
            base.GetObjectData(info, context);

            // Null values are written too, and they read back as null, which CreateBaseObject then
            // replaces with defaults.
            info.AddValue(@"superElementProps", superProps);
            info.AddValue(@"Filled2DProperties", fill2Dprops);
        }

        /// <summary>
        /// the ICloneable method (calls our copy constructor)
        /// </summary>
        /// <returns></returns>

        public override Object Clone()
        {
            return new V2DSuperElementPoly(this);
        }

        #endregion //ISerializable

        #region IV2DPsiThermElement

        /// <summary>
        /// ReateBaseObject wird von den 2d-actions s.g. createBaseObjects() benutzt bzw. von inheriting objects
        /// gibt ein BaseObject zurück, das vom 2D-Objekt repräsentiert wird bzw. null, wenn das BaseObject noch nicht vollständig ist.
        /// Interface: Das aufrufende ViewMan MUSS gesetzt sein.
        /// </summary>
        /// <param name="viewMan2D"></param>
        /// <returns>a BaseObject or null, or in case of an error or the BaseObject not being whole yet.</returns>
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            // These checks throw outside the try block, so the caller gets the exception instead
            // of a logged null result.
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
                // Without a polygon there is nothing to build, and the method returns null.
                if (poly != null && poly.Contours != null)

                {
                    PsiDetailElement parentObj = null;

                    // Looks for the first 2D view drawn by this view manager and takes the
                    // PsiDetailElement on its foil as parent. If no view matches, parentObj stays
                    // null and the element is created without a parent.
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

                    // Falls back to default polygon fill properties built from the current line
                    // and fill settings when none were assigned.
                    Filled2DProperties f2Dprops = fill2Dprops;

                    if (fill2Dprops == null)
                    {
                        f2Dprops = new Filled2DProperties(typeof(Elements.SuperElements.SuperElementPoly),
                            0, Filled2DType.Polygon,
                            lineProperties,
                            fillProperties);
                    }

                    // Falls back to empty default super element properties when none were
                    // assigned.
                    SuperElementBaseProperties sProps = superProps;

                    if (superProps == null)
                    {
                        sProps = new SuperElementBaseProperties(typeof(Elements.SuperElements.SuperElementPoly), 0);
                    }

                    //benutze nur das erste contour
                    Poly3 poly3 = new Poly3(poly.Contours[0]);

                    // The properties are copied again, so the model object and this 2D object
                    // never share instances.
                    Elements.SuperElements.SuperElementPoly se_poly
                        = new Elements.SuperElements.SuperElementPoly(viewMan2D.ViewManDoc, true, poly3,
                                                        new Filled2DProperties(f2Dprops),
                                                        new SuperElementBaseProperties(sProps));

                    if (parentObj != null)
                    {
                        // The parent is set and the element is registered with it, so the detail
                        // element knows its super elements.
                        se_poly.ParentObj = parentObj; //this HAS to be set!
                        se_poly.ParentObj.AddReferenceToSuperelement(se_poly);
                    }

                    ret = se_poly;
                }
                else
                {
                    ret = null;
                }

            }
            catch (Exception ex)
            {
                // Any failure while building, such as an empty contour list, is logged and turns
                // into a null result.
                Logging.Log(this, "SuperelementPolyCreation failed.", ex, LoggingType.ExceptionCaught);
                ret = null;
            }

            return ret;
        }

        /// <summary>
        /// Transform the temperature section values coll after the symbol/element is transformed.
        /// </summary>
        /// <param name="matrix"></param>
        public override void Transform(Matrix4 matrix)
        {
            // The base class transforms the polygon first. The stored element data is then fixed
            // up with the same matrix, so both stay aligned.
            base.Transform(matrix);

            if (superProps != null)
            {
                superProps.FixElementsTransform(matrix);
            }
        }

        /// <summary>
        /// always true for super elements
        /// </summary>
        public bool IsPartOfPsiTherm
        {
            // Every super element takes part in the PsiTherm calculation.
            get
            {
                return true;
            }
        }

        /// <summary>
        /// New KONVAN calculation is needed after element properties have changed.
        /// </summary>
        public bool NewCalculationIsNecessary
        {
            get
            {
                // Always false for this element type, so a property change does not request a new
                // calculation here.
                return false;
            }
        }
        #endregion //IV2DPsiThermElement
    }

    #endregion //V2DSuperElementPoly
}
