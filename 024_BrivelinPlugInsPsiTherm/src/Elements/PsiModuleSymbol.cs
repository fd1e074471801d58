using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.V2D;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    ///////////////////////////////////////////
    /// PsiModuleSymbol
    /// ////////////////////////////////////////
    [Serializable]
    public class PsiModuleSymbol : BSymbol, ISerializable, ICloneable, IPsiThermElement
    {
        /// <summary>
        /// Outline of the module, gathered from the V2DModuleElement polygons of the symbol's 2D
        /// objects. It is drawn in black on top of the symbol graphic and is used for the drag and
        /// drop points.
        /// </summary>
        private Poly2ExList boundContur;

        // bounds that were clipped from outer elements and bound at current psimodule element symbol
        internal List<BoundaryElement> clippedBounds = new List<BoundaryElement>();

        #region Constructor
        // ctor
        public PsiModuleSymbol(Document doc, V2DObjectList v2dObjectList, string fileName)
            : base(doc, v2dObjectList, fileName)
        {
            // Bound werden immer 'gecleart' da der Symbol 2dRep einfach die Contur als
            // AECElement zurück gibt anstatt clipped Bounds hinzu zu fügen
            clippedBounds.Clear();
            // Needs v2dObjects from the base constructor. It also copies the first module
            // element's properties into this symbol's PsiModuleProperties, or creates them if none
            // exist yet.
            DetermineBoundaryContur();
        }
        // Copy-ctor
        public PsiModuleSymbol(PsiModuleSymbol source)
            : base(source)
        {
            // The outline is deep copied so the clone and the source can be transformed
            // independently. The copy does not carry over clippedBounds, so the clone starts
            // without clipped bounds.
            if (source.boundContur != null)
                boundContur = new Poly2ExList(source.boundContur);
        }
        // serialize ctor
        protected PsiModuleSymbol(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // v2dObjects is read again under its own key because GetObjectData writes it
            // separately. Its owner link is only restored later, in OnDeserializationFinished.
            v2dObjects = (V2DObjectList)info.GetValue("v2dObjects", typeof(V2DObjectList));
            boundContur = (Poly2ExList)info.GetValue("boundContur", typeof(Poly2ExList));
        }
        #endregion // \Constructor

        #region Properties
        /// <summary>
        /// Gets or sets the bound contur.
        /// </summary>
        /// <value>The bound contur.</value>
        public Poly2ExList BoundContur
        {
            get { return boundContur; }
            // A null value is stored as an empty list, so the getter never returns null after a
            // set. Any other value is copied rather than kept as a reference.
            set { boundContur = (value != null) ? new Poly2ExList(value) : boundContur = new Poly2ExList(); }
        }
        #endregion // \Properties

        #region ICloneable implementation
        // create entire copy including a new Guid
        public override object Clone()
        {
            PsiModuleSymbol element = new PsiModuleSymbol(this);
            // Only Clone assigns a fresh Guid. CloneUndo keeps the source Guid so the undo copy
            // still matches the original object.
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
                    return ResourceHelper.GetString("strPsiModuleSymbol");
                case TypeNameCase.UpperPlural:
                    return ResourceHelper.GetString("strPsiModuleSymbols_");
                case TypeNameCase.LowerPlural:
                    return ResourceHelper.GetString("strPSIModule");
            }
            return base.GetTypeName(nameCase);
        }
        public override string ItemDescription
        {
            get
            {
                PsiModuleProperties props = this.PsiModuleProperties;
                if (props != null)
                    return props.Description;

                return base.ItemDescription;
            }
        }
        public override string ItemText
        {
            get
            {
                return this.PsiModuleProperties.Name;
            }
            set
            {
                this.PsiModuleProperties.Name = value;
            }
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
            return new PsiModuleSymbol(this);
        }
        #endregion // \BaseObject member overrides'

        #region Serialization
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("v2dObjects", v2dObjects);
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
        /// <param name="createUndoEntry">is a create undo entry.</param>>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);

            if (clippedBounds != null)
            {
                foreach (BoundaryElement boundElement in clippedBounds)
                    boundElement.Transform(matrix, createUndoEntry);
            }
        }
        /// <summary>
        /// Moves current object.
        /// This method must be overwritten if object contains data members which must be cloned by undo mechanism
        /// </summary>
        /// <param name="translation">pointer to the Vector3.</param>>
        /// <param name="createUndoEntry">is a create undo entry.</param>>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
            if (clippedBounds != null)
            {
                foreach (BoundaryElement boundElement in clippedBounds)
                    boundElement.Move(translation, createUndoEntry);
            }
        }
        #endregion // _Transformation_

        public override void OnDeserialization(object sender)
        {
        }
        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
            if (v2dObjects != null)
                v2dObjects.PromoteOwner(this);
        }

        #region Overrides
        /// <summary>
        /// Drag & Drop; Adds set of points to where BSymbol will be possibly dropped. 
        /// </summary>
        /// <param name="toggleOffsets">list of points to be added.</param>>
        /// <param name="modification">additional information about required modification.</param>>
        /// <returns>true if points were added, otherwise false</returns>
        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            // in the case of PSI-Module-Symbol we use the bouding polygon for drag&drop points!
            if (boundContur.Count > 0)
            {
                BBox2 bbox = boundContur.GetBBox();
                // The symbol's Width x Height rectangle, centred on the origin, is merged into the
                // outline's box. With Width 2 and Height 1, the box grows to at least
                // (-1,-0.5)..(1,0.5).
                SymbolProperties symProps = Props;
                if (symProps != null)
                {
                    Poly2 pol2D = new Poly2();
                    pol2D.AddPoint(new Vector2(-0.5 * symProps.Width, -0.5 * symProps.Height));
                    pol2D.AddPoint(new Vector2(-0.5 * symProps.Width, 0.5 * symProps.Height));
                    pol2D.AddPoint(new Vector2(0.5 * symProps.Width, 0.5 * symProps.Height));
                    pol2D.AddPoint(new Vector2(0.5 * symProps.Width, -0.5 * symProps.Height));
                    BBox2 bboxTemplate = pol2D.GetBBox();
                    bbox.AddBounds(bboxTemplate);
                }

                List<Vector2> points = new List<Vector2>();
                Vector2 center = bbox.GetCenter();
                foreach (Poly2Ex poly2Ex in boundContur)
                {
                    foreach (Poly2 poly2 in poly2Ex.Contours)
                    {
                        foreach (Vector2 p in poly2.Points)
                        {
                            points.Add(new Vector2(p));
                        }
                    }
                }

                //sort list
                int newIndex = -1;
                // The snap cycle starts at the outline point closest to the lower left corner of
                // the combined box, so the first offset is predictable.
                Vector2 drop = new Vector2(bbox.min.x, bbox.min.y);
                // This is half of MaxValue so the first real distance always counts as smaller.
                double minDist = double.MaxValue / 2;
                for (int index = 0; index < points.Count; index++)
                {
                    double dist = points[index].GetDistanceTo(drop);
                    if (dist < minDist)
                    {
                        minDist = dist;
                        newIndex = index;
                    }
                }
                if (newIndex >= 0)
                {
                    int cnt = points.Count;
                    for (int i = 0; i < cnt; i++)
                    {
                        int j = (newIndex + i) % cnt;
                        // Each offset runs from the point to the box centre. With centre (0,0) and
                        // point (1,2), the offset is (-1,-2). Offsets are added in cyclic order
                        // starting at newIndex, so every point appears exactly once.
                        toggleOffsets.Add(new Vector3(center - points[j]));
                    }
                }

                // Returns true whenever the outline is non-empty, even if no points were added.
                return true;
            }

            return base.AddToggleOffsets(toggleOffsets, modification);
        }
        /// <summary>
        /// Drag & Drop; Adds custom tasks for checking if interactive placement is available without any enduser 2D picking input  
        /// </summary>
        /// <param name="customTasks">list of available tasks.</param>>
        /// <returns>true if task were added, otherwise false</returns>
        public override bool AddCustomTasks(CustomTaskList customTasks)
        {
            // in the case of PSI-Module-Symbol we not!!! use the available custom task for opening layers on demand!
            return false;
        }
        public override void SeparateToBaseObjects(IViewMap viewMap, ViewMan2D viewMan2D, bool undo)
        {
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            Matrix4 oldMoveMatrix = new Matrix4(this.transformation.Matrix);
            base.OnAppliedData(eventArgs);
            // The base call changes the transformation. This matrix keeps only the rotation and
            // scale part of the previous matrix, with the new translation removed. It is then
            // applied to the clipped bounds and the outline objects as well.
            Matrix4 rotScaleMatrix = Matrix4.Translation(this.transformation.ExtractTranslate()).Inverse() * oldMoveMatrix;
            // A false argument means no separate undo entry is written for this follow-up
            // transform.
            this.Transform(rotScaleMatrix, false);
        }
        #endregion // \ Overrides

        #region IPsiThermElement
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
                return true;
            }
        }
        [AssignableProperty(typeof(ResourceHelper), "strPsiModuleProps", AssignablePropertyType.Composite)]
        public PsiModuleProperties PsiModuleProperties
        {
            get
            {
                PsiModuleProperties props = base.Properties.GetTypedObject(typeof(PsiModuleProperties)) as PsiModuleProperties;
                return props;
            }
        }
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // only insert for view specific objects; global objects schould be bound/updated elsewhere
            if (!IsViewSpecific)
                return;
            V2DObjectList v2dList = new V2DObjectList();

            if (v2dObjects != null) // must be there
            {
                // calculate graphic for symbol representation
                PsiDetailElement psiDetailElement = PsiTherm.GetMainControlElement();
                if (psiDetailElement != null)
                {
                    PsiDetailProperties psiProps = psiDetailElement.PsiProps;
                    // if there are clipped bounds then we need to adapt original element
                    if (clippedBounds != null && clippedBounds.Count > 0)
                    {
                        if (psiProps.DrawBoundary)
                        {	// add clipped bounds
                            foreach (BoundaryElement boundElement in clippedBounds)
                                v2dList.AddRange(boundElement.GetV2DObjects());
                        }

                        // The clipped bounds are stored in world coordinates. Multiplying by the
                        // inverse brings them into symbol-local space, which is what the final
                        // transform on the list expects.
                        Matrix4 undoOffset = transformation.Matrix.Inverse();
                        v2dList.Transform(undoOffset);

                        // Boundary elements are skipped because the clipped versions above replace
                        // them. Arrows are always hidden in this branch.
                        foreach (V2DObject v2DObject in v2dObjects)
                        {
                            if (v2DObject is IV2DPsiThermElement) // add all PSI-relevant elements
                                if (!(v2DObject is V2DBoundaryElement)) // boundaries where inserted clipped already
                                    if (!(v2DObject is V2DBoundaryArrow)) // boundary-arrows need to hidden
                                        v2dList.Add(v2DObject.Clone() as V2DObject);
                        }
                    }
                    // else add raw one
                    else foreach (V2DObject v2DObject in v2dObjects)
                        {
                            // Without clipped bounds, boundaries and arrows are drawn only when
                            // DrawBoundary is set.
                            if (v2DObject is IV2DPsiThermElement) // add all PSI-relevant elements
                                if ((psiProps.DrawBoundary) || !(v2DObject is V2DBoundaryElement)) // boundaries where not clipped from outer elements
                                    if ((psiProps.DrawBoundary) || !(v2DObject is V2DBoundaryArrow)) // boundary-arrows
                                        v2dList.Add(v2DObject.Clone() as V2DObject);
                        }
                }
                else
                    v2dList = new V2DObjectList(v2dObjects);
            }

            if (boundContur != null)
            {
                FillProperties fillProps = FillProperties.Empty;
                LineProperties lineProps = new LineProperties(LineStyle.Thin, 0.01f, System.Drawing.Color.Black);
                lineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
                foreach (Poly2Ex boundPoly in boundContur)
                {
                    V2DPolygon polyGraph = new V2DPolygon(boundPoly, fillProps, lineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.NotPickableInsideByUI | V2DObjectBehaviorFlags.NoProperties);
                    v2dList.Add(polyGraph);
                }
            }

            // Everything in v2dList is local to the symbol until this point. It is moved into
            // place with a single transform.
            v2dList.Transform(transformation.Matrix);
            viewMan.InsertV2DObjectList(this, v2dList);
        }

        public string GetDescription(int maxLen)
        {
            PsiModuleProperties props = this.PsiModuleProperties;
            string desc = "";
            // A name or description of 2 characters or fewer is left out. The colon is always
            // written, and the result is cut to maxLen.
            if (props.Name.Length > 2)
                desc += props.Name.Trim();
            desc += ":";
            if (props.Description.Length > 2)
                desc += props.Description.Trim();
            if (desc.Length > maxLen)
                desc = desc.Substring(0, maxLen);
            return desc;
        }

        public static string GetDirName(ePsiThermModuleCalcType calcType)
        {
            try
            {
                string strTyp = string.Empty;
                // Calculation types other than these two give an empty name, and the path then
                // falls back to the modules root folder.
                switch (calcType)
                {
                    case ePsiThermModuleCalcType.real_geometry:
                        strTyp = Resources.Strings.strDetailedModules;
                        break;
                    case ePsiThermModuleCalcType.reference:
                        strTyp = Resources.Strings.strReferenceModules;
                        break;
                }
                return strTyp;
            }
            catch (Exception e)
            {
                Logging.Log(calcType, e.StackTrace, LoggingType.Error);
                return string.Empty;
            }
        }

        public static string GetPath(ePsiThermModuleCalcType calcType)
        {
            try
            {
                string strTyp = GetDirName(calcType);

                // The folder is built as per-user storage path, then the modules folder, then the
                // type folder. It is created if it is missing. On failure the error is logged and
                // an empty string is returned.
                string strStdPath = GlobalConfig.GetLocalStoragePath(Brivelin.PrilaZo.Configuration.CyConfigStorageType.User, true);

                strStdPath = System.IO.Path.Combine(strStdPath, Resources.Strings.strBB2Modules);
                strStdPath = System.IO.Path.Combine(strStdPath, strTyp);
                if (!System.IO.Directory.Exists(strStdPath))
                {
                    System.IO.DirectoryInfo di = System.IO.Directory.CreateDirectory(strStdPath);
                }
                return strStdPath;
            }
            catch (Exception e)
            {
                Logging.Log(calcType, e.StackTrace, LoggingType.Error);
                return string.Empty;
            }
        }
        /// <summary>
        /// Returns a list of type SourceMetadataDataObject with data object information form this instance
        /// </summary>
        /// <param name="deepCopyDataObjects">indicates whether data should be copied deeply</param>
        /// <returns>The collection of type ISourceMetadataDataObject containing data out of this instance</returns>
        public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
        {
            System.Collections.IList meta = base.GetDataFromObject(deepCopyDataObjects);
            // Scaling is switched off both on the live properties and on the returned metadata
            // copies, because a deep copy may have separated the two.
            foreach (object prop in base.Properties)
            {
                if (prop is SymbolProperties)
                    ((SymbolProperties)prop).WithScaling = false;
            }
            foreach (object metaobj in meta)
            {
                if (metaobj is SymbolProperties)
                    ((SymbolProperties)metaobj).WithScaling = false;
            }
            return meta;
        }
        #endregion // IPsiDetailElement


        private void DetermineBoundaryContur()
        {
            boundContur = new Poly2ExList();
            // We use the properties of the first poly if possible
            PsiModuleProperties firstProps = null;
            // Only V2DModuleElement objects add to the outline. If none are found, firstProps
            // stays null and that null is passed to the copy or the constructor.
            foreach (V2DObject v2dObject in v2dObjects)
            {
                V2DModuleElement element = v2dObject as V2DModuleElement;
                if (element != null)
                {
                    if (firstProps == null)
                        firstProps = element.ModuleProps;
                    boundContur.Add(element.Poly);
                }
            }
            PsiModuleProperties modulProps = this.PsiModuleProperties;
            if (modulProps == null)
            {
                modulProps = new PsiModuleProperties(firstProps);
                base.Properties.Add(modulProps);
            }
            else
                modulProps.CopyValuesFrom(firstProps);
        }
    }
}
