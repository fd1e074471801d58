/*
 * Draws a material legend: a box centred on the element's transformation origin, with a header row
 * and one row per material of the PSI detail on the same foil. Each row holds a colour swatch, the
 * material name and a lambda value. Insert2DRep calls GetCoords2D, which calls GetColumnWidths to
 * insert both column headers and to return the x positions that each row's texts then reuse. The
 * box size comes from BoxWidth and from the Height of the first MaterialLegendProperties in
 * Properties. GetBoxPoly3 turns that size into four corners, used for the outline and the toggle
 * offsets. The static Find methods locate the first legend element in an object list or on a foil.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend
{
    using System;
    using System.Drawing;
    using System.Collections;					// Required for class constructor with SerializationInfo parameter
    using System.Collections.Generic;
    using System.Text;
    using System.Xml;							// Required for class constructor with SerializationInfo parameter
    using System.Runtime.Serialization;			// Required for class constructor with SerializationInfo parameter
    using System.Windows.Forms;					// Required for class constructor with SerializationInfo parameter

    using CyCore;
    using CyCore.Collections;
    using CyCore.Text;
    using CyMath;
    using CyMath.Collections;
    using CyMath.Geo3D;
    using CyMath.Geo2D;
    using CyGUI.Base;
    using CyCore.V2D;
    using CyGUI.Drawing;
    using CyGUI.Controls;
    using CyAEC.Elements;
    using Brivelin.PrilaZo;

    using Brivelin.AECPlus.Elements;
    using Brivelin.AECPlus.Tools;

    using Brivelin.PlugIns.PsiTherm.Printout;
    using Brivelin.PlugIns.PsiTherm.Utils;
    using ResourceHelper = Brivelin.PlugIns.PsiTherm.ResourceHelper;

    [Serializable]
    public class MaterialLegendElement : AECElement, IToggleOffsetProvider, ICloneable, ISerializable, IPsiThermElement
    {
        #region Variables

        /// <summary>
        /// Parent PSI detail element; GetObjectData does not write it, so OnReconstructReferences
        /// looks it up again from the foil.
        /// </summary>
        BaseObject parentObj;

        #endregion //Variables

        #region Constructors, Destructor
        /// <summary>
        /// Adds a clone of the given properties rather than the instance itself;
        /// MaterialLegendProps later returns the first entry of that type.
        /// </summary>
        public MaterialLegendElement(Document doc, MaterialLegendProperties properties)
            : base(doc)
        {
            this.DrawingPriority = 16;

            int iIndex = this.Properties.Add(properties.Clone() as MaterialLegendProperties);
        }
        /// <summary>Copy constructor</summary>
        public MaterialLegendElement(MaterialLegendElement source)
            : base(source)
        { }

        /// <summary>Constructor to reconstruct an object from its XML-Serialized representation</summary>
        protected MaterialLegendElement(SerializationInfo info, StreamingContext context)
            : base(info, context) { }
        #endregion

        #region Properties

        /// <summary>
        /// The backing field is a BaseObject and the getter casts with as, so a value of another
        /// type reads back as null.
        /// </summary>
        public PsiDetailElement ParentObj
        {
            get { return this.parentObj as PsiDetailElement; }
            set { this.parentObj = value; }
        }

        /// <summary>
        /// Legend centre, taken from the transformation matrix origin; all box and row geometry is
        /// laid out around this point.
        /// </summary>
        public CyMath.Vector3 Position
        {
            get { return transformation.Matrix.Origin; }
        }

        private Vector3 Pos
        {
            get { return transformation.Matrix.Origin; }
        }
        #endregion //Properties

        #region Methods

        #region ICloneable
        /// <summary>Clones the object</summary>
        public override object Clone()
        {
            // Unlike CloneUndo, a clone gets a fresh Guid, so it is a distinct object from its
            // source.
            MaterialLegendElement baseRail = new MaterialLegendElement(this);
            baseRail.objectGuid = Guid.NewGuid();
            return baseRail;
        }
        #endregion
        #region BaseObject

        /// <summary>
        /// Overrides the base class' AddToggleOffsets method to add one toggle offset
        /// to each vertex of the text object's bounding box.
        /// </summary>
        public override bool AddToggleOffsets(CyMath.Collections.Vector3List toggleOffsets, Modifications modification)
        {
            // Corners come in the order top-left, bottom-left, bottom-right, top-right (see
            // GetBoxPoly3). Without properties the polygon is empty and no offsets are added, but
            // true is still returned.
            Poly3 poly3 = GetBoxPoly3();
            if (poly3 != null)
            {
                if (poly3.Points.Count == 4)
                {
                    Vector3 p1 = poly3.Points[0];
                    Vector3 p2 = poly3.Points[1];
                    Vector3 p3 = poly3.Points[2];
                    Vector3 p4 = poly3.Points[3];
                    // p1 and p3 are diagonal corners, so their midpoint is the box centre.
                    // Example: centre (0,0) and a box of 160 by 50 give p1 (-80,25), p3 (80,-25)
                    // and pM (0,0), so the first offset pM - p1 is (80,-25).
                    Vector3 pM = 0.5 * (p1 + p3);
                    int i1 = toggleOffsets.Add(pM - p1);	// top left
                    int i2 = toggleOffsets.Add(pM - p2);	// top right
                    int i3 = toggleOffsets.Add(pM - p3);	// bottom right
                    int i4 = toggleOffsets.Add(pM - p4);	// bottom left
                }
            }
            return true;
        }

        /// <summary>
        /// Builds the box as four corners at z = 0, centred on Pos, reaching half of BoxWidth to
        /// each side and half of Height up and down. With TextSize 10, material column 100, lambda
        /// column 40 and Height 50, the corners are Pos ± (80, 25). Returns an empty polygon when
        /// no MaterialLegendProperties exists.
        /// </summary>
        public Poly3 GetBoxPoly3()
        {
            Poly3 bbBox = new Poly3();
            MaterialLegendProperties matParams = this.MaterialLegendProps;
            if (matParams != null)
            {
                double dWidth = this.BoxWidth * 0.5;
                double dH = matParams.Height * 0.5;

                Vector3 p1 = new Vector3(this.Pos.x - dWidth, this.Pos.y + dH, 0);
                Vector3 p2 = new Vector3(this.Pos.x - dWidth, this.Pos.y - dH, 0);
                Vector3 p3 = new Vector3(this.Pos.x + dWidth, this.Pos.y - dH, 0);
                Vector3 p4 = new Vector3(this.Pos.x + dWidth, this.Pos.y + dH, 0);
                int i1 = bbBox.Points.Add(p1);
                int i2 = bbBox.Points.Add(p2);
                int i3 = bbBox.Points.Add(p3);
                int i4 = bbBox.Points.Add(p4);
            }
            return bbBox;
        }
        /// <summary>
        /// Overrides the base class' TransformToggleOffset method.
        /// </summary>
        /// <param name="toggleOffset"></param>
        public override void TransformToggleOffset(CyMath.Vector3 toggleOffset)
        {
            base.TransformToggleOffset(toggleOffset);
        }

        /// <summary>
        /// Updates the object modification according to the given modification event arguments
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }
        /// <summary>
        /// Verschiebt ein Objekt.
        /// </summary>
        /// <param name="translation">Vektor der Translation</param>
        /// <param name="createUndoEntry">Undo-Eintrag anlegen</param>
        public override void Move(CyMath.Vector3 translation, bool createUndoEntry)
        {
            // After the base move, the origin is shifted by the translation's x and y only.
            base.Move(translation, createUndoEntry);
            Pos.x += translation.x;
            Pos.y += translation.y;
        }
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
        }

        /// <summary>
        /// Tests if the object can be mutated by the given modification.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            // All XOR ObjectManipulation leaves every flag of All except ObjectManipulation. If
            // the request carries any of those flags the element refuses, so only object
            // manipulation may change it.
            if (FlagSet.AnyFlagsSet(modification, Modifications.All ^ Modifications.ObjectManipulation))
                return false;
            return true;
        }

        /// <summary>
        /// No new Guid is assigned here, unlike in Clone, so the undo copy keeps whatever identity
        /// the copy constructor gives it.
        /// </summary>
        public override object CloneUndo()
        {
            MaterialLegendElement rail = new MaterialLegendElement(this);
            return rail;
        }

        /// <summary>
        /// Inserts the legend's 2D objects into viewMan and returns nothing. pStart is the box's
        /// left edge just below the header band, i.e. the top minus ColumnHeaderSize. When no PSI
        /// detail or no material exists, only the headers are drawn; when the detail's
        /// DrawMateriallegend is false, nothing is drawn at all. A missing MaterialLegendProperties
        /// throws here, and Insert2DRep logs the exception.
        /// </summary>
        private void GetCoords2D(ViewMan2D viewMan)
        {
            MaterialLegendProperties matParams = this.MaterialLegendProps;
            double dBoxWidth = BoxWidth * 0.5;
            Vector2 pStart = new Vector2(this.Pos.x - dBoxWidth, this.Pos.y + matParams.Height * 0.5 - (double)(matParams.ColumnHeaderSize));

            PsiDetailElement materialLegendPG = PsiDetailElement.Find(this.Foil as BFoil);
            if (materialLegendPG == null)
            {
                double[] dWidthAr = GetColumnWidths(viewMan, matParams, pStart);
                return;
            }

            if (materialLegendPG.PsiProps.DrawMateriallegend == true)
            {
                double matWidth = matParams.MaterialColumnWidth;
                List<MaterialItem> MaterialItems = ToolMaterialLegend.FindMaterials(materialLegendPG);
                if (MaterialItems == null || MaterialItems.Count < 1)
                {
                    double[] dWidthAr = GetColumnWidths(viewMan, matParams, pStart);
                    return;
                }
                // Rows appear in case-insensitive name order.
                MaterialItems.Sort(PsiThermUtils.CompareMaterialItemByNameIgnoreCase);

                Vector3 column1HeaderPos = new Vector3(pStart.x + matParams.TextSize + matParams.TextSize, pStart.y + ((double)matParams.ColumnHeaderSize * 0.5), 0);
                double[] dWidthValues = GetColumnWidths(viewMan, matParams, pStart);

                // add all materials to the list
                V2DObjectList newV2DList = new V2DObjectList();

                // Rows run downward from pStart.y with a pitch of TextSize * 1.2; for TextSize 10
                // the rows start at y0, y0 - 12 and y0 - 24.
                double curTextY = pStart.y;
                double txtVertOffset = (double)matParams.TextSize * .2;
                for (int colIndex = 1; colIndex <= MaterialItems.Count; colIndex++)
                {
                    // curTextTop lies half a TextSize below the row top, and both texts of the row
                    // are placed at this y.
                    double curTextTop = curTextY - (matParams.TextSize * 0.5);
                    double curTextBottom = curTextY - matParams.TextSize;
                    // The swatch is a closed square, TextSize by TextSize, at the box's left edge,
                    // spanning from curTextY down to curTextBottom.
                    Vector2 pLiTopLeft = new Vector2(pStart.x, curTextY);
                    Vector2 pLiTopRight = new Vector2(pStart.x + matParams.TextSize, curTextY);
                    Vector2 pLiBottomRight = new Vector2(pStart.x + matParams.TextSize, curTextBottom);
                    Vector2 pLiBottomLeft = new Vector2(pStart.x, curTextBottom);
                    Poly2 colorQuad = new Poly2();
                    int i1 = colorQuad.Points.Add(pLiTopLeft);
                    int i2 = colorQuad.Points.Add(pLiTopRight);
                    int i3 = colorQuad.Points.Add(pLiBottomRight);
                    int i4 = colorQuad.Points.Add(pLiBottomLeft);
                    colorQuad.Closed = true;

                    // create number text
                    string materialName = PsiThermUtils.CutNameAfterHyphon(MaterialItems[colIndex - 1].Name, 80);
                    TextProperties txtName = PsiThermUtils.CreateTextProperty<MaterialLegendElement>(matParams.TextSize, materialName, HAlignment.Left);
                    // The name text is left-aligned at dWidth[0], two TextSizes right of the box
                    // edge, which leaves room for the swatch.
                    PsiThermUtils.InsertTextObj(this, viewMan, txtName, new Vector3(dWidthValues[0], curTextTop, 0), matParams.TextSize, matParams.MaterialColumnWidth);
                    // create u text
                    TextProperties txtLambda = PsiThermUtils.CreateTextProperty<MaterialLegendElement>(matParams.TextSize, string.Format(A.TF.L(29693), MaterialItems[colIndex - 1].Lambda), HAlignment.Right);
                    // The lambda text is right-aligned at the lambda column centre plus half the
                    // column width, which is the box's right edge. With pStart.x -80, TextSize 10,
                    // material column 100 and lambda column 40, this is 60 + 20 = 80 = Pos.x + 80.
                    PsiThermUtils.InsertTextObj(this, viewMan, txtLambda, new Vector3(dWidthValues[1] + matParams.LambdaColWidth * 0.5, curTextTop, 0), matParams.TextSize, matParams.LambdaColWidth);

                    // create color quad
                    SolidBrush col = MaterialItems[colIndex - 1].GetBrush() as SolidBrush;
                    // A null brush, or one that is not a SolidBrush, leaves the swatch black.
                    Color fillColor = System.Drawing.Color.Black;
                    if (col != null)
                    {
                        fillColor = col.Color;
                    }
                    LineProperties colBorder = new LineProperties();
                    colBorder.LineColor = System.Drawing.Color.Empty;
                    colBorder.LineStyle = LineStyle.Solid;
                    colBorder.FillProperties = new FillProperties();
                    colBorder.FillProperties.FillColor = fillColor;
                    colBorder.FillProperties.FillStyle = FillStyle.Quadtree;
                    // Only the swatch polygons are collected in newV2DList and inserted together
                    // after the loop; the texts are inserted one by one through InsertTextObj.
                    V2DPolygon clrQuad = new V2DPolygon(colorQuad, colBorder.FillProperties, colBorder, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.CanSnap | V2DObjectBehaviorFlags.HasNonZeroArea);
                    int j2 = newV2DList.Add(clrQuad);

                    curTextY = curTextY - (matParams.TextSize + txtVertOffset);
                }

                viewMan.InsertV2DObjectList(this, newV2DList);
            }
        }
        /// <summary>
        /// Inserts both column header texts at y = pStart.y + ColumnHeaderSize / 2, the middle of
        /// the header band. It returns the x positions the rows reuse: [0] is the left edge of the
        /// name column, pStart.x + 2 * TextSize, and [1] is the lambda column centre, [0] +
        /// MaterialColumnWidth + LambdaColWidth / 2. Example: pStart.x -80, TextSize 10 and widths
        /// 100 and 40 give [-60, 60].
        /// </summary>
        private double[] GetColumnWidths(ViewMan2D viewMan, MaterialLegendProperties matParams, Vector2 pStart)
        {
            double[] dWidth = new double[2];
            double lambdaWidth = matParams.LambdaColWidth;

            Vector2 column1HeaderPos = new Vector2(pStart.x + matParams.TextSize + matParams.TextSize, pStart.y + ((double)matParams.ColumnHeaderSize * 0.5));
            double value1X = column1HeaderPos.x;
            double curY = column1HeaderPos.y;
            dWidth[0] = value1X;
            TextProperties matStr = PsiThermUtils.CreateTextProperty<MaterialLegendElement>(matParams.ColumnHeaderSize, ResourceHelper.GetString(A.TF.L(19444)), HAlignment.Left);
            PsiThermUtils.InsertTextObj(this, viewMan, matStr, new Vector3(value1X, curY, 0), matParams.ColumnHeaderSize, matParams.MaterialColumnWidth);

            value1X = value1X + matParams.MaterialColumnWidth + (lambdaWidth * 0.5);
            dWidth[1] = value1X;
            TextProperties matStr1 = PsiThermUtils.CreateTextProperty<MaterialLegendElement>(matParams.ColumnHeaderSize, ResourceHelper.GetString(A.TF.L(19467)), HAlignment.Center);
            PsiThermUtils.InsertTextObj(this, viewMan, matStr1, new Vector3(value1X, curY, 0), matParams.ColumnHeaderSize, lambdaWidth);

            return dWidth;
        }
        /// <summary>
        /// Swatch width plus an equal gap (2 * TextSize), plus both column widths. GetBoxPoly3
        /// checks for missing properties before reading this property; GetCoords2D does not, and
        /// there a missing entry throws.
        /// </summary>
        private double BoxWidth
        {
            get
            {
                MaterialLegendProperties matParams = this.MaterialLegendProps;
                return matParams.TextSize + matParams.TextSize + matParams.MaterialColumnWidth + matParams.LambdaColWidth;
            }
        }
        #endregion
        #region GraPhysics
        /// ---------------------------------------------------------------------------------------
        /// <summary>
        /// inserts V2D (2D) report (on first call)
        /// </summary>
        /// <param name="viewMan">Current ViewMan</param>
        /// ---------------------------------------------------------------------------------------
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                // The base representation is inserted first. The legend itself is added only when
                // the view's preference for view-specific objects matches this element. Exceptions
                // are logged with their stack trace and are not rethrown.
                base.Insert2DRep(viewMan);
                if (viewMan.PrefersViewSpecific != this.IsViewSpecific)
                    return;

                GetCoords2D(viewMan);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// ---------------------------------------------------------------------------------------
        /// <summary>
        /// inserts V3D (3D) report (on first call)
        /// </summary>
        /// <param name="viewMan">Current ViewMan</param>
        /// ---------------------------------------------------------------------------------------
        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }
        #endregion
        #region Construction
        /// <summary>
        /// Returns the 2D outline (if possible)
        /// </summary>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            try
            {
                // Section views get an empty outline and all other views get the closed box from
                // GetBoxPoly3; an error also yields an empty outline.
                if (viewMan is ViewManSection == false)
                    return new Poly2(GetBoxPoly3()) { Closed = true };

                return new Poly2();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return new Poly2();
            }
        }
        /// <summary>
        /// Returns a list of tabbed pages
        /// </summary>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            if (args.PageDialog == null)
                return null;

            // Sets the dialog title from a resource string before the pages are added; a missing
            // PageDialog returns null without adding any pages.
            args.PageDialog.Text = ResourceHelper.GetString(A.TF.L(4042));

            // add pages for individual properties
            IList addedPages = this.AddDialogPages(args);

            // enable all page dialog events
            args.PageDialog.DataEventHandling = PageEventHandlingType.OnBoth;

            return addedPages;
        }
        /// <summary>
        /// Housekeeping when objects is created from serialized form
        /// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            // Re-links the parent after deserialization by searching the foil for its PSI detail;
            // if none is found, ParentObj becomes null.
            this.ParentObj = PsiDetailElement.Find(this.Foil as BFoil);
        }
        #endregion

        #region ISerializable

        /// <summary>Add relevant data of this class to the serialization set </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Version 1 is assigned before the base class writes its data; this class adds no
            // fields of its own to info.
            this.ObjectVersion = 1;
            base.GetObjectData(info, context);
        }

        #endregion ISerializable
        #region IPsiThermElement Member
        public bool IsPartOfPsiTherm
        {
            get { return true; }
        }
        public bool NewCalculationIsNecessary
        {
            get
            {
                // Always false, so this element never asks for a new calculation.
                return false;
            }
        }

        #endregion IPsiThermElement Member
        #endregion //Methods

        #region Static
        /// <summary>
        /// Returns the first MaterialLegendElement in enumeration order, or null for a null list or
        /// when none is present.
        /// </summary>
        public static MaterialLegendElement Find(BaseObjectCollList list)
        {
            if (list == null)
                return null;

            foreach (BaseObject elem in list)
            {
                if (elem is MaterialLegendElement)
                    return (elem as MaterialLegendElement);
            }

            return null;
        }
        public static MaterialLegendElement Find(BFoil foil)
        {
            // A null foil makes the property access throw; the exception is logged and null is
            // returned.
            try
            { return Find(foil.BaseObjectList); }
            catch (Exception ex)
            {
                Logging.Log(null, A.TF.L(71762), ex.StackTrace, LoggingType.Error);
                return null;
            }
        }
        /// <summary>
        /// First MaterialLegendProperties in Properties, or null if none; the geometry and drawing
        /// code reads all its sizes from it.
        /// </summary>
        public MaterialLegendProperties MaterialLegendProps
        {
            get
            {
                foreach (object properties in this.Properties)
                {
                    if (properties is MaterialLegendProperties)
                    {
                        return properties as MaterialLegendProperties;
                    }
                }
                return null;
            }
        }

        #endregion
    }
}
