namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
	using System;
	using System.Drawing;
	using System.Runtime.Serialization;

	using System.Collections;
	using Brivelin.CyCore;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyCore.Collections;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Attributes;
	using Brivelin.CyCore.Graphics2D;
	using Brivelin.CyCore.V2D;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.CyCore.Text;
	using Brivelin.PlugIns.PsiTherm.V2D;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyMath;
	using ResourceHelper = Brivelin.PlugIns.PsiTherm.ResourceHelper;

	[Serializable, NineRays.Obfuscator.NotObfuscate]
	public class SuperElementPoly : BasePoly, IPsiThermElement, ISuperElement, IResizableObject
	{
		// members
		private BaseObject parentObj;
		private Poly2ExList boundPolys = new Poly2ExList();
		private bool tempFillSchematic = false;
		private bool isDoublePoly = false;

		public SuperElementPoly(Document doc, bool viewSpecific, CyMath.Geo3D.Poly3 poly,
			Filled2DProperties properties2D, SuperElementBaseProperties superProps
			)
			: base(doc, viewSpecific, poly, properties2D)
		{
            // Base priority for normal elements. DrawingPriority reports 8 instead for double
            // polys.
            this.drawingPriority = 7;
            this.poly.Closed = true;

			// Inserted at index 0, so SuperProps, which returns the first
			// SuperElementBaseProperties, finds this clone before any other of that type.
			this.objectProps.Insert(0, superProps.Clone() as BaseProperties);
		}

		public SuperElementPoly(SuperElementPoly source)
			: base(source)
		{
			// The base copy constructor does not copy bound polys, so they are deep-copied here.
			// Without this, moving the copy would also move the source's bound polys.
			source.CopyValuesTo(this);
		}
		protected SuperElementPoly(SerializationInfo info, StreamingContext context) : base(info, context) {
			try {
				// Streams written without "boundPolys" throw here. The exception is swallowed, so
				// the initialised empty list is kept.
				this.boundPolys = (Poly2ExList)info.GetValue("boundPolys", typeof(Brivelin.CyMath.Collections.Poly2ExList));
			}catch {
			}
		}

		// properties
		public PsiDetailElement ParentObj { get { return parentObj as PsiDetailElement; } set { parentObj = value; } }

		public Poly2ExList BoundPolys { 
			get { return boundPolys; } 
		}

		/// <summary>
		/// indicates Schematic Element manually set to be filled
		/// </summary>
		public bool TempFillSchematic {
			get { return tempFillSchematic; }
			set { tempFillSchematic = value; }
		}

        /// <summary>
        /// When SuperElmentPoly is Polygon with holes, than it is doublePoly
        /// </summary>
        public bool IsDoublePoly
        {
            get { return isDoublePoly; }
            set { isDoublePoly = value; }
        }

		// methods

		// CopyValuesTo
		//
		// Purpose:		copies SuperElementPoly variables from this to des
		//
		// Parameter:	des -SuperElemetPoly to be copied to
		//
		// Remarks:		
		public virtual void CopyValuesTo(SuperElementPoly des)
		{
			des.boundPolys = boundPolys.Copy();
		}

		protected override void OnBaseObjectNotification(Brivelin.CyCore.BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification (eventArgs);
		}

		// OnReconstructReferences
		//
		// Purpose:		Reconstructs References after reading from stream
		//
		// Parameter:	none
		//
		// Remarks:		
		public override void OnReconstructReferences() {
			base.OnReconstructReferences();

			this.ParentObj = PsiDetailElement.Find(this.Foil);
		}

		// UpdateModified
		//
		// Purpose:		Reacts to changes in a Document
		//				(deletion of the BaseObject referenced
		//				by this object).
		//
		// Parameter:	eventArgs -
		//
		// Remarks:		stateFlag is used to check if 
		//				second dependency needs to be established
		//				for a copied SuperElement
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			switch (eventArgs.Description) {
				case BaseObjectEventDescription.DeleteChilds :
				case BaseObjectEventDescription.Insertion :
				case BaseObjectEventDescription.ChangedFoil :
					// The parent link is made only once: only when no parent is set yet and the
					// element lies on a foil. The parent is also told about this element, so both
					// sides stay linked.
					if (this.ParentObj == null && this.Foil != null) {
						PsiDetailElement pe = PsiDetailElement.Find(this.Foil);
						if (pe != null) {
							pe.AddReferenceToSuperelement(this);
							this.parentObj = pe;
						}
					}
					break;
            }
		}

		public override void Move(CyMath.Vector3 translation, bool createUndoEntry)
		{
			base.Move (translation, createUndoEntry);
			// Only x and y of the translation apply, because bound polys are 2D and the z part is
			// dropped.
			foreach (CyMath.Geo2D.Poly2Ex poly in boundPolys) {
				poly.Translate(translation.x, translation.y);
			}
		}
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry) {
			base.Rotate (center, axis, angle, createUndoEntry);
			// The bound polys rotate in plan about the projected center. The axis is not used for
			// them, so this assumes rotation about a vertical axis.
			Vector2 v = new Vector2(center.x, center.y);
			foreach (CyMath.Geo2D.Poly2Ex poly in boundPolys) {
				poly.Rotate(v, angle);
			}
		}
		/// <summary>
		/// Transforms a unit triangle with counter-clockwise winding, (0,0), (1,0), (1,1), whose
		/// signed area is +0.5. A negative result means the matrix mirrors the plane, so polygon
		/// winding must be reversed to keep its orientation.
		/// </summary>
		public static bool NeedToRevert(Matrix4 matrix) 
		{
			Poly2 poly = new Poly2();
			bool ac = poly.AddPoint(new CyMath.Vector2(0, 0));
			bool bc = poly.AddPoint(new CyMath.Vector2(1, 0));
			bool cc = poly.AddPoint(new CyMath.Vector2(1, 1));

			poly.Transform(matrix);

			return poly.SignedArea < 0;

		}
		public override void Transform(CyMath.Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);

			// Lets the super properties adjust their own data to the matrix before the polygon
			// geometry is handled below.
			bool ssuperFixed = SuperProps.FixElementsTransform(matrix);

			if (matrix != null) {
				bool needToRevert = NeedToRevert(matrix);
				// The outline, like the bound polys below, is reversed only for a mirroring
				// matrix.
				if (needToRevert) {
					this.Polygon.Revert();
				}



				// Bound polys are stored separately from the base polygon, so they must receive
				// the same matrix here or they drift away from the outline.
				foreach (CyMath.Geo2D.Poly2Ex poly in boundPolys) {
					poly.Transform(matrix);
					if (needToRevert) {
						poly.Revert();
					}
				}

				// After a mirror, if the only bound poly is a single contour that is not a hole,
				// the outline is rebuilt from that contour so both share the same point order.
				if (needToRevert)
				{
					if (this.boundPolys.Count > 0) {
						var boundPoly = this.BoundPolys[0];
						if (boundPoly.Contours.Count == 1) {
							if (!boundPoly.ContourIsHole(0)) {
								this.poly.Points.Clear();
								foreach(var point in boundPoly.Contours[0].Points) {
									this.poly.Points.Add(new Vector3(point));
								}
							}
						}
					}
				}


			}

		}

		// IsMutableBy (overrides BaseProperties)
		//
		// Purpose:		Checks whether an Undo 
		//				operation is concerned with data
		//				of this BaseProperties object.
		//
		// Parameter:	modification -
		//
		// Remarks:		
		public override bool IsMutableBy(Modifications modification)
		{
			// Any DataAndDisplay flag wins first. A change that touches only Display is then
			// rejected, and every other modification counts as mutating.
			if (FlagSet.AnyFlagsSet(modification, Modifications.DataAndDisplay))
				return true;
			if (FlagSet.AnyFlagsSet(modification, Modifications.Display))
				return false;

			return true;
		}

		// InsertBoundPolys (static)
		//
		// Purpose:		Create 2DRep of Schematic Element
		//				Creates a 2D Representation
		//
		// Parameter:	element - ISuperElement
		//				viewMan - ViewMan2D
		//				lineProps - line properties
		//				fillProps - fill properties
		//				behavior - ObjectBehavior (contains IsV2DClosed property)
		//
		// Remarks:		needed to create separate poly for each connection piece (bound poly).
		//
		internal static void InsertBoundPolys(ISuperElement element, ViewMan2D viewMan, LineProperties lineProps, FillProperties fillProps, V2DObjectBehaviorFlags behavior) {
			try {
				// One view object per bound poly, so each connection piece can be drawn and picked
				// separately. Any exception is logged and skips the remaining polys.
				foreach (var poly in element.BoundPolys) {
					V2DSuperElementPoly bPoly = new V2DSuperElementPoly(poly, fillProps, lineProps, behavior, ((BaseObject)element).DrawingPriority);
                    bPoly.SuperProps = element.SuperProps;
                    bPoly.Fill2Dprops = element.Props2D;
					// Insert / Update polygon from superelement
					viewMan.InsertV2DObject(element as BaseObject, bPoly);
				}
			}catch (Exception ex) {
				Logging.Log(null, ex.StackTrace, LoggingType.Debug);
			}
		}
        internal static void InsertMaterialIndexText(ISuperElement element, ViewMan2D viewMan)
        {
            if (element == null) return;
            if (viewMan == null) return;
            SuperElementBaseProperties superProps = element.SuperProps;
            if (superProps == null) return;

            if (superProps.MaterialIndex > 0)
            {
                if (superProps.Material != null)
                {
                    // The index label is drawn only for materials whose name contains "Invis",
                    // with a material index above zero, and only when a first bound-poly contour
                    // exists.
                    if (superProps.Material.Name.IndexOf("Invis") >= 0)
                    {
                        if (element.BoundPolys.Count > 0 && element.BoundPolys[0].Contours.Count > 0)
                        {
                            CyMath.Geo2D.BBox2 bbox = element.BoundPolys[0].Contours[0].GetBBox();
                            TextProperties properties = new TextProperties(typeof(PsiDetailElement), 0);
                            properties.Text = superProps.MaterialIndex.ToString();
                            properties.Angle = 0.0;
                            properties.TextData.HAlign = HAlignment.CENTER;
                            properties.TextData.VAlign = VAlignment.CENTER;
                            // Font height is half the smaller bbox side, at least 0.0018, then
                            // capped at 0.007 / scale. For example, a 0.02 by 0.01 box gives
                            // 0.005, and at scale 1 the cap of 0.007 leaves it at 0.005.
                            double fh = Math.Max(0.0018, 0.5 * Math.Min(bbox.Height, bbox.Width));
                            fh = Math.Min(0.007 / viewMan.Scale, fh);
                            double Dist = fh * 1.0;
                            // The label sits at the centroid of the first contour only. Other
                            // bound polys get no label.
                            Vector3 p = new Vector3(element.BoundPolys[0].Contours[0].GetCentroid());
                            viewMan.InsertText(element as BaseObject, p, properties, fh, Dist, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.PartOfSectionOrSel);
                        }
                    }
                }
            }
        }
		#region BaseObject
        public override int DrawingPriority
        {
            get {
                // Double polys, which are polygons with holes, report 8, so they draw after normal
                // elements that use priority 7.
                if (isDoublePoly)
                {
                    return 8; 
                }
                return base.DrawingPriority; 
            }
            set { base.DrawingPriority = value; }
        }
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // PsiTherm Elemente werden nur anegezeigt, wenn es sich um
            // ein ObjektSpezifisches Detail handelt oder als Draufsicht
            // dargestellt wird.
            if (!this.IsViewSpecific && !(viewMan is ViewManTopView)) return;

            LineProperties lp;
            FillProperties fp;
            // Double polys always draw with fixed red lines and yellow cross-hatch, whatever
            // parent or properties are set.
            if (IsDoublePoly) {
				lp = new LineProperties();
				fp = new FillProperties();
				lp.LineColor = Color.Red;
                fp.FillColor = Color.Yellow;
                fp.FillStyle = FillStyle.XHATCH;
                InsertOuterPoly(viewMan, lp, fp);
                return;
            }
        
            PsiDetailElement d = this.ParentObj;
            if (d != null) {
                // Schematic mode, or a manual fill flag, uses the super props fill instead of the
                // object's own 2D fill.
                if (d.PsiProps.DrawSchematicRepresentation || tempFillSchematic) {
                    lp = Props2D.LineProps;
                    fp = SuperProps.FillProps;
                    // Eine Pol2 Reihe vorhanden ist?
                    if (BoundPolys.Count > 0) {
                        if (d.PsiProps.DrawFillElements || tempFillSchematic) {
                            // Prüfen ob gesamtet Element ausgefüllt werden muss                            
                            InsertBoundPolys(this, viewMan, lp, fp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.PartOfDetail | V2DObjectBehaviorFlags.PartOfSectionOrSel | V2DObjectBehaviorFlags.IsV2DClosed);
                        }
                        else {
                            // Polyreihe zeigen
                            LineProperties l1 = new LineProperties((float)Math.Max(0.1f, lp.Width), System.Drawing.Color.Gray);
                            PsiDetailElement.Insert2DRepBoundaryCurve(this, BoundPolys, viewMan, l1);
                        }
                    }
                    else {
                        // Nur die Aussenberandung vorhanden, subEl.boundPolys.Count=0
                        InsertOuterPoly(viewMan, lp, fp);
                    }
                    return;
                }                
            }

            // Prüfen ob gesamtet Element ausgefüllt werden muss
            lp = Props2D.LineProps;
            fp = Props2D.FillProps;
            if (BoundPolys.Count > 0) {
				InsertBoundPolys(this, viewMan, lp, fp, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.PartOfDetail | V2DObjectBehaviorFlags.PartOfSectionOrSel | V2DObjectBehaviorFlags.IsV2DClosed);
			}
			else
				InsertOuterPoly(viewMan, lp, fp);
		}
        
        private void InsertOuterPoly(ViewMan2D viewMan, LineProperties lineProperties, FillProperties fillProperties)
        {
            // Section views take the 3D outline without clipping. Other views convert it to a 2D
            // poly first.
            if (viewMan is ViewManSection) {
                ViewManSection section = viewMan as ViewManSection;
                section.InsertPoly3NoClip(this, this.poly, lineProperties, fillProperties, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.PartOfDetail | V2DObjectBehaviorFlags.PartOfSectionOrSel | V2DObjectBehaviorFlags.IsV2DClosed);
                return;
            }
			try {

				V2DSuperElementPoly bPoly = new V2DSuperElementPoly(new Poly2Ex(new Poly2(poly)), fillProperties, lineProperties, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.PartOfDetail | V2DObjectBehaviorFlags.PartOfSectionOrSel | V2DObjectBehaviorFlags.IsV2DClosed, this.DrawingPriority);
                bPoly.SuperProps = this.SuperProps;
                bPoly.Fill2Dprops = this.Props2D;
				// Insert / Update polygon from superelement
				viewMan.InsertV2DObject(this, bPoly);

			}catch (Exception ex) {
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
        }
        
        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }
		/// <summary>
		/// Creates a Poly2 from the geometrie in the designated view manager.
		/// this is usually what you want when doing snap stuff.
		/// </summary>
		public override Brivelin.CyMath.Geo2D.Poly2 GetPoly2D(ViewMan2D viewMan)
		{

			if (viewMan is ViewManTopView) {
				// In plan the outline is projected directly, so snapping uses the polygon rather
				// than the base geometry.
				return new Poly2(this.poly);
			} else {
				return base.GetPoly2D (viewMan);
			}
		}
		#endregion

		#region  BaseObject members overridden here
		public override object Clone(){
			SuperElementPoly poly = new SuperElementPoly(this);
			// A real clone gets a fresh identity. CloneUndo keeps the guid, so the undo copy still
			// matches the original object.
			poly.objectGuid = Guid.NewGuid();
			return poly;
		}
		public override object CloneUndo()
		{
			return new SuperElementPoly(this);
		}
		public override string GetTypeName(TypeNameCase nameCase) 
		{
			switch(nameCase)
			{
				case TypeNameCase.Singular:
					// The singular case reads the polygons resource key, while plural and
					// accusative use the super element keys.
					return ResourceHelper.GetString("objPsiTherm.Polygons");
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("objPsiSuperElement");
				case TypeNameCase.Accusative:
					return ResourceHelper.GetString("objPsiSuperElement.Acc");
			}
			return base.GetTypeName(nameCase);
		}
		internal static void AppendPropertiesInfo(ref string text, SuperElementBaseProperties props) {
			if (props == null) return;

			// Material Name
			if (props.Material != null) {
				text += string.Format("\r\n" + "{0}: {1}", ResourceHelper.GetString("objMaterial"), props.Material.Name);
			}
			// Wärmeleitfähigkeit
			text += string.Format("\r\n" + "{0}: {1}", ResourceHelper.GetString("objLambda"), props.Lambda);

		}

        // Object Info:
        /// <summary>
        /// Returns information about this object to be displayed in the
        /// Object Info Tool Tip window.
        /// Fügt der Objektbeschreibung den Namen, den Wert des SuperProps.Lambda Wertes  
        /// und den Material Namen (falls vorhanden) hinzu
        /// </summary>
        public override string GetToolTipInfoObjectText()
        {
			string str = ResourceHelper.GetString("objPsiSuperElement");
            AppendPropertiesInfo(ref str, this.SuperProps);
            return str;
        }
		public override ObjectToolTipInfo GetToolTipInfo() 
		{
			ObjectToolTipInfo info = new ObjectToolTipInfo();

            info.ToolTipText = this.GetToolTipInfoObjectText(); 

			return info;
		}

		public override IList GetDataFromObject(bool deepCopyDataObjects)
		{
			IList list = base.GetDataFromObject(deepCopyDataObjects);

            // Scaling is switched off both on the live properties and on the returned data, so
            // applied data is not rescaled by view scale.
            foreach (BaseProperties p in this.Properties) {
                if (p is Filled2DProperties) {
                    Filled2DProperties props = p as Filled2DProperties;
                    if (props != null) {
                        props.WithScaling = false;
                    }
                }
            }
            foreach (BaseProperties p in list) {
                if (p is Filled2DProperties) {
                    Filled2DProperties props = p as Filled2DProperties;
                    if (props != null) {
                        props.WithScaling = false;
                    }
                }
            }
            
           
			return list;
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			Filled2DProperties associatedObjProps = this.Props2D;
			// begin associated with objectSize
			if (associatedObjProps != null)
			{
				// The size fields are synced from the object before the base applies the data, so
				// the stored 2D props match the current geometry.
				associatedObjProps.Width  = this.Width;
				associatedObjProps.Height = this.Height;
				associatedObjProps.Angle = this.Angle;	
			}
			// end associated with objectSize
			base.OnAppliedData(eventArgs);
		}

		public bool CanDoModification(ResizeModifications modification) {
			return true;
		}

        public IGeo3D ResizeData {
			get { return this.Polygon; }
		}
		public Plane ResizePlane {
			get { return new Plane(Vector3.unitZ, this.transformation.Matrix.Origin); }
		}

		public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry) {
			base.Resize (resizeData, createUndoEntry);
			try {
				CyMath.Geo3D.Poly3 poly = resizeData.newGeo as CyMath.Geo3D.Poly3;
				if (poly == null) return;

				// Wenn man bei PsiTherm Superelementpoly auf der Konstruktionsebene 2D Segmente bearbeitet, werden keine Duplikatpunkte automatisch entfernt. 
				// Wegen Fehlerausgabe aus PsiTherm muss man das hier beheben
				poly.RemoveDuplicates();
				poly.RemoveUnnecessaryPoints();

				// The bound polys are left unchanged by a resize.
				this.poly.CopyValuesFrom(poly);
			} catch (Exception ex) {
				Logging.Log(null, ex.StackTrace, LoggingType.Extended);
			}
		}
		
		/// <summary>
		/// Save all needed data
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
			info.AddValue("boundPolys", this.boundPolys);
		}
		#endregion

		#region IPsiThermElement Members

		public bool IsPartOfPsiTherm {
			get { return true; }
		}

		public bool NewCalculationIsNecessary {
			get { return true; }
		}

		#endregion

		#region ISuperElement Members

		[AssignableProperty(typeof(ResourceHelper), "strDlgSuperElement")]
		public SuperElementBaseProperties SuperProps {
			get {
                // Returns the first matching properties entry, or null when none exists. Callers
                // such as IsHole rely on catching that null.
                foreach (BaseProperties p in this.objectProps) {
					if (p is SuperElementBaseProperties) {
						return p as SuperElementBaseProperties;
					}
				}
				return null;
			}
		}
		public CyMath.Geo2D.BBox2 GetBBox2D() {
			try {
				return new CyMath.Geo2D.Poly2(this.Polygon).GetBBox();
			}catch {
				return new BBox2();
			}
		}
		public virtual bool IsHole() 
		{
			try {
				return this.SuperProps.IsHole;
			}catch {
				return false;
			}
		}
		Filled2DProperties ISuperElement.Props2D {
			get { return base.Props2D; }
		}

		#endregion
	}
}
