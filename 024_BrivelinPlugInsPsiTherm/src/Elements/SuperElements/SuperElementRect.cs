/*
 * Rectangular super element of a PsiTherm detail: a four-corner BaseRect carrying a cloned
 * SuperElementBaseProperties at the front of its property list and an optional list of 2D boundary
 * polygons. The polygons follow the rectangle through Move, Rotate and Transform, are copied on
 * cloning and are serialized under "BoundPolys". ParentObj links the element to the
 * PsiDetailElement found for its Foil and is looked up again after loading and on parent changes.
 * Insert2DRep uses the parent's settings to draw the boundary polygons, a thin gray outline or the
 * plain rectangle; nothing is drawn in 3D.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
    #region
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Graphics2D;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Attributes;
    using Brivelin.PlugIns.PsiTherm.Elements;
    using Brivelin.PlugIns.PsiTherm.V2D;
    using NineRays.Obfuscator;

    using System;
    using System.Drawing;
    using System.Runtime.Serialization;
    using ResourceHelper = Brivelin.PlugIns.PsiTherm.ResourceHelper;

    #endregion

    [Serializable]
    [NotObfuscate]
    public class SuperElementRect : BaseRect, IPsiThermElement, ISuperElement, IResizableObject
    {
        /// <summary>
        /// Held as BaseObject; the ParentObj getter yields null when it is not a PsiDetailElement.
        /// </summary>
        private BaseObject parentObj;
        /// <summary>
        /// When not empty, schematic drawing uses these polygons instead of the four corners.
        /// </summary>
        private Poly2ExList boundPolys = new Poly2ExList();
        /// <summary>
        /// When true, schematic drawing with fill is used even if the parent has schematic
        /// representation or fill elements switched off.
        /// </summary>
        private bool tempFillSchematic;
        private bool isDoublePoly;

        /// <summary>
        /// The super properties are cloned and put at index 0 of objectProps, so SuperProps finds
        /// them first. With null superProps none is added, and SuperProps can then return null.
        /// </summary>
        public SuperElementRect(Document doc, bool viewSpecific, Vector3 pt1, Vector3 pt2, Vector3 pt3, Vector3 pt4,
            Filled2DProperties properties2D, SuperElementBaseProperties superProps) :
                base(doc, viewSpecific, pt1, pt2, pt3, pt4, properties2D)
        {
            if (null != superProps)
            {
                SuperElementBaseProperties newProp =
                    (SuperElementBaseProperties)superProps.Clone();

                this.objectProps.Insert(0, newProp);
            }

            this.DrawingPriority = 7;
        }

        /// <summary>
        /// After the base copy, CopyValuesTo gives the new element a copy of the boundary polygon
        /// list; parentObj and the two flags are not set here.
        /// </summary>
        public SuperElementRect(SuperElementRect source)
            : base(source)
        {
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// If "BoundPolys" cannot be read, the exception is ignored and the field keeps its initial
        /// empty list.
        /// </summary>
        protected SuperElementRect(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            try
            {
                this.boundPolys = (Poly2ExList)info.GetValue("BoundPolys", typeof(Poly2ExList));
            }
            catch
            {
            }
        }

        public PsiDetailElement ParentObj
        {
            set
            {
                parentObj = value;
            }
            get
            {
                return parentObj as PsiDetailElement;
            }
        }

        public Poly2ExList BoundPolys
        {
            get { return boundPolys; }
        }

        public bool TempFillSchematic
        {
            get
            {
                return tempFillSchematic;
            }
            set
            {
                tempFillSchematic = value;
            }
        }

        public bool IsDoublePoly
        {
            get
            {
                return isDoublePoly;
            }
            set
            {
                isDoublePoly = value;
            }
        }

        /// <summary>
        /// Only the boundary polygon list is copied, through Poly2ExList.Copy; derived classes can
        /// override to copy more.
        /// </summary>
        public virtual void CopyValuesTo(SuperElementRect des)
        {
            des.boundPolys = this.boundPolys.Copy();
        }

        /// <summary>
        /// Uses the same key that the deserialization constructor reads.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("BoundPolys", boundPolys);
        }

        /// <summary>
        /// Localized super element label followed by whatever SuperElementPoly.AppendPropertiesInfo
        /// adds from SuperProps.
        /// </summary>
        public override string GetToolTipInfoObjectText()
        {
            string strInfo = ResourceHelper.GetString("strSuperElement");
            SuperElementPoly.AppendPropertiesInfo(ref strInfo, this.SuperProps);
            return strInfo;
        }

        public override ObjectToolTipInfo GetToolTipInfo()
        {
            ObjectToolTipInfo info = new ObjectToolTipInfo();
            info.ToolTipText = GetToolTipInfoObjectText();
            return info;
        }

        /// <summary>
        /// GetObjectData does not write parentObj, so after loading the parent is found again from
        /// the Foil.
        /// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            this.ParentObj = PsiDetailElement.Find(this.Foil) as PsiDetailElement;
        }

        /// <summary>
        /// Creating and CreationComplete are checked first, so a flag set containing Creating
        /// together with Translate still counts as mutable. Otherwise any of Translate, Rotate or
        /// Apply makes it false, and all other modifications true.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.Creating))
                //point not set?
                return true;
            else if (FlagSet.AnyFlagsSet(modification, Modifications.CreationComplete))
                //create complete?
                return true;
            else if (FlagSet.AnyFlagsSet(modification, Modifications.Translate |
                                                       Modifications.Rotate |
                                                       Modifications.Apply))
                return false;
            else
                return true;
        }

        /// <summary>
        /// On these three events the parent is looked up only when none is set yet and a Foil
        /// exists; an existing ParentObj is kept.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            BaseObjectEventDescription eventDesription = eventArgs.Description;

            if (eventDesription == BaseObjectEventDescription.ParentChanged ||
                eventDesription == BaseObjectEventDescription.AdoptingChildren ||
                eventDesription == BaseObjectEventDescription.RemovingParent)
            {
                if (null == ParentObj)
                {
                    if (null != this.Foil)
                    {
                        ParentObj = PsiDetailElement.Find(this.Foil) as PsiDetailElement;
                    }
                }
            }
        }

        /// <summary>
        /// Boundary polygons are shifted by the x and y of the translation only, as they are 2D.
        /// </summary>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);

            //translate bound polys
            using (System.Collections.Generic.IEnumerator<Poly2Ex> it = boundPolys.GetEnumerator())
            {
                while (it.MoveNext())
                {
                    it.Current.Translate(translation.x, translation.y);
                }
            }
        }

        /// <summary>
        /// Boundary polygons turn by the same angle about the center projected to XY; the axis is
        /// not applied to them.
        /// </summary>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);

            Vector2 center2d = new Vector2(center.x, center.y);

            //rotate bound polys
            using (System.Collections.Generic.IEnumerator<Poly2Ex> it = boundPolys.GetEnumerator())
            {
                while (it.MoveNext())
                {
                    it.Current.Rotate(center2d, angle);
                }
            }
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);

            //transform bound polys
            foreach (Poly2Ex it in boundPolys)
            {
                Poly2Ex poly2Ex = it;

                poly2Ex.Transform(matrix);

                //mirror?
                if (null != matrix)
                {
                    // A negative determinant of the 2D linear part (entries 0, 1, 4 and 5) is a
                    // mirror. Reverting keeps the point order consistent after mirroring; a
                    // rotation by 180 degrees is no mirror.
                    if (matrix[0] * matrix[5] - matrix[1] * matrix[4] < 0)
                        poly2Ex.Revert();
                }
            }
        }

        /// <summary>
        /// Draws only when view-specific or in a top view. In schematic mode (parent setting or
        /// tempFillSchematic), existing boundary polygons are drawn with the super fill when fill
        /// elements are on or tempFillSchematic is set; otherwise they appear as a gray outline.
        /// Without boundary polygons the rectangle gets the super fill. Outside schematic mode, or
        /// without a parent, the rectangle uses its own 2D fill. Exceptions are logged.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                if (this.IsViewSpecific || viewMan is ViewManTopView)
                {
                    LineProperties lp;
                    FillProperties fp;
                    PsiDetailElement detailElement = this.ParentObj as PsiDetailElement;

                    if (null != detailElement)
                    {
                        if (detailElement.PsiProps.DrawSchematicRepresentation || tempFillSchematic)
                        {
                            lp = this.Props2D.LineProps;
                            fp = this.SuperProps.FillProps;

                            if (this.BoundPolys.Count > 0)
                            {
                                if (detailElement.PsiProps.DrawFillElements ||
                                    tempFillSchematic)
                                    SuperElementPoly.InsertBoundPolys(this, viewMan, lp, fp,
                                        V2DObjectBehaviorFlags.Default);
                                else
                                {
                                    // The outline is at least 0.1 wide: a width of 0.05 becomes
                                    // 0.1, while 0.35 stays 0.35.
                                    LineProperties thinLP = new LineProperties(
                                        (float)Math.Max(0.1f, lp.Width),
                                        Color.Gray);

                                    PsiDetailElement.Insert2DRepBoundaryCurve(this, boundPolys,
                                        viewMan, thinLP);
                                }
                            }
                            else
                                Insert2DRep(viewMan, viewMan as ViewManSection, lp, fp);
                        }
                        else
                        {
                            lp = this.Props2D.LineProps;
                            fp = this.Props2D.FillProps;
                            Insert2DRep(viewMan, viewMan as ViewManSection, lp, fp);
                        }
                    }
                    else
                    {
                        lp = this.Props2D.LineProps;
                        fp = this.Props2D.FillProps;
                        Insert2DRep(viewMan, viewMan as ViewManSection, lp, fp);
                    }
                }
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// In a section view the closed p1..p4 polygon goes straight to InsertPoly3NoClip.
        /// Elsewhere it is wrapped in a V2DSuperElementPoly carrying the super and 2D properties
        /// and the drawing priority.
        /// </summary>
        private void Insert2DRep(ViewMan2D viewMan, ViewManSection viewManSection, LineProperties lp, FillProperties fp)
        {
            if (null != viewManSection)
            {
                Poly3 poly = new Poly3();
                poly.Points.Add(p1);
                poly.Points.Add(p2);
                poly.Points.Add(p3);
                poly.Points.Add(p4);
                poly.Closed = true;

                viewManSection.InsertPoly3NoClip(this, poly, lp, fp, V2DObjectBehaviorFlags.Default);
            }
            else
            {
                try
                {
                    Poly3 poly = new Poly3();
                    poly.Points.Add(p1);
                    poly.Points.Add(p2);
                    poly.Points.Add(p3);
                    poly.Points.Add(p4);
                    poly.Closed = true;

                    V2DSuperElementPoly v2dSuperPoly = new V2DSuperElementPoly(new Poly2Ex(new Poly2(poly)),
                         fp, lp, V2DObjectBehaviorFlags.Default, this.DrawingPriority);
                    v2dSuperPoly.SuperProps = this.SuperProps;
                    v2dSuperPoly.Fill2Dprops = this.Props2D;

                    // Any failure while building the V2D object is logged, and the element is
                    // then not drawn in this view.
                    viewMan.InsertV2DObject(this, v2dSuperPoly);
                }
                catch (Exception exc)
                {
                    Logging.Log(this, exc.StackTrace, LoggingType.Debug);
                }
            }
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        /// <summary>
        /// In a top view the outline is p1..p4 projected to XY in that order; other views use the
        /// base outline.
        /// </summary>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            if (viewMan is ViewManTopView)
            {
                Poly2 poly = new Poly2();
                poly.Points.Add(new Vector2(p1));
                poly.Points.Add(new Vector2(p2));
                poly.Points.Add(new Vector2(p3));
                poly.Points.Add(new Vector2(p4));
                poly.Closed = true;

                return poly;
            }
            else
                return base.GetPoly2D(viewMan);
        }

        /// <summary>
        /// Same projection without a view check; feeds GetBBox2D and ResizeData.
        /// </summary>
        public Poly2 GetPoly2D()
        {
            Poly2 poly = new Poly2();
            poly.Points.Add(new Vector2(p1));
            poly.Points.Add(new Vector2(p2));
            poly.Points.Add(new Vector2(p3));
            poly.Points.Add(new Vector2(p4));
            poly.Closed = true;

            return poly;
        }

        /// <summary>
        /// Unlike CloneUndo, assigns a fresh Guid and carries over parentObj.
        /// </summary>
        public override object Clone()
        {
            //use this for copy operation
            SuperElementRect cloneObject = new SuperElementRect(this);
            cloneObject.objectGuid = Guid.NewGuid();
            cloneObject.parentObj = this.parentObj;

            return cloneObject;
        }

        public override object CloneUndo()
        {
            //use this clone function for the undo/redo system
            return new SuperElementRect(this);
        }

        /// <summary>
        /// Configurable, Unconfigurable and Default map to localized names; other cases fall back
        /// to the base name.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Configurable:
                    return ResourceHelper.GetString("strConfigurableSuperelement");
                case TypeNameCase.Unconfigurable:
                    return ResourceHelper.GetString("strUnconfigurableSuperelement");
                case TypeNameCase.Default:
                    return ResourceHelper.GetString("strSuperElement");
            }
            return base.GetTypeName(nameCase);
        }

        //public utility function to remove certain settings from the 2d properties clones
        public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
        {
            // WithScaling is switched off in the element's own Filled2DProperties as well as in
            // those of the returned list, so the element itself changes too.
            System.Collections.IList retList = base.GetDataFromObject(deepCopyDataObjects);

            IBasePropertiesEnumerator it = this.Properties.GetEnumerator();
            {
                while (it.MoveNext())
                {
                    if (it.Current is Filled2DProperties)
                    {
                        Filled2DProperties propsOrig = it.Current as Filled2DProperties;
                        if (null != propsOrig)
                        {
                            propsOrig.WithScaling = false;
                        }
                    }
                }
            }

            foreach (object testObj in retList)
            {
                if (testObj is Filled2DProperties)
                {
                    Filled2DProperties cloneProps = testObj as Filled2DProperties;
                    if (null != cloneProps)
                    {
                        cloneProps.WithScaling = false;
                    }
                }
            }

            return retList;
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);
        }

        #region IResizableObject Members

        public bool CanDoModification(ResizeModifications modification)
        {
            return true;
        }

        /// <summary>
        /// Resizing works on the XY projection of the corners, on the plane with normal Z through
        /// the transformation origin.
        /// </summary>
        public IGeo3D ResizeData
        {
            get { return new Poly3(this.GetPoly2D()); }
        }

        public Brivelin.CyMath.Plane ResizePlane
        {
            get { return new Brivelin.CyMath.Plane(CyMath.Vector3.unitZ, this.transformation.Matrix.Origin); }
        }

        /// <summary>
        /// After the base resize, the new polygon is cleared of duplicate and unnecessary points.
        /// Only if exactly four points remain are they copied to p1..p4 in order. Example: five
        /// points with one duplicate shrink to four and are applied. A result left with three or
        /// five points leaves the corners as the base resize set them.
        /// </summary>
        public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
        {
            base.Resize(resizeData, createUndoEntry);

            try
            {
                Poly3 newPoly = resizeData.newGeo as Poly3;
                if (null == newPoly)
                    return;

                newPoly.RemoveDuplicates();
                newPoly.RemoveUnnecessaryPoints();

                if (4 == newPoly.Points.Count)
                {
                    this.p1.CopyValuesFrom(newPoly.Points[0]);
                    this.p2.CopyValuesFrom(newPoly.Points[1]);
                    this.p3.CopyValuesFrom(newPoly.Points[2]);
                    this.p4.CopyValuesFrom(newPoly.Points[3]);
                }
            }
            catch (Exception exc)
            {
                Logging.Log(null, exc.StackTrace, LoggingType.Debug);
            }
        }

        #endregion

        #region Attributes
        /// <summary>
        /// First SuperElementBaseProperties in the property list, normally the one the constructor
        /// put at index 0, or null if there is none.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strDlgSuperElement")]
        public SuperElementBaseProperties SuperProps
        {
            get
            {
                IBasePropertiesEnumerator it = base.objectProps.GetEnumerator();
                {
                    while (it.MoveNext())
                    {
                        if (it.Current is SuperElementBaseProperties)
                            return it.Current as SuperElementBaseProperties;
                    }
                }

                return null;
            }
        }
        #endregion

        #region ISuperElement Members

        /// <summary>
        /// On any exception an empty BBox2 is returned.
        /// </summary>
        public BBox2 GetBBox2D()
        {
            try
            {
                return this.GetPoly2D().GetBBox();
            }
            catch
            {
                return new BBox2();
            }
        }

        /// <summary>
        /// Returns false when SuperProps is null, because the resulting exception is caught.
        /// </summary>
        public virtual bool IsHole()
        {
            try
            {
                return this.SuperProps.IsHole;
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// Both ISuperElement flags are always true for this element.
        /// </summary>
        public bool IsPartOfPsiTherm
        {
            get { return true; }
        }

        public bool NewCalculationIsNecessary
        {
            get { return true; }
        }

        #endregion
    }
}
