/*
 * Represents a U-value cross-section arrow in a PsiTherm detail, defined by a start and an end
 * point. ConstructSolidGeometry turns these two points into a cached arrow polygon, and
 * Insert2DRep draws that polygon and its label text. The move, rotate, mirror, transform and
 * resize overrides change the two points and, apart from Move, rebuild the polygon. Calc runs a
 * ray from start to end through the detail's material and boundary objects. It fills the passed
 * properties with layers, surface resistances and an Fx choice, then lets those properties compute
 * the U-value.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Collections;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.UndoRedo;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.V2D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    [Serializable]
    public class UValueSectionElement : AECElement, ICloneable, ISerializable, IPsiThermElement, IResizableObject
    {
        /// <summary>
        /// Backing delegate for OnParentFormHiding; NotifyParentFormHidingRequested invokes it.
        /// </summary>
        EventHandler<Tools.UValueSectionEventArgs> parentFormHiding;

        public event EventHandler<Tools.UValueSectionEventArgs> OnParentFormHiding
        {
            add { parentFormHiding += value; }
            remove { parentFormHiding -= value; }
        }

        /// <summary>
        /// Held as a BaseObject, so the ParentObj getter can return null when the stored object is
        /// not a PsiDetailElement.
        /// </summary>
        BaseObject parentObj;

        public PsiDetailElement ParentObj
        {
            set { parentObj = value; }
            get { return parentObj is PsiDetailElement ? parentObj as PsiDetailElement : null; }
        }

        /// <summary>
        /// Reset to null by UpdateModified and by every ConstructSolidGeometry call, so any
        /// reference to a tool ends once the element changes.
        /// </summary>
        public Tool parentTool = null;
        public bool HideDialog = false;

        Vector3 startPoint, endPoint;                   // Local points
        /// <summary>
        /// Cached arrow outline in document coordinates. It stays null until ConstructSolidGeometry
        /// succeeds, and is set back to null when that call fails.
        /// </summary>
        Poly2 poly;
        /// <summary>
        /// Created on the first Insert2DRep call and reused afterwards; its text and angle are
        /// reassigned on each call.
        /// </summary>
        TextProperties txtProps;

        /// <summary>
        /// Color.Empty means normal drawing. Any other value switches Insert2DRep to preview output
        /// with colored text.
        /// </summary>
        Color tempColor = Color.Empty;
        public Color TempColor
        {
            set { tempColor = value; }
            get { return tempColor; }
        }

        public UValueSectionElement(Document doc, bool viewSpecific, Vector3 p1, Vector3 p2, UValueSectionProperties properties)
            : base(doc)
        {
            this.ObjectVersion = 1;
            // The points are cloned, so later edits through Move or Transform do not change the
            // caller's vectors.
            startPoint = p1.Clone() as Vector3;
            endPoint = p2.Clone() as Vector3;
            // The transformation origin is placed at the midpoint of the two points, although the
            // arrow polygon itself is built from startPoint and endPoint.
            this.transformation.Move(p1.MidPoint(p2));
            // The clone is stored, not the caller's object, so UValProps later finds this instance
            // in objectProps.
            UValueSectionProperties props = (UValueSectionProperties)properties.Clone();
            objectProps.Add(props);
            this.objectViewSpecific = viewSpecific;
            DrawingPriority = 20;
        }

        public UValueSectionElement(UValueSectionElement source)
            : base(source)
        {
            // Copies only the end points. The poly cache stays null, and Insert2DRep and
            // ResizeData rebuild it on demand.
            startPoint = (Vector3)source.startPoint.Clone();
            endPoint = (Vector3)source.endPoint.Clone();
        }

        // Deserialization constructor
        protected UValueSectionElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Keys must match the names written in GetObjectData.
            startPoint = (Vector3)info.GetValue("StartPoint", typeof(Vector3));
            endPoint = (Vector3)info.GetValue("EndPoint", typeof(Vector3));
        }

        public override bool IsMutableBy(Modifications modification)
        {
            // Checked first, so a modification that also carries a copy flag is still allowed when
            // it modifies or transforms the base object.
            if (FlagSet.AnyFlagsSet(modification, Modifications.ModifyBaseObject | Modifications.TransformBaseObject))
                return true;

            // Copy, cut and array copy are refused; any other modification is accepted.
            if (FlagSet.AnyFlagsSet(modification, Modifications.ArrayCopy |
                                                  Modifications.Copy |
                                                  Modifications.Cut))
                return false;

            return true;
        }

        // Base object modified in document
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            parentTool = null;
        }

        #region IResizable

        public bool CanDoModification(ResizeModifications modification)
        {
            return true;
        }

        public IGeo3D ResizeData
        {
            get
            {
                // Builds the polygon on first use so that a freshly cloned or deserialized element
                // has resize data.
                if (poly == null)
                    ConstructSolidGeometry();
                
                // We need a Z-value, but it will be ignored lazy
                return new Poly3(poly, 0);
            }
        }

        public Plane ResizePlane
        {
            get
            {
                // We assume the transformation plane as the resize plane (at least try it)
                return new Plane(Vector3.unitZ, transformation.Matrix.Origin);
            }
        }

        public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
        {
            // The base class handles its own resize work first; the code below then takes the new
            // end points from the edited polygon.
            base.Resize(resizeData, createUndoEntry);

            try
            {
                Poly3 p = resizeData.newGeo as Poly3;
                if (p == null)
                    return;

                // The new start and end are read from the Tag of the first two points. If either
                // is missing or is not a Vector3, the element keeps its old points.
                Vector3 p1 = p.Points[0].Tag as Vector3;
                Vector3 p2 = p.Points[1].Tag as Vector3;

                if (p1 == null || p2 == null)
                    return;

                // Values are copied into the existing vectors, so the instances returned by
                // StartPoint and EndPoint stay in place.
                startPoint.CopyValuesFrom(p1);
                endPoint.CopyValuesFrom(p2);
                ConstructSolidGeometry();
            }
            catch (Exception ex)
            {
                // A failed resize is only logged at debug level; the element keeps whatever state
                // it had reached.
                Logging.Log(null, ex.StackTrace, LoggingType.Debug);
            }
        }

        #endregion IResizable
        
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            // The undo entry is registered before the points change, so it captures the old
            // position.
            if (createUndoEntry)
                Document.DocUndoManager.AddElement(this);

            // Only the points move here; the cached poly is not rebuilt in this method.
            startPoint.Translate(translation);
            endPoint.Translate(translation);
        }

        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            if (createUndoEntry)
                Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.ModifyBaseObject,
                                                    this, L._s.s2762);
            // The element is taken out of the views before its geometry changes and reinserted
            // afterwards, so the views show the rebuilt arrow.
            Document.ViewManRemove(this, true);

            // Both points are rotated about the center in the XY plane by the given angle.
            startPoint.RotateZ(center, angle);
            endPoint.RotateZ(center, angle);
            ConstructSolidGeometry();

            Document.ViewManInsert(this, true);
        }

        public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
        {
            if (createUndoEntry)
                Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.ModifyBaseObject,
                                                    this, L._s.s2762);
            Matrix4 m = new Matrix4();
            // Builds a mirror matrix from the center and axis, then applies it to both points.
            m.InitMirrored(center, axis);

            Document.ViewManRemove(this, true);

            startPoint.Transform(m);
            endPoint.Transform(m);

            // After mirroring, the two points are swapped, so the former end becomes the start.
            // startPoint now holds the old endPoint instance, and endPoint holds a new copy of the
            // old start.
            Vector3 h = new Vector3(startPoint);
            startPoint = endPoint;
            endPoint = h;
            ConstructSolidGeometry();

            Document.ViewManInsert(this, true);
        }

        public override void Mirror(Plane plane, bool createUndoEntry)
        {
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            // Applies the matrix directly with no undo entry, then rebuilds the arrow.
            startPoint.Transform(matrix);
            endPoint.Transform(matrix);
            ConstructSolidGeometry();
        }

        // Copy the cross section element to 2D super element rep
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                // Only process this once
                if (viewMan.PrefersViewSpecific && !IsViewSpecific)
                    return;

                if (!viewMan.PrefersViewSpecific && IsViewSpecific)
                    return;

                if (poly == null)
                    ConstructSolidGeometry();

                // Construction can fail and leave poly null, so nothing is drawn in that case.
                if (poly == null)
                    return;

                UValueSectionProperties props = UValProps;

                // In preview mode the V2D element gets new LineProperties and FillProperties
                // objects built from the section properties, rather than the properties objects
                // themselves.
                if (tempColor != Color.Empty)
                {
                    LineProperties lp = new LineProperties(props.LineProps);
                    FillProperties fp = new FillProperties(props.FillProps);

                    V2DUValueSectionElement vp = new V2DUValueSectionElement(poly, fp, lp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.UValueSectionElement);
                    vp.UValueProps = UValProps;
                    vp.StartPoint = startPoint.Clone() as Vector3;
                    vp.EndPoint = endPoint.Clone() as Vector3;
                    viewMan.InsertV2DObject(this, vp);
                }
                else
                {
                    V2DUValueSectionElement vp = new V2DUValueSectionElement(poly, props.FillProps, props.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.UValueSectionElement);
                    vp.UValueProps = UValProps;
                    vp.StartPoint = startPoint.Clone() as Vector3;
                    vp.EndPoint = endPoint.Clone() as Vector3;
                    viewMan.InsertV2DObject(this, vp);
                }

                // Create the text at the end of the arrow head
                Vector2 v1 = (poly.Points[0] + poly.Points[6]) * 0.5;
                Vector2 v2 = poly.Points[3];         // The tip of the arrow head
                Vector2 ldir = v2 - v1;
                Vector3 textPos = new Vector3((v1 + v2) * 0.5);
                // Sorting the pair ascending gives a direction that keeps the text angle readable
                // whichever way the arrow points. ldir keeps the unsorted direction, toward the
                // tip.
                bool swapped = VectorOrder.SortAscending(ref v1, ref v2);
                Vector2 llDir = v2 - v1;

                if (txtProps == null)
                    txtProps = new TextProperties(typeof(UValueSectionElement), 0);

                txtProps.Text = props.Lettering2;
                txtProps.Angle = Math.Atan2(llDir.y, llDir.x);
                txtProps.TextData.HAlign = HAlignment.AlignCenter;
                txtProps.TextData.VAlign = VAlignment.AlignCenter;

                // Text size follows the arrow width W1 and the view scale. For example, W1 = 0.5
                // and scale 1 give frontSize 0.9 and minFrontSize 2.7.
                double frontSize = UValProps.W1 * 2 * 0.9 / viewMan.Scale;
                double minFrontSize = frontSize * 3;

                // After these calls, ldir and llDir are used only as directions for the text
                // shift.
                double elen = ldir.Normalize();
                double llen = llDir.Normalize();

                // How to shift the text
                Vector2 pv = new Vector2(-llDir.y, llDir.x) * (-0.1 * UValProps.W1);
                Vector2 pu = ldir * (-0.5 * UValProps.W1);
                textPos.x += pv.x;
                textPos.y += pv.y;
                textPos.x += pu.x;
                textPos.y += pu.y;

                // The text in color only exist in the 2D tools for previewing, 
                // so this can be handled differently
                if (tempColor == Color.Empty)
                    viewMan.InsertText(this, textPos, txtProps, frontSize, minFrontSize, Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Visible | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Text);
                else
                {
                    // The colored text uses a separate TextProperties built from txtProps, so the
                    // color is not stored in the reused txtProps.
                    TextProperties txtProps1 = new TextProperties(txtProps);
                    txtProps1.TextData.Color = tempColor;
                    viewMan.InsertText(this, textPos, txtProps1, frontSize, minFrontSize, Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Visible | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Text);
                }
            }
            catch (Exception ex)
            {
                // Any drawing failure is logged at debug level, and whatever was inserted before
                // the failure stays.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
        }

        public override void ConstructSolidGeometry()
        {
            parentTool = null;

            base.ConstructSolidGeometry();

            try
            {
                // The matrix maps the arrow, built at the origin for the given length, onto the
                // line from startPoint to endPoint. For example, points (0,0,0) and (2,0,0) give a
                // 2-unit arrow along X.
                Matrix4 m = new Matrix4(Matrix34.FromTwoPoints(startPoint, endPoint));
                double dist = startPoint.GetDistanceTo(endPoint);

                UValueSectionProperties props = UValProps;
                poly = props.GetArrowPolyLocationZero(dist);
                poly.Transform(m);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                // Clears the cache so later callers see the failure as a null poly.
                poly = null;
            }
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        #region Virtuals..........................

        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // Returns the cached outline only when the first view in the manager is a ViewMap2D;
            // otherwise, and when no poly has been built, the result is null.
            if (viewMan == null)
                return null;

            if (viewMan.Count == 0)
                return null;

            if (!(viewMan[0] is ViewMap2D))
                return null;

            return poly;
        }

        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
        }

        // Called when the document is modified and a construction is changed.
        protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
        {
            base.OnDocumentBaseObjectModified(sender, eventArgs);
        }

        #endregion Virtuals......................

        public override object Clone()
        {
            // A clone gets a new Guid so it is a separate document object, while CloneUndo keeps
            // the Guid for undo snapshots of the same element.
            UValueSectionElement ret = new UValueSectionElement(this);
            ret.objectGuid = Guid.NewGuid();
            return ret;
        }

        public override object CloneUndo()
        {
            return new UValueSectionElement(this);
        }

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            if (args.PageDialog == null)
                return null;

            args.PageDialog.Text = L._s.s2762;

            IList pages = AddDialogPages(args);
            // The page dialog is set to both transfer and update data events.
            args.PageDialog.DataEventHandling = PageEventHandlingType.Transfer |
                                                PageEventHandlingType.Update;
            return pages;
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The version is written as 1 on every save, matching the constructor.
            this.ObjectVersion = 1;
            base.GetObjectData(info, context);
            info.AddValue("StartPoint", startPoint);
            info.AddValue("EndPoint", endPoint);
        }

        #region IElement

        // This is only a flag for our Tools to determine whether a PsiTherm object should be
        // duplicated when snapped.
        public bool IsPartOfPsiTherm
        {
            // Always true for this element.
            get { return true; }
        }

        public bool NewCalculationIsNecessary
        {
            // Always false for this element.
            get { return false; }
        }

        #endregion IElement

        public UValueSectionProperties UValProps
        {
            // Returns the first UValueSectionProperties found in objectProps, or null when there
            // is none.
            get
            {
                // We can safely assume that there's only one section properties object within the
                // elements object props
                foreach (BaseProperties props in objectProps)
                {
                    if (props is UValueSectionProperties)
                        return props as UValueSectionProperties;
                }
                return null;
            }
        }

        /// <summary>
        /// The setter stores the given vector without cloning it and does not rebuild the poly.
        /// </summary>
        public Vector3 StartPoint
        {
            set { startPoint = value; }
            get { return startPoint; }
        }

        public Vector3 EndPoint
        {
            set { endPoint = value; }
            get { return endPoint; }
        }
        
        // Calculate the U Value of the selected cross section
        public bool Calc(UValueSectionProperties desProps)
        {
            // Returns false when there is no Foil; otherwise it runs the list overload on the
            // Foil's base objects.
            if (Foil == null)
                return false;

            return Calc(this.Foil.BaseObjectList, desProps);
        }

        // Calculate the U Value of the selected cross section with a specified object list
        // foilObjects and BoundaryElements need to be contained in the list in order to
        // calculate a U Value.
        public bool Calc(BaseObjectCollList foilObjects, UValueSectionProperties desProps)
        {
            try
            {
                BaseObjectCollList materialObjectList = new BaseObjectCollList();
                BaseObjectCollList boundaryObjectList = new BaseObjectCollList();
                // Splits the given objects into material objects and boundary objects; each list
                // is processed separately below.
                PsiDetailElement.SplitObjects(foilObjects, materialObjectList, boundaryObjectList);

                RayXYZ intersectRay = new RayXYZ(true, startPoint, endPoint);

                // Extends the axis by 0.01 past both ends. For example, start (0,0,0) and end
                // (1,0,0) become (-0.01,0,0) and (1.01,0,0). The same extended ray is used for
                // both the material and the boundary intersections.
                Vector3 extend = intersectRay.Dir.Normalized() * 0.01;
                intersectRay = new RayXYZ(true, startPoint - extend, endPoint + extend);

                RayXYZArray intersectRays = new RayXYZArray();
                intersectRays.Add(intersectRay);

                // We only want to calculate the U-value
                if (!desProps.IsFreeUValue)
                {
                    // 1. Create intersection section with materials
                    RayXYZArray matIntersect = new RayXYZArray();
                    foreach (BaseObject bo in materialObjectList)
                    {
                        Poly3ExList localIntersectPolys = new Poly3ExList();

                        SuperElementBaseProperties superProps = null;
                        // Only SuperElementPoly, SuperElementRect and SuperCrossSecElement
                        // contribute polygons; other objects leave superProps null and are
                        // skipped.
                        SuperElementPoly sp = bo as SuperElementPoly;
                        if (sp != null)
                        {
                            foreach (Poly2Ex poly in sp.BoundPolys)
                                localIntersectPolys.Add(new Poly3Ex(poly, 0));

                            superProps = sp.SuperProps;
                        }

                        SuperElementRect sr = bo as SuperElementRect;
                        if (sr != null)
                        {
                            foreach (Poly2Ex poly in sr.BoundPolys)
                                localIntersectPolys.Add(new Poly3Ex(poly, 0));

                            superProps = sr.SuperProps;
                        }

                        SuperCrossSecElement cs = bo as SuperCrossSecElement;
                        if (cs != null)
                        {
                            foreach (Poly2Ex poly in cs.BoundPolys)
                                localIntersectPolys.Add(new Poly3Ex(poly, 0));

                            superProps = cs.SuperProps;
                        }

                        if (superProps == null)
                            continue;

                        foreach (Poly3Ex intersectPoly in localIntersectPolys)
                        {
                            // Contour 0 is taken as the outer boundary and every further contour
                            // as a hole when the axis is clipped.
                            Poly3 boundaryPoly = intersectPoly.Contours[0];

                            Poly3List holes = new Poly3List();
                            for (int j = 1; j < intersectPoly.Contours.Count; ++j)
                                holes.Add(intersectPoly.Contours[j]);

                            RayXYZArray localMatIntersect = AxisClipping.ClippAxisList(intersectRays, boundaryPoly, holes, true);
                            if (localMatIntersect == null || localMatIntersect.Count <= 0)
                                continue;
                            foreach (RayXYZ ray in localMatIntersect.Rays)
                            {
                                // Each clipped segment is tagged with the properties of the object
                                // it crosses, so the layer loop can find its material.
                                ray.Tag = superProps;
                                matIntersect.Add(ray);
                            }
                        }
                    }

                    // Returns false without looking at boundaries when the axis crosses no
                    // material at all.
                    if (matIntersect.Count <= 0)
                        return false;

                    // 2. Sort intersections with ascending distance along the axis
                    double[] distances = new double[matIntersect.Count];
                    // Each segment's position is the ray parameter of its origin, projected onto
                    // the full axis.
                    for (int i = 0; i < distances.Length; ++i)
                        distances[i] = RayXYZ.GetLambdaPlumb(intersectRay, matIntersect.Item(i).Org);

                    int size = matIntersect.Count;

                    // Shell sort with gaps halving from size/2 down to 1, swapping rays and
                    // distances together so they stay paired. For example, 5 segments are passed
                    // with gaps 2 and 1.
                    for (int m = size / 2; m > 0; m /= 2)
                    {
                        for (int i = m; i < size; ++i)
                        {
                            for (int j = i - m; j >= 0 && distances[j] > distances[j + m]; j -= m)
                            {
                                int u = j + m;

                                RayXYZ lRay = matIntersect.Rays[j] as RayXYZ;
                                matIntersect.Rays[j] = matIntersect.Rays[u];
                                matIntersect.Rays[u] = lRay;

                                double dist = distances[j];
                                distances[j] = distances[u];
                                distances[u] = dist;
                            }
                        }
                    }

                    // 3. Build layer list from sorted materials
                    desProps.LayerList.Clear();
                    foreach (RayXYZ ray in matIntersect.Rays)
                    {
                        SuperElementBaseProperties props = ray.Tag as SuperElementBaseProperties;
                        try
                        {
                            desProps.LayerList.Add(new UValueSectionLayer(props.Materials[0] as AECMaterial, ray.Dir.Length));
                        }
                        catch (Exception ex)
                        {
                            // A segment whose properties or material cannot be read is logged and
                            // left out, and the remaining layers are still added.
                            Logging.Log(this, ex.StackTrace, LoggingType.Error);
                        }
                    }
                }

                // Now determine the boundaries
                BoundaryElement extBoundary = null;
                BoundaryElement intBoundary = null;

                // The list should be presorted by distance
                Vector3List boundIntersect = new Vector3List();
                foreach (BaseObject bo in boundaryObjectList)
                {
                    BoundaryElement bedit = bo as BoundaryElement;
                    // Tests each edge of the boundary polyline against the axis with a tolerance
                    // of 0.0001. When several boundaries of the same kind are hit, the last one
                    // found wins.
                    for (int j = 1; j < bedit.Polygon.Points.Count; ++j)
                    {
                        RayXYZ intersectLine = new RayXYZ(true, bedit.Polygon.Points[j - 1],
                                                                bedit.Polygon.Points[j]);

                        Vector3 local = RayXYZ.InterSectionTwoLines(intersectRay, intersectLine, 0.0001);
                        if (local != null)
                        {
                            local.Tag = bedit;
                            int id = boundIntersect.Add(local);

                            switch (bedit.BoundProps.BoundType)
                            {
                                case BoundaryType.inside:
                                case BoundaryType.insideFree:
                                    intBoundary = bedit;
                                    break;

                                case BoundaryType.outside:
                                case BoundaryType.free:
                                case BoundaryType.earth:
                                case BoundaryType.outsideFree:
                                    extBoundary = bedit;
                                    break;
                            }
                        }
                    }
                }

                // We did not find a boundary condition int or external
                if (intBoundary == null || extBoundary == null)
                {
                    // Fallback when one side is missing: both choices are reset, the hit nearest
                    // the start becomes internal and the farthest becomes external. With a single
                    // hit, p1 equals p2 and no external boundary is set.
                    if (boundIntersect.Count > 0)
                    {
                        extBoundary = null;
                        intBoundary = null;

                        double dist1 = double.MaxValue;
                        double dist2 = double.MinValue;
                        Vector3 p1 = null;
                        Vector3 p2 = null;
                        foreach (Vector3 p in boundIntersect)
                        {
                            double dist = RayXYZ.GetLambdaPlumb(intersectRay, p);
                            if (dist < dist1)
                            {
                                p1 = p;
                                dist1 = dist;
                            }

                            if (dist > dist2)
                            {
                                p2 = p;
                                dist2 = dist;
                            }
                        }
                        intBoundary = (BoundaryElement)p1.Tag;

                        if (p1 != p2)
                            extBoundary = (BoundaryElement)p2.Tag;
                    }
                }

                // Each found boundary supplies its psiRs value as the internal or external surface
                // resistance.
                if (intBoundary != null)
                    desProps.Rsi = intBoundary.BoundProps.Data.psiRs;

                if (extBoundary != null)
                    desProps.Rse = extBoundary.BoundProps.Data.psiRs;

                // Since we're calculating the U-Value this should be clear. This is why we
                // determined internal and external boundary.
                if (extBoundary != null)
                {
                    // Check if we should take the climate station's factor
                    BoundaryFxEntry fxEntry1 = PsiTherm.Boundary4108Table.Fxlist.Find(delegate(BoundaryFxEntry entry)
                    {
                        return entry.Id == -1;
                    });

                    BoundaryFxEntry fxEntry2 = PsiTherm.Boundary4108Table.Fxlist.Find(delegate(BoundaryFxEntry entry)
                    {
                        return entry.Id == 0;
                    });

                    if (fxEntry1 != null && fxEntry2 != null)
                    {
                        // A factor below 0.9999 on a boundary marked TakeFx is copied into the
                        // properties with the combo index of entry -1. Otherwise the combo index
                        // of entry 0 is used.
                        if (extBoundary.BoundProps.TakeFx && (extBoundary.BoundProps.FactorFx < 0.9999))
                        {
                            desProps.FxValue = extBoundary.BoundProps.FactorFx;
                            desProps.FxTypeIndex = fxEntry1.ComboIndex;
                        }
                        else
                            desProps.FxTypeIndex = fxEntry2.ComboIndex;
                    }
                }
                else
                    desProps.FxTypeIndex = 0;

                // The final result is whatever CalcUValue reports.
                if (!desProps.IsFreeUValue)
                    return desProps.CalcUValue();
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                // Any failure during the calculation is logged at debug level and reported as
                // false; fields already written to desProps stay written.
                return false;
            }
        }

        public void NotifyParentFormHidingRequested(Tools.UValueSectionEventArgs uValueArgs)
        {
            // Raises the event with this element as sender; it does nothing when there are no
            // subscribers.
            if (parentFormHiding != null)
                parentFormHiding(this, uValueArgs);
        }
    }
}
