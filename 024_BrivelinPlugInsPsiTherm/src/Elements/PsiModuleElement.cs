/*
 * Holds a PSI-therm module as a list of outline polygons (boundContur), with its
 * PsiModuleProperties kept in the base property collection. The constructors and the BoundContur
 * setter build a new list from the polygons they are given, while BoundPolys hands out the stored
 * list itself. Serialization writes the contour under the key "boundContur"; when reading finds no
 * such entry, a small default rectangle is used instead. Transform moves every polygon and
 * reverses the point order when the matrix mirrors. Insert2DRep draws each polygon as a light gray
 * module graphic, but only for view-specific elements.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Serialization;

using System.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyAEC.Elements;

using Brivelin.CyMath.Geo3D;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.V2D;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    ///////////////////////////////////////////
    /// PsiModuleElement
    /// ////////////////////////////////////////
    [Serializable]
    public class PsiModuleElement : AECElement, ISerializable, ICloneable, IPsiThermElement, ISuperElement
    {
        private Poly2ExList boundContur;

        #region Constructor
        // ctor
        public PsiModuleElement(Document doc, PsiModuleProperties props, Poly2ExList poly)
            : base(doc)
        {
            this.drawingPriority = 0;
            // The PsiModuleProperties getter later finds these properties by their type, not by
            // the returned index.
            int idx = objectProps.Add(props);

            // Builds a new list object from poly instead of keeping the caller's list reference.
            boundContur = new Poly2ExList(poly);
        }
        // Copy-ctor
        public PsiModuleElement(PsiModuleElement source)
            : base(source)
        {
            this.boundContur = new Poly2ExList(source.boundContur);
        }

        // serialize ctor
        protected PsiModuleElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            try
            {
                // GetValue throws when the stream has no "boundContur" entry, which sends control
                // to the catch block below.
                boundContur = (Poly2ExList)info.GetValue("boundContur", typeof(Poly2ExList));
            }
            catch // we have some old elements without this data member
            {
                // Fallback outline: a closed rectangle from x -0.1 to 0.1 and y 0 to 0.1, so 0.2
                // wide and 0.1 high. The fifth point repeats the first one to close it.
                Poly2 poly = new Poly2();
                int idx;
                idx = poly.Points.Add(new Vector2(-0.1, 0));
                idx = poly.Points.Add(new Vector2(0.1, 0));
                idx = poly.Points.Add(new Vector2(0.1, 0.1));
                idx = poly.Points.Add(new Vector2(-0.1, 0.1));
                idx = poly.Points.Add(new Vector2(-0.1, 0));
                Poly2ExList contur = new Poly2ExList();
                idx = contur.Add(new Poly2Ex(poly));
                boundContur = new Poly2ExList(contur);
            }
        }
        #endregion // \Constructor

        #region Properties
        /// <summary>
        /// Gets or sets the bound contur.
        /// </summary>
        /// <value>The bound contur.</value>
        public Poly2ExList BoundContur
        {
            // A null value stores an empty list rather than null, so Transform and Insert2DRep can
            // loop over it and read Count without a null check.
            get { return boundContur; } set { boundContur = (value != null) ? new Poly2ExList(value) : boundContur = new Poly2ExList(); ; }
        }
        #endregion // \Properties

        #region ICloneable implementation
        // create entire copy including a new Guid
        public override object Clone()
        {
            PsiModuleElement element = new PsiModuleElement(this);
            // Clone gives the copy a fresh Guid, so it counts as a separate object.
            element.objectGuid = System.Guid.NewGuid();
            return element;
        }
        #endregion // \ICloneable implementation

        #region BaseObject member overrides
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.UpperSingular:
                // Singular and plural upper-case names use the same resource string. Any other
                // case falls through to the base name.
                case TypeNameCase.UpperPlural: return ResourceHelper.GetString("strPsiModule");
                case TypeNameCase.LowerPlural: return ResourceHelper.GetString("strPsiTherm");
            }
            return base.GetTypeName(nameCase);
        }
        #endregion // \BaseObject member overrides

        #region BaseObject member overrides'
        /// <summary>
        /// clones original object with undo ability
        /// IMPORTANT! this method must be overwritten by derived objects!
        /// </summary>
        /// <returns>pointer to clone (this object must be cast as (BaseObject))</returns>
        public override object CloneUndo()
        {
            // Unlike Clone, no new Guid is assigned here, so the undo copy keeps the identity that
            // the copy constructor gives it.
            return new PsiModuleElement(this);
        }
        #endregion // \BaseObject member overrides'

        #region Serialization
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // The key must match the name read in the serialization constructor, or reading takes
            // the fallback rectangle path.
            info.AddValue("boundContur", boundContur);
        }

        #endregion // \Serialization

        #region -- Transformation --
        /// member overrides
        /// <summary>
        /// Transforms current object.
        /// This method must be overwritten if object contains data members which must be cloned by undo mechanism
        /// </summary>
        /// <param name="matrix">pointer to the BTransfoMatrix.</param>>
        /// <param name="createUndoEntry">is a create undo entry.</param>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);
            foreach (Poly2Ex poly2ex in boundContur)
            {
                poly2ex.Transform(matrix);
                // Entries 0, 1, 4 and 5 form the 2D linear part. If its determinant is negative,
                // the transform is treated as a mirror, and the point order is reversed so the
                // winding direction is restored.
                if (matrix != null && (matrix[0] * matrix[5] - matrix[1] * matrix[4]) < 0)
                {
                    // Example: entries 0 = -1, 5 = 1 and 1 = 4 = 0 give -1 * 1 - 0 * 0 = -1, so
                    // the polygon is reverted. Entries 0 = 0, 1 = 1, 4 = -1, 5 = 0 give 0 - (1 *
                    // -1) = 1, so the order is kept.
                    poly2ex.Revert();
                }
            }
        }
        #endregion // _Transformation_


        [AssignableProperty(typeof(ResourceHelper), "strPsiModuleProps", AssignablePropertyType.Composite)]
        public PsiModuleProperties PsiModuleProperties
        {
            get
            {
                // Yields null when the property collection holds no PsiModuleProperties, because
                // of the as cast.
                PsiModuleProperties props = base.Properties.GetTypedObject(typeof(PsiModuleProperties)) as PsiModuleProperties;
                return props;
            }
        }

        /// <summary>
        /// Picks the outer polygon. A single entry is returned without checking its area. Otherwise
        /// the polygon with the largest absolute area wins, so winding direction does not matter.
        /// For example, areas 4 and -9 select the second polygon.
        /// </summary>
        private Poly2Ex GetBoundContur()
        {
            if (boundContur != null)
            {
                if (boundContur.Count == 1)
                {
                    return boundContur[0];
                }
                Poly2Ex poly2Ex = null;
                double maxArea = 0;
                foreach (Poly2Ex poly2ex in boundContur)
                {
                    double area = Math.Abs(poly2ex.Area);
                    if (area > maxArea)
                    {
                        poly2Ex = poly2ex;
                        maxArea = area;
                    }
                }
                // Null when the list is empty or every area is zero, since only an area strictly
                // above 0 replaces the start value.
                return poly2Ex;
            }
            return null;
        }
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // only insert for view specific objects; global objects schould be bound/updated elsewhere
            if (!IsViewSpecific)
                return;

            // Nothing is drawn for an empty contour.
            if (boundContur.Count < 1)
                return;

            foreach (Poly2Ex poly2 in boundContur)
            {
                FillProperties fillProps = FillProperties.Empty;
                LineProperties lineProps = new LineProperties(LineStyle.Thin, 0.01f, System.Drawing.Color.LightGray);
                lineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;

                // Each polygon becomes its own graphic linked to this element's module properties.
                // Fill is empty and the flags keep the inside from being picked by the UI.
                V2DModuleElement latineModulGraph = new V2DModuleElement(poly2, fillProps, lineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.NotPickableInsideByUI | V2DObjectBehaviorFlags.NoProperties);
                latineModulGraph.ModuleProps = this.PsiModuleProperties;
                // This element is passed as the owner of each inserted graphic.
                viewMan.InsertV2DObject(this, latineModulGraph);
            }
        }

        #region IPsiDetailElement
        public bool IsPartOfPsiTherm
        {
            get
            {
                return true;
            }
        }
        public bool NewCalculationIsNecessary
        {
            get
            {
                // Always false, unlike PsiModuleSymbol, which returns true.
                return false;
            }
        }
        #endregion // IPsiDetailElement

        [AssignableProperty(typeof(ResourceHelper), "strDlgSuperElement", AssignablePropertyType.Composite)]
        public SuperElementBaseProperties SuperProps
        {
            get
            {
                // Returns the first SuperElementBaseProperties found in objectProps.
                foreach (BaseProperties p in objectProps)
                {
                    if (p is SuperElementBaseProperties)
                        return p as SuperElementBaseProperties;
                }

                // create new inside base props                
                SuperElementBaseProperties newSuperProps = new SuperElementBaseProperties(typeof(PsiModuleElement), 0);
                // The getter has a side effect: on a call that finds no super properties, a new
                // set is created and added to base.Properties.
                int idx = base.Properties.Add(newSuperProps);
                return newSuperProps;
            }
        }

        /// <summary>
        /// Not set in any constructor here, so it stays null until assigned.
        /// </summary>
        public List<SuperElementPoly> SuperElements { get; set; }

        #region ICyPolyExGeoContainer Members
        public BBox2 GetBBox2D()
        {
            try
            {
                // Any exception from GetBBox, such as one from a null contour, yields a default
                // empty BBox2.
                return boundContur.GetBBox();
            }
            catch
            {
                return new BBox2();
            }
        }

        public Poly2ExList BoundPolys
        {
            // Returns the stored list itself, so changes made through it affect this element
            // directly.
            get { return boundContur; }
        }

        public virtual bool IsHole()
        {
            return false;
        }
        #endregion // ICyPolyExGeoContainer Members


        #region IPsiThermElement Members

        public CyCore.Graphics2D.Filled2DProperties Props2D
        {
            // This element exposes no filled 2D properties.
            get { return null; }
        }

        public bool TempFillSchematic { get; set; }

        public PsiDetailElement ParentObj { get; set; }

        #endregion

        public bool IsDoublePoly { get; set; }
    }


}
