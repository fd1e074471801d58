using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CySolid;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;

using GarmeZo;


namespace Brivelin.CyAEC.Elements
{
	[Serializable]
	public class BaseDormer : AECRoofElement
	{
		//================================================================================
		#region Member Variables
		// Temporary member to store roof of parent section with only one section for applying changes
		// If the dormer deletes its wall references, because of the missing wall references,
		// the whole section is gone, because a section must have wall references.
		// To be able to create, modify and delete wall and dormer references,
		// the dormer needs a parent with at least one section.
		// After applying changes on dormer, the temporary reference is set to null.
		private BaseRoof				mParentRoofTemporary;		
		
		private BasePropertiesCollList	wallProps = new BasePropertiesCollList();
		private BasePropertiesCollList	layoutProps = new BasePropertiesCollList();
		#endregion
    
		//================================================================================
		#region Constructor / Destructor
		public BaseDormer(Document doc, eDormerTypes typ, RoofSection parent, Vector2 localPosition, 
			bool cursoring, IList propsList) : base(doc, false)
		{
			LOCALINIT(typ, parent, localPosition, cursoring, propsList);
		}
        
		public BaseDormer(BaseDormer source) : base(source)
		{
		}

		protected BaseDormer(SerializationInfo info, StreamingContext context) : base(info, context)
		{}

		public BaseDormer(DormerBaseProperties dormerProps) 
			: base(null, true)
		{
            // The clone keeps the caller's properties untouched; every later step writes into this
            // copy, so the source dormer is never modified by the preview rebuild.
            DormerBaseProperties	newDormerProps = (DormerBaseProperties) (dormerProps.Clone() as DormerBaseProperties);
			objectProps.Add(newDormerProps);
			// Visualization materials must be instantiated before UpdateVisuMaterials can map them
			// onto this element's visualization materials; the order of these two calls matters.
			newDormerProps.Materials.InstantiateVisuMaterials(true);	// can't call CloneAndUpdateVisuMaterials before! (vmat updating isn't ready yet)
			newDormerProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);

			if (newDormerProps.ParentSection != null)
			{

                // a dormer must be assigned to a roof when rebuild is called.
                // We don't want to place it as a reference of the main roof,
                // since this would lead to the destruction
                // of the original dormer.
                // 
                // thus we need to create a temporary main roof
                // 
                // and we need to return a valid solid, thus we need to create
                // a temporary clone, that is created by setting it as a dormer
                // of the clone of the original main roof.
                
				BaseRoof	tmpMainRoof = CreateTempRoof();

                // rebuild gets an existing tmpMainRoof containing the instance of
                // the dormer
				if (tmpMainRoof != null)
					tmpMainRoof.Rebuild();

                // now, rebuild is called for the real dormer to obtain valid
                //  solids
				bool rebuilt = Rebuild();
				
                // The preview takes its solids from the temporary main roof, because that roof's
                // rebuild produced the geometry with this dormer cut into it. A successful
                // Rebuild has added them already.
                if (tmpMainRoof != null && !rebuilt)
                {
                    // and finally we can fill the preview object here
                    // with all solids from the tempMainRoof containing
                    // the temporary dormer

                    // we are already in the context of creating temporary clones,
                    // so all elements here are temporary as well
                    foreach (Solid fsol in tmpMainRoof.Solids)
                    {
                        this.AddSolid(fsol);
                    }
                }
			}
            
		}

        #endregion

		//================================================================================
		#region Initialization

		//--------------------------------------------------------------------------------
		// LocalInit
		private void LOCALINIT(eDormerTypes typ, RoofSection parent, Vector2 position,
			bool cursoring, IList propsList)
		{
			// Only properties whose object type is BaseDormer or a subclass are taken; wall and
			// layout sets go to their own lists so DormerProperties and OnAppliedData see only
			// dormer-level entries in objectProps.
			foreach(object item in propsList)
			{
				BaseProperties baseProps = item as BaseProperties;

				if (baseProps != null)
				{
					if (baseProps.BaseObjectType == typeof(BaseDormer) || baseProps.BaseObjectType.IsSubclassOf( typeof(BaseDormer) ))
					{
						if (baseProps is BaseWallProperties)
							wallProps.Add( baseProps.Clone() as BaseWallProperties );
						else if (baseProps is BaseLayoutProperties)
							layoutProps.Add( baseProps.Clone() as BaseLayoutProperties );
						else
							objectProps.Add( baseProps.Clone() as BaseProperties );
					}
				}
			}

			// While cursoring the materials are not cloned; the dormer then shares the template's
			// visualization materials until it is placed.
			if (!cursoring)
				CloneAndUpdateVisuMaterials();

			// The dormer is attached to a clone of the parent section inside a one-section roof,
			// so creating or removing wall references cannot empty a section of the real roof.
			DormerProperties.ParentSection = CreateClonedSectionWithOneSectionRoof( parent );

			// The embrasure is set and the dormer registered with the section only when the
			// properties calculate successfully; otherwise the dormer stays unattached.
			if (DormerProperties.InitAECObject())
			{
				UpdateEmbrasure(ParentSection.ReferenceEdge);
				double sectionParentLowLevel = DormerProperties.Shaping.RaiseAboveParent( 0.5 );

				DormerProperties.ParentSection.AddDormer( this );
			}
		}
		#endregion
    
		//================================================================================
		#region public Methods
		public bool CreateTemplateSections()
		{
			try
			{
				// Clearing first means a failed Calculate leaves no sections from an earlier
				// layout behind.
				DormerProperties.Clear();

				if (!DormerProperties.InitAECObject())
					return false;

				UpdateEmbrasure(ParentSection.ReferenceEdge);

				return true;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return false;
			}
		}
        
        /// <summary>
        /// Creates a temporary roof of the parent section. The temporary roof contains only
        /// the parent section. The intended purpose is to rebuild a dormer.
        /// </summary>
        /// <returns></returns>
		public virtual BaseRoof CreateTempRoof()
		{
			// Replacing ParentSection also replaces mParentRoofTemporary through
			// CreateClonedSectionWithOneSectionRoof.
			ParentSection = CreateClonedSectionWithOneSectionRoof( DormerProperties.ParentSection );
            // The cloned section may carry the dormers of the original section; clearing them
            // leaves this dormer as the only one, so the temporary roof rebuilds with it alone.
            ParentSection.mTheDormers.Clear();
            UpdateEmbrasure(ParentSection.ReferenceEdge);
            ParentSection.AddDormer( this );
            return ParentSection.ParentObject as BaseRoof;
		}

		protected virtual RoofSection CreateClonedSectionWithOneSectionRoof(RoofSection parent)
		{
            // createclonedsectionwithonesectionroof clones the entire roof
            // the roof is assigned to mparentrooftmporary.
			RoofSection newRoofSection = parent.CreateClonedSectionWithOneSectionRoof();
			// The roof owning the cloned section is held here so Rebuild can reach its first
			// section for preview objects.
			mParentRoofTemporary = newRoofSection.ParentObject as BaseRoof;	
			
			return newRoofSection;
		}

        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.FaceElements))
                return true;

            return false;
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData( eventArgs );

			if (eventArgs != null)
			{
				if (eventArgs.DataObjects != null)
				{
					// Values are copied by index, so a dialog list of a different length cannot be
					// matched to objectProps and the update is abandoned, although the preview
					// rebuild below is also skipped.
					if (eventArgs.DataObjects.Count != this.objectProps.Count)
						return;

					for (int i = 0; i < eventArgs.DataObjects.Count; ++i)
					{
						// Wall and layout properties are skipped; they belong to the walls and are
						// not copied from the dormer dialog.
						if ( objectProps[i] is BaseWallProperties )
							continue;

						if ( objectProps[i] is BaseLayoutProperties )
							continue;

						(objectProps[i] as CyDialogData).CopyValuesFrom(eventArgs.DataObjects[i] as CyDialogData);
					}
				}
			}

			// A real element only drops its solids here; they are rebuilt lazily from the updated
			// properties.
			if (!this.IsPreviewObject)
			{
				// Clear the outdated shapes, so that they will be created again from scratch
				ClearSolidGeometry();
			}
			else
			{
				// This is a preview object => we can't detect a store because the store
				// is not a 3D object structure, but merely contains the properties for 3D
				// objects.
				if (eventArgs == null || eventArgs.EventArgs == null)
				{
					// Can't detect what the reason was => rebuild all
					Rebuild();
					visualizationObject = CreateVisualizationObject();
				}
				else
				{
					switch (eventArgs.EventArgs.Reason)
					{
						// A display change needs only the visualization refreshed, not new
						// geometry.
						case DialogChangeReason.DISPLAY: 
							UpdateVisuObject(); 
						break;                                          
						// On dialog initialisation the solids are built and the visualization
						// object recreated from them.
						case DialogChangeReason.GUI_INIT: 
							ConstructSolidGeometry(); 
							visualizationObject = CreateVisualizationObject(); 
						break;
						default: break;
					}
				}
			}
		}

		internal void UpdateWalls()
		{
			// View managers and clipping are suspended during the wall updates and restored only
			// if this call disabled them, so nested callers keep their own state.
			bool settingVisibility = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.FRAME);
			bool settingClipping = AECManager.DisableClipping();
			try
			{
				List<BaseWall> walls = GetWalls();

				if (walls != null)
				{
					foreach (BaseWall	wal in walls)
						AECManager.UpdateOneWall( wal, false );
				}
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
			}
			finally
			{
				if (settingClipping)
					AECManager.EnableClipping();

				if (settingVisibility)
					this.Document.EnableAllViewMans( true );
			}
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			base.UpdateModified(eventArgs);

			// A dormer nested below a tree root is treated as a tree element too.
			bool isTree = this.IsTreeElement;
			if (!isTree)
				isTree = this.GetRoot().IsTreeElement;

			switch (eventArgs.Description)
			{
				case BaseObjectEventDescription.PLANE_NORMALVECTORS:
				// The roof and dormer are taken out of the views before the surfaces are rebuilt
				// and inserted again afterwards, so the views pick up the new geometry.
				if (isTree)
				{
					BaseRoof root = (BaseRoof)this.GetRoot();
					if (root == null)
						return;

					bool settingVisibility = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.FRAME);
					try
					{
						// update the roof itself 
						this.Document.ViewManRemove(root, false);
						this.Document.ViewManRemove(this, false);
                        root.RebuildSurfaces();
						AECManager.UpdateClipping(this.Document);
						this.Document.ViewManInsert(root, false);
						this.Document.ViewManInsert(this, false);
					}
					finally
					{
						if (settingVisibility)
							this.Document.EnableAllViewMans(true);
					}
				}
				break;

				case BaseObjectEventDescription.WALL_CLIPPING:
                    AECManager.UpdateClipping(this.Document);
                    break;
			}
		}

        /// <summary>
        /// The dormer is assigned to a parentsection, 
        /// which points to a parent roof.
        /// The dormer is rebuilt when its roof sends a recalc notification.
        /// </summary>
        /// <param name="eventArgs"></param>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification( eventArgs );

			if (eventArgs.Sender is BaseRoof)
			{
				switch (eventArgs.Description)
				{
					// Only a recalc from a roof triggers a rebuild; the modified event lets
					// dependents discard stale data before editing finishes.
					case BaseObjectEventDescription.RECALC:
					if (this.Rebuild())
					{
						// Inform other objects that are depending on me:
						// Clear the outdated data in the other objects so that
						// it will be updated anew BEFORE the editing is finished.
						FireBaseObjectModifiedEvent( BaseObjectEventDescription.RECALC, null );

						// Removing and reinserting refreshes this dormer in the views with its new
						// solids.
						this.Document.ViewManRemove( this, true );
						this.Document.ViewManInsert( this, true );
					}
					break;
				}
			}
		}

		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();

			Rebuild();
		}

		public override object Clone()
		{
			// Clone gets a new identity, while CloneUndo keeps the GUID so undo can restore the
			// same object.
			BaseDormer obj = new BaseDormer(this);
			obj.objectGuid = Guid.NewGuid();
			return obj;
		}

		public override object CloneUndo()
		{
			BaseDormer obj = new BaseDormer(this);
			return obj;
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.LOWERCASE: return ResourceHelper.GetString("BaseDormer.LowercaseName");
				case TypeNameCase.CAPITALIZED: return ResourceHelper.GetString("BaseDormer.CapitalizedName");
				case TypeNameCase.SINGULAR: return ResourceHelper.GetString("BaseDormer.SingularName");
				default: return base.GetTypeName( nameCase );
			}
		}

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args == null)
				return null;

			args.PageDialog.Text = ResourceHelper.GetString("BaseDormer.DefaultDialogText");
			IList list = AddDialogPages( args );

            // The sections of the parent roof get their parent set before the dialog works on
            // them.
            RoofsectionsSetParent();
 
			args.PageDialog.DataEventHandling = PageEventHandlingType.UNHANDLED;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.UNHANDLED;
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.UNHANDLED;
			return list;
		}

        /// <summary>
        /// Identifies, whether an element that overrides this method,
        /// can be handled by the AECManager via a an event. Currently, only
        /// wallclipping is supported as an event.
        ///
        /// The purpose of this method is to identify a General object
        /// and to avoid degradation of the higher order object.
        /// </summary>
        public override bool IsHandledByAECManagerIntersection()
        {
            return true;
        }

        /// <summary>
        /// Inserts dormer into the selected section when the parent roof is changed.
        /// </summary>
		private void DetermineRoofAndSectionPositions()
		{
			try
			{
				AECRoofElement dormerParent = this.Parent as AECRoofElement;
				AECRoofElement dormerRootCloned = this.ParentRoof as AECRoofElement;

				if (dormerParent == null)
					return;

                // The section index is found in the old roof and reused in the new roof, which
                // assumes both have the same section order. If no section matches, secIndex stays
                // -1 and the indexer throws; the catch then clears ParentSection.
                RoofStyleBaseProperties oldDormerRoof = dormerRootCloned.RoofProps;
				RoofStyleBaseProperties newDormerRoof = dormerParent.RoofProps;

				int secIndex = -1;
				RoofSectionList secs = oldDormerRoof.RoofSections;
				for (int i = 0; i < secs.Count && secIndex < 0; i++)
				{
					RoofSection listSec = secs[i];
					if (ParentSection.Equals( listSec ))
						secIndex = i;
				}

                ParentSection = newDormerRoof.RoofSections[secIndex];
                ParentSection.ParentObject = dormerParent;

				// Once the dormer sits in a section of the real roof, the temporary one-section
				// roof is no longer needed.
				mParentRoofTemporary = null;

				ParentSection.TheDormers.Add( this );
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				ParentSection = null;
			}
		}

		public override void OnNewStoryInserted(BStory story, double offset)
		{
			// The dormer is moved into the new parent roof before the base class handles the new
			// story.
			DetermineRoofAndSectionPositions();
			base.OnNewStoryInserted(story, offset);
		}

		public override bool PrepareForCopying(bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies)
		{
			return base.PrepareForCopying( notifyDereferencedObjects, origs, copies );
		}

		public override bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
		{
			return base.PrepareForPasting( document, foil, copyObjects, pasteObjects );
		}
        
		internal void NotifyPlacementChanged()
		{
			UpdateEmbrasure(ParentSection.ReferenceEdge);
		}

		/// <summary>
		/// After its roof is rebuilt the dormer lies on the foil of the roof it sits in.
		/// </summary>
		internal void ResetObjectFoil()
		{
			BaseRoof roof = ParentSection != null ? ParentSection.ParentObject as BaseRoof : null;
			if (roof != null && roof.Foil != null)
			{
				objectFoil = roof.Foil;
				objectFoilGuid = roof.FoilGuid;
			}
		}

		/// <summary>
		/// Before the dormer's sections go to the roof engine: its three sections are made if missing.
		/// </summary>
		internal void CheckSections()
		{
			DormerProperties.CheckSections();
		}

        /// <summary>
        /// Sets the embrasure of the dormer along the given line.
        /// </summary>
        /// <param name="line"></param>
		private void UpdateEmbrasure(Line3 line)
		{
			DormerProperties.SetReferenceEdges( line );
		}

        /// <summary>
        /// Creats a new roof based on this instance.
        /// </summary>
        /// <param name="props">The RoofStyleBasePropertie for the new roof.</param>
        /// <param name="createVisuMats">Should the visumats be created?</param>
        /// <returns>The new roof as an AECRoofElement</returns>
		public override AECRoofElement NewRoof(RoofStyleBaseProperties props, bool createVisuMats)
		{
			return new BaseDormer( props as DormerBaseProperties );
		}

        /// <summary>
        /// Checks, if there is a roofcrease without a crease reference.
        /// </summary>
        /// <returns>True, if there exists a roofcrease without creasereference. Else, false.</returns>
		private bool RoofCreasesWithNullReferences()
		{
			// Stops at the first crease without a reference; an empty section list gives false.
			bool exception = false;

			foreach (RoofSection sec in DormerProperties.RoofSections)
			{
				foreach (RoofCrease cr in sec.RoofCreases)
				{
					if (cr.CreaseReference == null)
						exception = true;

					if (exception)
						break;
				}

				if (exception)
					break;
			}

			return exception;
		}

		protected override bool CreateSolids()
		{
			return base.CreateSolids();
		}

        /// <summary>
        /// Rebuilds the dormer. Generates solids, to be displayed by a gsa view, displayed on the drawing surface
        /// and to be displayed by an orthgonal drawing, renderd on TLM  and exported to OpenGL.
        /// </summary>
        /// <returns>True, if the dormer is succesfully rebuilt.Else false.</returns>
		public override bool Rebuild()
		{
			bool ret;

			try
			{
				ClearSolidGeometry();

				InitRoofSolids();
				InitMaterials();

                // only called from dormer constructor with a provided dialogdata
                // object. When a dormer is beeing inserted, the check is skipped.
				if (this.IsPreviewObject)
				{
                    // contains an unique instance of dormerProps
                    // if called from constructor, properties are temporary
                    // elements!
					DormerBaseProperties	zert = DormerProperties;

					// A preview object rebuilds against section 0 of the temporary one-section
					// roof, holding only this dormer.
					zert.ParentSection = this.ParentRoofTemporary.RoofProps.RoofSections[0];
					zert.ParentSection.mTheDormers.Clear();
					zert.ParentSection.AddDormer( this );

					BaseRoof realRoof = zert.ParentSection.ParentObject as BaseRoof;

                    // The owner of the section is rebuilt with this dormer in its first section,
                    // and its solids are added to the dormer's own, so the preview shows the roof
                    // with the cut-out.
                    if (realRoof != null)
					{
                        RoofSection     realRoofParentSection = realRoof.RoofProps.RoofSections[0];

                        realRoofParentSection.mTheDormers.Clear();
                        realRoofParentSection.AddDormer(this);

						bool rebuilt = realRoof.Rebuild();
						// Creases without references make solid creation fail, so the rebuild
						// stops here and returns false.
						if (RoofCreasesWithNullReferences())
							return false;

						CreateSolids();

                        foreach (Solid	flatSol in realRoof.Solids)
                        {
                            this.AddSolid(flatSol);
                        }
					}
				}
				else
				{
                    // do not attempt to create the solids, because of 
                    // the error message 
					if (RoofCreasesWithNullReferences())
						return false;

                    UpdateEmbrasure(ParentSection.ReferenceEdge);

					bool b2 = CreateSolids();
				}

				// A rebuild counts as successful only when at least one solid exists.
				ret = solids.Count > 0;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
				ret = false;
			}

			return ret;
		}
		
		public virtual void DocumentInsert(Document doc, BFoil foil)
		{
			doc.Insert(this, foil);

			// The parent roof is removed from and reinserted into the views so it is redrawn with
			// the new dormer.
			doc.ViewManRemove(this.ParentRoof, true);
			doc.ViewManInsert(this.ParentRoof, true);
		}
        
		private Line3 OffsetLine(Line3 line, double thickness)
		{
			if (line == null)
				return null;

			Line3 ret = new Line3( line );
			// The offset normal is the direction rotated 90° in the XY plane; for a line from
			// (0,0) to (1,0) with thickness 0.2 the copy moves by (0,0.1), half the thickness to
			// the left. A zero-length line gives an undefined normal.
			Vector3 vN = Vector3.Normalize( ret.p2 - ret.p1 );
			Vector3 vNorm = new Vector3( -vN.y, vN.x, 0 );

			ret.Translate( vNorm * ( thickness * 0.5 ) );
			return ret;
		}
		
        /// <summary>
        /// Determines the highes point of the dormer.
        /// </summary>
        /// <returns>A double-value in meters representing the highest point of the dormer.</returns>
		internal double DetermineDormerHeight()
		{
			try
			{
				// The sentinel marks "no point found"; with no polygons the height is reported as
				// 0.
				double hMax = -1e99;

				foreach (Poly3 p in this.GetRoofPolygons(this.Roof))
				{
					foreach (Vector3 v in p.Points)
					{
						hMax = Util.Max( hMax, v.z );
					}
				}

				if (hMax < -1e98)
					return 0.0;

				return hMax;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return 0.0;
			}
		}

        /// <summary>
        /// Creates a wall for a given line.
        /// </summary>
        /// <param name="foil">The foil the wall is inserted into.</param>
        /// <param name="line">The line, at which the wall is located.</param>
        /// <param name="section">The section to determine wall specific properties.</param>
        /// <param name="location">The location of the wall..</param>
        /// <param name="insert">Should the wall be inserted into the document?</param>
        /// <returns>The wall as a BaseWall-Instance on success, a null-reference on failure.</returns>
		internal BaseWall CreateWall(BFoil foil, Line3 line, RoofSection section, WallLocation location, bool insert)
		{
			double height = DetermineDormerHeight();
			// A height of about zero is kept as zero; otherwise the level and opening extrusion
			// are added to the roof height.
			if (height > 1e-05)
				height += GetLevelZ() + DefaultOpeningExtrudeFaces;

			Line3		newWallLine = new Line3();
			BasePropertiesCollList props = new BasePropertiesCollList();

			switch (location)
			{
				case WallLocation.Front: 	
                    props.Add(FrontWallProps); 
                    props.Add(FrontWallLayoutProps);
                    newWallLine = OffsetLine(line, FrontWallLayoutProps.Thickness); 
                    break;
				case WallLocation.Left: 		
                    props.Add(LeftWallProps); 
                    props.Add(LeftWallLayoutProps);
                    newWallLine = OffsetLine(line, LeftWallLayoutProps.Thickness); 
                    break;
				case WallLocation.Right: 	
                    props.Add(RightWallProps); 
                    props.Add(RightWallLayoutProps);
                    newWallLine = OffsetLine(line, RightWallLayoutProps.Thickness); 
                    break;
			}  
			
			// The wall runs from the story level up by the computed height.
			double WallZLow		= ParentStory.Level;
			double WallZHigh 	= WallZLow + height;

			BaseWall newWall = new BaseWall(this.Document, ParentStory, newWallLine.p1, newWallLine.p2, WallZLow, WallZHigh, props);
            // The GUID links the section to its wall; the wall property getters and
            // FindWallSection look the wall up by it.
            section.WallInfo.WallGuid = newWall.ObjectGuid;
            

			int addIdx1 = AddChildElement(newWall, false);

			// Side 2 takes material 2 as its inner material, which assumes the wall has at least
			// three sides and three materials.
			newWall.WallSides[2].Segments[0].SetInnerMat( newWall.Props.Materials[2] as AECMaterial);
			
			if (insert)
                this.Document.Insert(newWall, foil, Document.UndoMode.CreateItem);

			return newWall;
		}

        /// <summary>
        /// Returns a plane through the point of the roof polygons that is farest away
        /// from the reference edge of the parent section, with the normal vector
        /// perpendicular to that edge.
        /// </summary>
        /// <returns>The back plane, or null if it can't be determined.</returns>
        protected PlanePN GetBackPlane()
        {
            try
            {
                // get plane of parent roof
                Poly3List polys = GetBasePolygon(this.Roof, 0);
                // When no hole outline is found in the roof, all roof polygons are used instead.
                if (polys == null)
                {
                    polys = GetRoofPolygons(this.Roof);
                    if (polys == null || polys.Count < 1)
                        return null;
                }

                // get farest point of roof
                Line3 sectLine = ParentSection.ReferenceEdge;
                Matrix34 mat = Matrix34.FromTwoPoints(sectLine.p1, sectLine.p2);
                double maxDist = double.MinValue;
                Vector3 farestPoint = null;

                foreach (Poly3 p in polys)
                    foreach (Vector3 v in p.Points)
                    {
                        double d = sectLine.GetDistanceTo(v); 
                        if (d > maxDist)
                        {
                            maxDist = d;
                            farestPoint = v;
                        }
                    }

                // The back plane passes through the point farthest from the reference edge, with
                // the normal perpendicular to the edge in the XY plane. If every point lies on the
                // edge line, no plane is returned.
                if (maxDist > 0)
                {
                    // plane
                    Vector3 v = sectLine.p2 - sectLine.p1;
                    Vector3 normal = Vector3.Normalize ( new Vector3(-v.y, v.x, 0) ); 
                    return new PlanePN(new Vector3(farestPoint), normal);
                }
                else
                    return null;

            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
                return null;
            }
        }

		/// <summary>
		/// Get walls in the hooks of the dormer.
		/// </summary>
		/// <returns></returns>
		private List<BaseWall> GetWalls()
		{
			try
			{
				List<BaseWall> ret = new List<BaseWall>();

				DormerBaseProperties props = DormerProperties;

                PlanePN bPlane = this.GetBackPlane();

				foreach (IBaseObject obj in this.FindChildren(typeof(BaseWall), false))
				{
					BaseWall wal = (BaseWall) obj;

					Line3 line = GetWallAxis(wal, bPlane);

					if (line != null)
					{
						// The centre line of each wall is reset to the axis computed from the
						// current shape, and walls with no matching section are left out.
						wal.CenterLine.CopyValuesFrom( line );
						ret.Add( wal );
					}
				}

				return ret;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return null;
			}
		}

        public void PlaceWalls(BFoil foil, bool insert)
        {
            try
            {
                PlanePN bPlane = this.GetBackPlane();
                // Left, right and front walls are created only when their section asks for one and
                // its axis can be computed.
                if (DormerProperties.SecLeft.WallInfo.Create)
                {
                    Line3 line = DormerProperties.Shaping.GetLeftWallLine(bPlane);
                    if (line != null)
                    {
                        CreateWall(foil, line, DormerProperties.SecLeft, WallLocation.Left, insert);
                    }
                }

                if (DormerProperties.SecRight.WallInfo.Create)
                {
                    Line3 line = DormerProperties.Shaping.GetRightWallLine(bPlane);
                    if (line != null)
                    {
                        CreateWall(foil, line, DormerProperties.SecRight, WallLocation.Right, insert);
                    }
                }

                if (DormerProperties.SecFront.WallInfo.Create)
                {
                    Line3 line = DormerProperties.Shaping.GetFrontWallLine(bPlane);
                    if (line != null)
                        CreateWall(foil, line, DormerProperties.SecFront, WallLocation.Front, insert);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
            }
        }

        public void PlaceWalls(BFoil foil)
        {
            this.PlaceWalls(foil, true);
        }

        /// <summary>
        /// Looks for a roofsection, found by a given wall, the given wall is
        ///  a wall of.
        /// </summary>
        /// <param name="wall">The wall that we try to find the roofsection.</param>
        /// <returns>The roofsection for the walll.Else null</returns>
        private RoofSection FindWallSection(BaseWall wall)
        {
            // find section of the dormer wall
            foreach (RoofSection section in RoofProps.RoofSections)
            {
                if (section.WallInfo != null)
                {
                    if (section.WallInfo.WallGuid == wall.ObjectGuid)
                        return section;
                }
            }

            return null;
        }

		/// <summary>
		/// Check whether dormer is embedded in the wall top.
		/// </summary>
		public bool TestWallClipBottom(BaseWall wall)
		{
			// check if dormer is embedded in the wall
			bool found = false;
			foreach (AECElement elem in Children)
			{
				if (elem is BaseWall)
				{
					if (elem.Equals(wall))
					{
						found = true;
						break;
					}
				}
			}

			if (found)
			{
				RoofSection section = FindWallSection(wall);
				if (section != null)
				{
					// The dormer is treated as embedded in the wall top only when the wall is one
					// of its children and its section rests on the rafters.
					if (section.WallInfo.SupportingPointType == eSupportingPoint.OnRafters)
						return true;
				}
			}

			return false;
		}

		public virtual AECElement GetSectionElement( RoofSection parentSection )
		{
			return null;
		}

        /// <summary>
        /// Inserts this instance into the passed roofsection.
        /// </summary>
        /// <param name="roofSection">The roofsection, this instance of dormer should be inserted into.</param>
        /// <returns>True, if the dormer is succesfully inserted into the roofsection.</returns>
		public virtual bool InsertIntoRoof( AECElement roofSection )
		{
			return false;
		}

		/// <summary>
		/// Inserts this instance into the passed roofsection.
		/// </summary>
		/// <param name="parentSection">The roofsection, this instance of dormer should be inserted into.</param>
		/// <param name="addChild">Should the dormer be registered as a child of the parent roof?</param>
		/// <returns>True, if the dormer is succesfully inserted into the roofsection.</returns>
		public virtual bool InsertIntoRoof( RoofSection parentSection, bool addChild )
		{
			try
			{
				BaseRoof	aecRoofElement = parentSection.ParentObject as BaseRoof;
				if (aecRoofElement == null)
					return false;                                      

				RoofStyleProperties props = aecRoofElement.RoofProps as RoofStyleProperties;

				// Dormer inserted
				ParentSection = parentSection;

                // If the dormer is already registered, only the roof is recomputed and the dormer
                // is not added a second time.
                if (ParentSection.mTheDormers.Contains(this))
                {
                    props.CopyValuesTo(aecRoofElement.Roof);

                    bool ret = aecRoofElement.Roof.ComputeRoof();

                    return ret;
                }
				ParentSection.mTheDormers.Add( this );

				// Adapt the original clone from the suppressed new roof, to fit the one in the roof aec
				// Do this by copying the properties once again.
				props.CopyValuesTo( aecRoofElement.Roof );

				// Update the parent objects of the sections
				ParentRoof.RoofsectionsSetParent();
					
				if (addChild)
				{
					// Register the dormer (which is an IAECElement in the RoofElements) at the AEC root
					int addIdx = ParentRoof.AddChildElement( this, false );
				}

				// We assume, that rebuild was successful
				return true;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return false;
			}
		}

		public bool RemoveFromRoof()
		{
			try
			{
				ParentSection.mTheDormers.Remove( this );

				return true;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return false;
			}
		}

		protected Line3 GetWallAxis( BaseWall wall, PlanePN backPlane)
		{
			try
			{
				foreach (RoofSection sec in DormerProperties.RoofSections)
				{
					if (sec.WallInfo != null)
					{
						if (sec.WallInfo.Create)
						{
							if (sec.WallInfo.WallGuid == wall.ObjectGuid)
							{
								Line3	l = null;

								// The left, right and front sections each take their axis from the
								// shaping against the back plane; any other section uses its
								// reference edge.
								if (DormerProperties.SecLeft.Equals(sec))
									l = DormerProperties.Shaping.GetLeftWallLine(backPlane);
								else if (DormerProperties.SecRight.Equals(sec))
									l = DormerProperties.Shaping.GetRightWallLine(backPlane);
								else if (DormerProperties.SecFront.Equals(sec))
									l = DormerProperties.Shaping.GetFrontWallLine(backPlane);
								else
									l = sec.ReferenceEdge;

								return OffsetLine(l, wall.Thickness);
							}
						}
					}
				}

				return null;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return null;
			}					
		}
        
        /// <summary>
        /// Keeps only the collars whose end points both lie at least the thickness
        /// of the front wall away from the reference edge of the dormer.
        /// Remark: don't exclude parallel collars. They intersect the roof and 
        ///         require clipping.
        /// </summary>
        /// <param name="collars"></param>
        public override void ClearOutsideCollars(ref RayXYZArray collars)
        {
            if( (this.RoofProps as DormerBaseProperties) == null )
                return;

            // Only the first section is looked at. The overlap is zero when no front wall layout
            // is found, and then no collar is dropped.
            RoofSection	scn = this.RoofProps.RoofSections[0];

            if (scn == null)
                return;
            
            Line2	scnline = new Line2( scn.ReferenceEdge );
            
            double overlap = 0;
            if (FrontWallLayoutProps != null)
                overlap = FrontWallLayoutProps.Thickness;

            RayXYZArray toBeDeleted = new RayXYZArray();
            foreach (RayXYZ ray in collars.Rays)
            {
                // Collars with an end closer than the front wall thickness to the edge are
                // dropped; despite the name, the list being kept holds the remaining collars.
                if (scnline.GetDistanceTo( new Vector2( ray.Org)) < overlap)
                    continue;

                if (scnline.GetDistanceTo(new Vector2(ray.End)) < overlap)
                    continue;

                toBeDeleted.Add(ray);
            }

            collars = toBeDeleted;
        }

        /// <summary>
        /// Clips purlins on dormers and on dormer walls.
        /// </summary>
        /// <param name="purlins">The parent roof's purlins.</param>
        public override void ClippPurlins(RayXYZArray purlins)
        {
            DormerBaseProperties	p = this.RoofProps as DormerBaseProperties;

            if (p == null)
                return;

            // Purlins are clipped only for dormers that have a front section.
            if (DormerProperties.SecFront == null) 
                return; // Only for wallcreationsections !

            Line2List lines = new Line2List();
            lines.Add( new Line2( DormerProperties.SecFront.ReferenceEdge ) );

            // The side lines come from the shape against the back plane; without a plane the
            // reference edges of the side sections are used.
            PlanePN bPlane = GetBackPlane();
            if (bPlane != null)
            {
                Line3 lT = p.Shaping.GetLeftWallLine(bPlane);
                if (lT != null)
                    lines.Add( new Line2( lT ) );

                Line3 lU = p.Shaping.GetRightWallLine(bPlane);
                if (lU != null)
                    lines.Add( new Line2( lU ) );
            }
            else
            {
                // Use initial dormer positioning
                if (p.SecLeft != null)
                    lines.Add( new Line2( p.SecLeft.ReferenceEdge ) );

                if (p.SecRight != null)
                    lines.Add( new Line2( p.SecRight.ReferenceEdge ) );
            }
            ClippPurlins( lines, purlins ); 
        }

		public Solid CreateInverseDormerSolid(Poly3List groundPolys, GarmeZoStyle roofLayer, int matID)
		{
			try
			{
				if (groundPolys == null)
					return null;

				Solid slRoof = CreateInverseRoofSolid( true, roofLayer, eRoofSolidDormerType.onlyDormers, matID, matID );

				if (slRoof == null)
					return null;

				// The sweep is the full height of the roof layer plus 1, so the swept ground
				// polygons pass through the whole roof.
				Vector3		vDir = new Vector3( 0, 0, roofLayer.Max.z - roofLayer.Min.z + 1 );

				Solid		slSweep = new Solid();
				
				foreach (Poly3 p3 in groundPolys)
				{
					Solid		sl = new Solid();
					sl.Sweep( p3, vDir );

					slSweep.Union( sl );
				}

				// The result is the volume above the ground polygons that the inverse dormer solid
				// does not cover.
				slSweep.Difference( slRoof );

				return slSweep;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return null;
			}
		}



		internal Poly3ExList DetermineExclusionPolys()
		{
			try
			{
                return null;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return null;
			}
		}
        
		internal RoofSectionList DetermineDormerRoofSections()
		{
			try
			{
				DormerBaseProperties	dormerProps = this.DormerProperties;

				RoofSectionList		rsEarth = new RoofSectionList();

				// The three sections are reparented to this dormer so later lookups from a section
				// lead back to it.
				dormerProps.SecFront.ParentObject = this;

				dormerProps.SecLeft.ParentObject = this;

				dormerProps.SecRight.ParentObject = this;

				rsEarth.Add( dormerProps.SecFront );
				rsEarth.Add( dormerProps.SecLeft );
				rsEarth.Add( dormerProps.SecRight );

				return rsEarth;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
				return null;
			}
		}

		public virtual void CopyValuesToGarmeZo(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
		{					
			try
			{
				DormerBaseProperties	dormerProps = this.DormerProperties;
				dormerProps.Shaping.AddSectionsToStyle( parentSection, destination, dormerIndex );

				if (dormerProps.EavesBreak)
				{
					Line2		line2 = new Line2( dormerProps.SecFront.ReferenceEdge );

					// Edges of 1 mm or less are ignored.
					if (line2.Length > 0.001)
					{
						Vector2		vUnit = (line2.p2 - line2.p1) * (1 / line2.Length);
						// The break polygon extends 10 units to the right of the edge direction.
						Vector2		vNorm = new Vector2( -vUnit.y, vUnit.x ) * -10.0;
						// The edge is shortened by the side overhang at both ends, keeping its
						// middle. With length 3 and overhang 0.5 the kept part is 2, one unit
						// either side of the middle.
						double		sideOverhangShortened = line2.Length - 2 * dormerProps.SideOverhang;

						if (sideOverhangShortened > 0.001)
						{
							Vector2		vMiddle = (line2.p1 + line2.p2) * 0.5;
							Vector2		vShortUnit = vUnit * (0.5 * sideOverhangShortened);

							line2.p1 = vMiddle - vShortUnit; 
							line2.p2 = vMiddle + vShortUnit;

							Poly2		p2nd = new Poly2();
							p2nd.AddPoint( line2.p2 );
							p2nd.AddPoint( line2.p1 );
							p2nd.AddPoint( line2.p1 + vNorm );
							p2nd.AddPoint( line2.p2 + vNorm );

							parentSection.AddEavesBreak( p2nd );
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
			}
		}

        public Poly3List GetBasePolygon(GarmeZoStyle roofLayer, double defaultZ)
        {
            try
            {
                Poly3List polys = new Poly3List();

                if (ParentSection != null)
                {
                    Poly3List wholePolys = new Poly3List();

                    foreach (GarmeZoSurface surf in GetRoofPolygons(roofLayer))
                    {
                        Poly3 wholePoly = null;

                        // look for waterline - skip walls
                        foreach (GarmeZoEdge edge in surf.Points)
                        {
                            GarmeZoEdgeInfo info = edge.Info;
                            if (info != null)
                            {
                                if (info.NeighbourSurface != null)
                                {
                                    if (info.NeighbourSurface.IsHole)
                                    {
                                        GarmeZoSurface neighbour = info.NeighbourSurface;
                                        // Each hole surface is used once, and only the first hole
                                        // with non-zero area on a surface becomes its base
                                        // polygon.
                                        if (wholePolys.IndexOf(neighbour) < 0)
                                        {
                                            wholePolys.Add(neighbour);

                                            Poly2 p2 = new Poly2();
                                            foreach (Vector3 vec3 in neighbour.Points)
                                                p2.Points.Add(new Vector2(vec3.x, vec3.y));

                                            p2.RemoveDuplicates();
                                            p2.RemoveUnnecessaryPoints();

                                            double area = p2.Area;
                                            if (Math.Abs(area) > 0.001)
                                            {
                                                wholePoly = new Poly3(p2, defaultZ);
                                                // Outlines with negative area are reversed, so every
                                                // returned polygon has the same orientation.
                                                if (area < -0.0001)
                                                    wholePoly.Revert();

                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        if (wholePoly != null)
                            polys.Add(wholePoly);
                    }

                    if (polys.Count > 0)
                        return polys;
                }
                return null;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
                return null;
            }
        }
		#endregion
    
		//================================================================================
		#region Properties
		public RoofSection ParentSection
		{

			get { return DormerProperties.ParentSection; }
			set { DormerProperties.ParentSection = value; }
		}

		public override BStory ParentStory
		{
			get
			{
				try
				{
					// The story is taken from the parent roof first, then from the foil, then from
					// the stored foil GUID; any exception yields null.
					BaseRoof aecRoof		= this.ParentSection.ParentObject as BaseRoof;

					if (aecRoof != null && aecRoof.ParentStory != null)
						return aecRoof.ParentStory;

					if (this.Document == null)
						return null;
                    
                    BFoil foil = Foil;
					if (foil != null)
						return AECManager.GetStoryFromFoil( this.Document, foil );

                    return AECManager.GetStoryFromFoil(this.Document, objectFoilGuid);

                }
				catch
				{
					return null;
				}
			}
			set
			{
				try
				{
					BaseRoof aecRoof = this.ParentSection.ParentObject as BaseRoof;
					if (aecRoof != null)
						aecRoof.ParentStory = value;
				}
				catch
				{
				}
			}
		}

        /// <summary>
        /// Returns the roof style of the parent roof.
        /// </summary>
		public override GarmeZoStyle Roof
		{
			get
			{
				// Throws when there is no parent section or its parent is not a BaseRoof.
				return (this.ParentSection.ParentObject as BaseRoof).Roof;				
			}
		}

		public override GarmeZoStyle RoofCladdingTop
		{
			get
			{
				return (this.ParentSection.ParentObject as BaseRoof).RoofCladdingTop;				
			}
			set
			{
				(this.ParentSection.ParentObject as BaseRoof).RoofCladdingTop = value;
			}
		}

		public override GarmeZoStyle RoofCladdingBottom
		{
			get
			{
				return (this.ParentSection.ParentObject as BaseRoof).RoofCladdingBottom;
			}
			set
			{
				(this.ParentSection.ParentObject as BaseRoof).RoofCladdingBottom = value;
			}
		}

        /// <summary>
        /// Gets the properties of the front wall.
        /// </summary>
		public BaseWallProperties FrontWallProps
		{
			get 
			{
				// look whether section has wall info
				BaseWall wall = this.Document.FindBaseObjectByGuid(DormerProperties.SecFront.WallInfo.WallGuid) as BaseWall;
				if (wall != null)
					return wall.Props;

				foreach (BaseProperties wallProp in this.wallProps)
				{
					if (wallProp is BaseWallProperties)
					{
						if (wallProp.BaseObjectSubType == 0)
							return wallProp as BaseWallProperties;
					}
				}

				return null;
			}
		}

		public BaseWallProperties LeftWallProps
		{
			get 
			{
				BaseWall wall = this.Document.FindBaseObjectByGuid(DormerProperties.SecLeft.WallInfo.WallGuid) as BaseWall;
				if (wall != null)
					return wall.Props;

				foreach (BaseProperties wallProp in this.wallProps)
				{
					if (wallProp is BaseWallProperties)
					{
						if (wallProp.BaseObjectSubType == 1)
							return wallProp as BaseWallProperties;
					}
				}

				return null;
			}
		}

        /// <summary>
        /// Gets the properties of the right wall.
        /// </summary>
		public BaseWallProperties RightWallProps
		{
			get 
			{
				BaseWall wall = this.Document.FindBaseObjectByGuid(DormerProperties.SecRight.WallInfo.WallGuid) as BaseWall;
				if (wall != null)
					return wall.Props;

				foreach (BaseProperties wallProp in this.wallProps)
				{
					if (wallProp is BaseWallProperties)
					{
						if (wallProp.BaseObjectSubType == 2)
							return wallProp as BaseWallProperties;
					}
				}

				return null;
			}
		}

		private void SetWallLayoutProps( int idx, BaseLayoutProperties value )
		{			
			BaseProperties propSet = null;
			foreach (BaseProperties layoutProp in this.layoutProps)
			{
				if (layoutProp is BaseLayoutProperties)
				{
					if (layoutProp.BaseObjectSubType == idx)
					{
						propSet = layoutProp;
						break;
					}
				}
			}

			// A missing layout property set is created with the same subtype index, so the getters
			// find it afterwards.
			if (propSet == null)
			{
				propSet = new BaseLayoutProperties( typeof(BaseDormer), idx, true );
				this.layoutProps.Add( propSet );
			}

			(propSet as CyDialogData).CopyValuesFrom( value );
		}

		public virtual BaseLayoutProperties FrontWallLayoutProps
		{
			get 
			{
				try
				{
					if (this.Document == null)
						return null;

					// if real wall exists, return wall's props
					BaseWall wall = this.Document.FindBaseObjectByGuid(DormerProperties.SecFront.WallInfo.WallGuid) as BaseWall;
					if (wall != null)
						return wall.LayoutProps;

					foreach (BaseProperties wallProp in this.layoutProps)
					{
						if (wallProp is BaseLayoutProperties)
						{
							if (wallProp.BaseObjectSubType == 0)
								return wallProp as BaseLayoutProperties;
						}
					}
				}
				catch {}
				return null;
			}
			set
			{
				this.SetWallLayoutProps( 0, value );
			}
		}

		public virtual BaseLayoutProperties LeftWallLayoutProps
		{
			get 
			{
				try
				{
					BaseWall wall = this.Document.FindBaseObjectByGuid(DormerProperties.SecLeft.WallInfo.WallGuid) as BaseWall;
					if (wall != null)
						return wall.LayoutProps;

					foreach (BaseProperties wallProp in this.layoutProps)
					{
						if (wallProp is BaseLayoutProperties)
						{
							if (wallProp.BaseObjectSubType == 1)
								return wallProp as BaseLayoutProperties;
						}
					}
				}
				catch {}
				return null;
			}
			set
			{
				this.SetWallLayoutProps( 1, value );
			}
		}

		public virtual BaseLayoutProperties RightWallLayoutProps
		{
			get 
			{
				try
				{
					BaseWall wall = this.Document.FindBaseObjectByGuid(DormerProperties.SecRight.WallInfo.WallGuid) as BaseWall;
					if (wall != null)
						return wall.LayoutProps;

					foreach (BaseProperties wallProp in this.layoutProps)
					{
						if (wallProp is BaseLayoutProperties)
						{
							if (wallProp.BaseObjectSubType == 2)
								return wallProp as BaseLayoutProperties;
						}
					}
				}
				catch{}
				return null;
			}
			set
			{
				this.SetWallLayoutProps( 2, value );
			}
		}
		#endregion

        #region Roof references
        /// <summary>
        /// Gets the parent roof of this dormer. The parent roof is determined by checking
        /// the parent section of this dormer.
        /// 
        /// </summary>
        public override AECRoofElement ParentRoof
        {
            get
            {
                try
                {
                    return ParentSection.ParentObject as AECRoofElement;
                }
                catch
                {
                    return null;
                }
            }
        }

		public BaseRoof ParentRoofTemporary
		{
			get { return mParentRoofTemporary; }
		}
        #endregion

        #region Dormer properties
        public virtual DormerBaseProperties DormerProperties
		{
			get
			{
				// The first DormerBaseProperties in objectProps is used; without one this returns
				// null and most members throw.
				foreach (BaseProperties prop in this.objectProps)
				{
					if (prop is DormerBaseProperties)
						return prop as DormerBaseProperties;
				}

				return null;
			}
		}

        public override RoofStyleBaseProperties RoofProps
        {
            get { return objectProps.GetTypedObject(typeof(DormerBaseProperties)) as RoofStyleBaseProperties; }
        }

        public Vector2 LocalPosition
        {
            get { return DormerProperties.LocalPosition; }
            set { DormerProperties.LocalPosition = value; }
        }
        #endregion
    }
}
