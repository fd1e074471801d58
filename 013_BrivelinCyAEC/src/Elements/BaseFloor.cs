/*
 * Models a floor slab that sits inside a room on a story. Its outline is the floor properties'
 * polygon, and its solids are one prism per layout layer, stacked downward from the top surface.
 * The document constructor copies the matching property sets and places the transformation at the
 * first contour point, at the foil's working-plane height, before building geometry.
 * ConstructSolidGeometry is the one rebuild path: it clears the solids, builds the layered prisms,
 * cuts openings and rebuilds the separate HullSolid. Dialog, room and opening events reuse that
 * rebuild, and area and volume queries build geometry on demand before reading solids or their
 * face polygons. The room link is written as a Guid on serialization and resolved again after
 * loading.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Quantities;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Floor;
using Brivelin.CyAEC.Elements.Energy.Enev;
using Brivelin.CyAEC.Model;
using Brivelin.MeltaBex.Public;
using WindingRule = Brivelin.CyMath.Util.WindingRule;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// Defines the physical hull geometry of a single floor of a story.
	/// </summary>
	[Serializable]
	public class BaseFloor:AECElement,ICyDialogFellowObject,IAreaProvider,IVolumeProvider
	{
		/// <summary>
		/// The room this floor belongs to. Move forwards translations to it, the tooltip shows its
		/// name, and ReAttachReferences chooses it again by geometry.
		/// </summary>
		private BRoom room;
		/// <summary>
		/// Room Guid read during deserialization and resolved to room in OnReconstructReferences;
		/// Guid.Empty means the floor has no room.
		/// </summary>
		private readonly Guid roomGuid;
		private ICyDialogObject parentDialogObject;
		/// <summary>
		/// Single prism swept from the contour by Thickness, kept apart from the per-layer solids;
		/// ConstructHull replaces it and HullSolid builds it lazily.
		/// </summary>
		private Solid hullSolid;

        public BaseFloor(Document doc, BFoil foil,IAECModelNode parentNode,Poly2 contour,IList propsList):base(doc)
        {
            Type objType = typeof(BaseFloor);
         
            // Only property sets whose BaseObjectType is BaseFloor and whose sub type is
            // BaseFloorProps are taken. Each one is cloned, so this floor does not share the
            // caller's instance.
            foreach(object obj in propsList)
            {
                BaseProperties objProps = obj as BaseProperties;

                if(objProps != null)
                {
                    if(objProps.BaseObjectType == objType)
                    {
                        switch(objProps.BaseObjectSubType)
                        {
                            case BaseObjectSubType.BaseFloorProps:
                               
                                    objectProps.Add((BaseProperties)((CyDialogData)objProps).Clone());
                             
                                break;
                        }
                    }
                }
                
            }

            //Copy data from parent node
			room=parentNode as BRoom;
			
			//Adjust layout from parent node:
			BStory myStory=room.Parent as BStory;
			
			// When the room's parent is a story, the story's floor height preset becomes both the
			// layout thickness and FloorProps.Thickness, so the layered solids and the hull get
			// the same height.
			if(myStory != null)
			{
			    if(Layout != null)
			    {
					Layout.AdjustLayout(myStory.Props.FloorHeightPreset);
			    }
				
				this.FloorProps.Thickness = myStory.Props.FloorHeightPreset;
			}
			
			//Add reference, so where this rooms physical size and position changes, we know about it.
			this.AddReferenceTo(room);

            //Setup geometry and lookup:
			transformation.Reset();

			// The origin takes x and y from the first contour point and z from the foil's working
			// plane, so the contour must have at least one point. ConstructPlainHull later reads
			// this z to find the slab's top.
			Vector3 pos=new Vector3(contour.Points[0]);
			pos.z=foil.WorkingPlane.PlanePoint.z;

			transformation.Move(pos);
			
			// The contour is copied by value into FloorProps.Polygon, then set counter-clockwise
			// and reduced before any geometry is built from it.
			this.Contour.CopyValuesFrom(contour);
            this.Contour.Winding = WindingRule.CounterClockwise;
            this.Contour.RemoveUnnecessaryPoints();
            
			// ConstructPlainHull reads FloorProps.Materials[0].VisuMaterialIndex, so the floor and
			// layout materials are prepared before the solid is constructed below.
			this.FloorProps.Materials.CloneOrInstantiateVisuMaterials();
			this.FloorProps.Materials.UpdateVisuMaterials(visualizationMaterials);
			this.Layout.Materials.CloneOrInstantiateVisuMaterials();
            
			// Set to floor drawing priority to assure correct drawing from a 2D perspective projection
			this.drawingPriority = AECManager.floorDrawingPriority;

            //Construct solid:
            this.ConstructSolidGeometry();
        }
		

		/// <summary>
        /// Floor Type Create Default Constructor
        /// </summary>
	    public BaseFloor(IList propsList): base((Brivelin.CyCore.Document)null)
	    {
            Type objType = typeof(BaseFloor);

            //Set Properties
            foreach(object obj in propsList)
            {
                BaseProperties objProps = obj as BaseProperties;

                if(objProps != null)
                {
                    if(objProps.BaseObjectType == objType)
                    {
                        switch(objProps.BaseObjectSubType)
                        {
                            case BaseObjectSubType.BaseFloorProps:
                                // Unlike the document constructor, the property set is added
                                // without cloning, and no contour or transformation is set, so
                                // geometry comes from whatever polygon the properties already
                                // hold.
                                objectProps.Add(objProps);
                                break;
                        }
                    }
                }
            }

	        //Update Visualization Materials
            FloorProps.Materials.InstantiateVisuMaterials(true);
            FloorProps.Material.UpdateVisuMaterials(visualizationMaterials);
            
            //Construct solid:
            ConstructSolidGeometry();		        
	    }
		
		/// <summary>
        /// Floor Type Clone or Copy Constructor
        /// </summary>
	    public BaseFloor(BaseFloor source):base(source)
	    {
			// The copy shares the source's room and parent dialog object references; everything
			// else comes from the base copy constructor.
			this.room = source.Room;
			this.parentDialogObject=source.parentDialogObject;
        }
		
		// De-serialization Constructor
		protected BaseFloor(SerializationInfo info,StreamingContext context):base(info,context)
		{
            // Only the room Guid is read here, under the same key GetObjectData writes; the room
            // object is looked up later in OnReconstructReferences.
            roomGuid = (Guid)info.GetValue(A.PP.L(42779),typeof(Guid));
		}

		/// <summary>
		/// Hatch fill shared by all floors for top-view drawing when UseMaterialFillProps is off.
		/// </summary>
		private static readonly FillProperties DefaultFill = CreateDefaultFill();

		/// <summary>
		/// Reconnects references to other objects with the correct memory instance (after de-serialization)
		/// </summary>
		public override void ReAttachReferences()
		{
			// Referenced Guids are resolved in the document, and Guids that find nothing are
			// skipped. Non-room objects are re-attached, and every room reference is dropped, so
			// the room is then chosen again by geometry below.
			BaseObjectCollList roomList=new BaseObjectCollList();
			BaseObjectCollList otherList=new BaseObjectCollList();
			
			//Collect objects 
			foreach(Guid oldGuid in this.ReferencedGuids)
			{
				BaseObject myTempObject=this.Document.FindBaseObjectByGuid(oldGuid) as BaseObject;
				
				if(myTempObject != null)
				{
					BRoom myRoom=myTempObject as BRoom;
					
					if(myRoom == null)
					{
						otherList.Add(myTempObject);
					}else{
						roomList.Add(myRoom);
					}
				}
			}
			
			//Reconnect all relevant objects:
			foreach(BaseObject tempObject in otherList)
			{
				this.ReAttachReferenceTo(tempObject);
			}
			
			//remove old objects:
			foreach(BRoom tempObject in roomList)
			{
				this.RemoveReferenceTo(tempObject);
			}
			
			//set neighbor from reconnected object:
			BStory neighborStory=AECManager.GetStoryFromFoil(this.Document,this.Foil);
            
			// With no story for the foil, the method returns with the old room references already
			// removed and no new one added.
			if(neighborStory == null)return;
			
			foreach(BRoom tempRoom in neighborStory.Rooms)
			{
				// A room fits only if every floor contour point lies inside its contour. For a
				// floor with corners (0,0), (4,0) and (4,3), one corner outside the room sets
				// pointsFit false and the next room is tried; the first room that fits is taken.
				bool pointsFit=true;
			
				foreach(Vector2 tempPoint in this.Contour.Points)
				{
					if(!tempRoom.Contour.IsPointInside(tempPoint,true,true))
					{
						pointsFit=false;
						break;
					}
				}
				
				if(pointsFit)
				{
					this.room=tempRoom;
					this.AddReferenceTo(tempRoom);
				    return;
				}
			}
		}
		
		public override bool IsMutableBy(Modifications modification)
	    {
	        // Returns true when the flags include TRANSLATED or ROTATED, whatever other flags are
	        // also set; any other combination returns false.
	        if(FlagSet.AnyFlagsSet(modification,
	                               Modifications.TRANSLATED|
	                               Modifications.ROTATED))
	        {
	            return true;
	        }
	        
	        return false;
	    }
		
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            // Material visualization entries are refreshed before any rebuild, so new solids pick
            // up materials changed in the dialog.
            foreach(AECMaterial tempMaterial in FloorProps.Materials)
            {
                tempMaterial.UpdateVisuMaterials(this.visualizationMaterials);
            }


            //position own level and position
            if(this.Foil != null)
            {
                // x and y of the current translation are kept, and z becomes the working-plane
                // height plus FloorProps.Level. For example, a plane at 3.0 with level 0.1 gives z
                // = 3.1. Reset also drops any rotation.
                Vector3 pos=transformation.ExtractTranslate();
                transformation.Reset();
                pos.z=this.Foil.WorkingPlane.PlanePoint.z+ FloorProps.Level;
                transformation.Move(pos);
            }
            
			// Without event details the solids and the visualization are fully rebuilt. With
			// details, Appearance, ShowState and Info only refresh the visualization, Data
			// rebuilds everything, and other reasons stop after the material and position update.
			if(eventArgs==null || eventArgs.EventArgs == null)
			{
				this.ConstructSolidGeometry();
				this.visualizationObject=this.CreateVisualizationObject();
				return;
			}
            
			switch(eventArgs.EventArgs.Reason)
			{
				case DialogChangeReason.Appearance:
				case DialogChangeReason.ShowState:
				case DialogChangeReason.Info:
					UpdateVisualizationObject();
					break;
				case DialogChangeReason.Data:
					this.ConstructSolidGeometry();
					this.visualizationObject=this.CreateVisualizationObject();
					break;
			}
        }
		
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			base.UpdateModified(eventArgs);
			
			// Only an Added event does work here, and only when the floor's story has an adjacent
			// story. Holes on that story's foils are then collected as openings of this floor.
			if(eventArgs.Description == BaseObjectEventDescription.Added)
			{
				BStory babyStory=AECManager.GetStoryFromFoil(this.Document,this.Foil);
				
				if(babyStory != null)
				{
					BStory daddyStory=babyStory.Building.GetAdjacentStory(babyStory,false);
					
					if(daddyStory != null)
					{
						//Remove this own object:
						this.Document.ViewManRemove(this,false);
						
						//find all openings in daddy stories that fit with own story:
						foreach(object temp in daddyStory.Foils.BaseObjectList)
						{
							// The floor is out of the view managers during this loop and is
							// inserted again after all fitting holes are cut.
							BFoil foil=temp as BFoil;
							
							if(foil != null)
							{
								foreach(object obj in foil.BaseObjectList)
								{
									BaseHole hole=obj as BaseHole;
								
									if(hole != null)
									{
										// Only the x and y of the hole's translation are tested,
										// so the hole's height does not matter and only its
										// reference point, not its outline, must lie inside the
										// contour.
										Vector3 pos=hole.Transformation.ExtractTranslate();
										
										if(this.Contour.IsPointInside(new Vector2(pos),true,true))
										{
											//Add opening and update visualization:
								            int fp=this.AddOpening(hole);
								            this.CutOutOpening(hole);
										}
									}
								}
							}
						}

						//re-insert own:
						this.Document.ViewManInsert(this,false);
					}
				}
			}
		}

		/// <summary>
		/// The room moves first, then the base transformation. The contour is shifted separately
		/// because it lives in FloorProps and does not follow the transformation; only x and y
		/// reach it.
		/// </summary>
		public override void Move(Vector3 translation,bool createUndoEntry)
		{
			if(this.room != null)
			{
				this.room.Move(translation,createUndoEntry);
			}
			
			base.Move(translation,createUndoEntry);
			
			this.Contour.Translate(translation.x,translation.y);
		}
		
	    public override void Insert2DRep(ViewMan2D viewMan)
	    {
			BaseFloorProperties props=this.FloorProps;
			
			// Without floor properties nothing is drawn in any view.
			if(props==null)return;
			
	        if(viewMan is ViewManTopView)
	        {
	            // With material fill, the upward face polygon of the solids is drawn if one
	            // exists; otherwise the plain contour is drawn with the material's fill style.
	            if(props.UseMaterialFillProps)
	            {
					Poly3Ex poly3Ex=this.ContourEx;
					
					if(poly3Ex != null)
						viewMan.InsertPoly3Ex(this,poly3Ex,props.LineProps,props.Material.FillStyle,V2DObjectBehaviorFlags.BlockSelect|V2DObjectBehaviorFlags.BlockHighlight|V2DObjectBehaviorFlags.UseOffset);
					else
						viewMan.InsertPoly2(this,Contour,props.LineProps,props.Material.FillStyle,V2DObjectBehaviorFlags.BlockSelect|V2DObjectBehaviorFlags.BlockHighlight|V2DObjectBehaviorFlags.UseOffset);	
				}
	            else
	            {
	            	// Without material fill, the plain contour is drawn with the shared hatch and
	            	// the texture-as-fill flag.
	            	viewMan.InsertPoly2(this,this.Contour,props.LineProps,DefaultFill,V2DObjectBehaviorFlags.BlockHighlight|V2DObjectBehaviorFlags.BlockSelect|V2DObjectBehaviorFlags.UseTextureAsFill);	
	            }
	        }
	        
	        // This check is separate from the top-view branch, so a view manager matching both
	        // types gets both representations.
	        if(viewMan is ViewManSection)
	    	{
	    		this.InsertSolid2DRep(viewMan, LineProperties.Default,FillProperties.Empty);
	    	}
	    }
		
	    public override void Insert3DRep(ViewMan3D viewMan)
		{  
			// No solids means nothing is added to the 3D view.
			if(this.Solids == null || this.Solids.Count == 0)return;
			
			base.Insert3DRep(viewMan);
		}
		
	    public override Poly2 GetPoly2D(ViewMan2D viewMan)
	    {
	    	//Do not use cylinder or any curved properties and generate a real poly line.
	    	
	    	if(viewMan is ViewManTopView)
	        {
				// In the top view a copy of the contour is returned, so callers can change it
				// without altering the stored polygon.
				return new Poly2(this.Contour);
	    	}
	    	
	        return base.GetPoly2D(viewMan);
	    }  
		
		public override string GetToolTipInfoObjectText()
	    {
	        if(this.room != null)
	        {
				// The room's object name is formatted together with the base tooltip text.
				return String.Format(A.PP.L(42754),base.GetToolTipInfoObjectText(),this.room.Props.ObjectName);
	        }

	        return base.GetToolTipInfoObjectText();
	    }
		
		
		public override object Clone()
	    {
	        BaseFloor myNewFloor=new BaseFloor(this);
	        
	        // Clone gets a new Guid so it becomes a separate document object, while CloneUndo
	        // below keeps the source's Guid.
	        myNewFloor.objectGuid=Guid.NewGuid();
	        
	        return myNewFloor;
	    }
		
	    public override object CloneUndo()
	    {
	        BaseFloor myNewFloor=new BaseFloor(this);
	        return myNewFloor;
	    }
		
		/// <summary>
		/// If subobject has changed, rebuild solid geometry
		/// </summary>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);

            // Notifications are ignored while the floor is updating itself.
            if(this.updatingObject) return;
			
			BRoom myRoom=eventArgs.Sender as BRoom;
			
			if(myRoom != null)
			{
				// Removal of any BRoom sender deletes this floor without an undo entry.
				if(eventArgs.Description == BaseObjectEventDescription.Removed)
				{
					this.Document.Remove(this,CyCore.Document.UndoMode.None);
					return;
				}
			}
			
			
			foreach(AECElement tempOpening in this.Openings)
            {
                if(tempOpening == eventArgs.Sender)
                {
                    switch(eventArgs.Description)
                    {
                        case BaseObjectEventDescription.Translated:
                        case BaseObjectEventDescription.Rotated:
                        case BaseObjectEventDescription.Added:
                        case BaseObjectEventDescription.Modified:
                        case BaseObjectEventDescription.TransAppeared:
                            
							// Reactive events end here without a rebuild. Otherwise the floor
							// leaves the view managers, is rebuilt and is inserted again. View
							// managers are disabled around this and re-enabled only when the
							// disable call returned true.
							if(!eventArgs.Reactive)
							{
								bool enabled=this.Document.DisableAllViewMans(ViewManEnableToggleFlags.AlsoDisableBuiltInFlaggedViewMans);
								
								try{
	                                this.Document.ViewManRemove(this,false);
	                                this.ConstructSolidGeometry();
	                                this.Document.ViewManInsert(this,false);
								}finally{
									if(enabled)
									{
										this.Document.EnableAllViewMans(true);
									}
								}
							}
                            // Handling stops at the first opening that matches the sender.
                            return;
                        // The opening is unregistered before the rebuild so CutOutOpenings no
                        // longer cuts it; unlike the change cases, this path runs for reactive
                        // events too.
                        case BaseObjectEventDescription.Removed:
						case BaseObjectEventDescription.TransRemoved:
                            
							{
								bool enabled=this.Document.DisableAllViewMans(ViewManEnableToggleFlags.AlsoDisableBuiltInFlaggedViewMans);
								
								try{	                              
	                                this.Document.ViewManRemove(this,false);
	                                this.RemoveOpening(tempOpening as BaseOpening);
	                                this.ConstructSolidGeometry();
	                                this.Document.ViewManInsert(this,false);
								}finally{
									if(enabled)
									{
										this.Document.EnableAllViewMans(true);
									}
								}
							}
                            return;
                    }
                }
            }
		}

        /// <summary>
		/// De-serialization function for special (non-serializable) data
		/// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

			// Guid.Empty means no room was stored.
			if(roomGuid == Guid.Empty)
			{
				room=null;
			}else{
				room=this.objectDocument.FindBaseObjectByGuid(this.roomGuid) as BRoom;
			}
			
			// The reference is added only when missing, so repeated reconstruction adds no
			// duplicates.
			if(!this.HasReferenceTo(room))
				this.AddReferenceTo(room);
			
            this.FloorProps.Material.UpdateVisuMaterials(this.visualizationMaterials);
        }
		
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
			// Solids are rebuilt from the stored contour and properties after the base
			// reconstruction.
			this.ConstructSolidGeometry();
		}
		
		/// <summary>
        /// To string function, which returns the type of the base floor for user presentation.
        /// </summary>
        /// <returns>returns the type name of the base floor for user presentation</returns>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Each case returns a resource string; any other case uses the base name.
            switch(nameCase)
            {
                case TypeNameCase.CaseFull:
                    return ResourceHelper.GetString(A.PP.L(16555));
                case TypeNameCase.CaseLow:
                    return ResourceHelper.GetString(A.PP.L(1330));
                case TypeNameCase.CaseTitle:
                    return ResourceHelper.GetString(A.PP.L(16522));
                default:
                    return base.GetTypeName(nameCase);
            }
        }

        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            if(args == null)
            {
                // Null arguments yield no pages.
                return null;
            }
            
            args.PageDialog.Text=this.FloorProps.ObjectName;
            IList pageList = this.AddDialogPages(args);

            //Tell the dialog how to handle the events which are fired from properties
            args.PageDialog.DataEventHandling=PageEventHandlingType.DialogHandlesEventReorganiseAssign;
            args.PageDialog.DefaultsEventHandling=PageEventHandlingType.DialogHandlesEventReorganiseAssign;
            args.PageDialog.PreviewEventHandling=PageEventHandlingType.DialogHandlesEventReorganiseAssign;              

            return pageList;
        }

		public override ISceneNode GetVisualizationObject()
		{
			// needUpdate is taken before the base call, so the extra update runs only when no
			// visualization object existed on entry.
			bool needUpdate=false;
			
			if(this.visualizationObject == null) needUpdate=true;
			
			ISceneNode tempNode=base.GetVisualizationObject();
			
			if(needUpdate)
				UpdateVisualizationObject();
			
			return tempNode;
		}
		
		public override void ConstructSolidGeometry()
		{
		    // Order of the rebuild: base work, dispose the old visualization, clear solids and
		    // face polygons, build the layered solids, cut openings, then rebuild the hull.
		    // Exceptions are only logged with their stack trace and not rethrown.
		    try
		    {
                base.ConstructSolidGeometry();

		        if(this.visualizationObject != null)
		        {
		            this.DisposeVisualizationObject(false);
		        }

			    //Clear solids and all values associated with them
			    this.ClearSolidGeometry();
			    // Face polygons are cleared together with the solids, so no face polygons from the
			    // old geometry remain.
			    this.FacesPolys.Clear();

			    //Construct base floor with layouts
                this.ConstructPlainHull();

                this.CutOutOpenings();

                this.ConstructHull();
		    }
		    catch(Exception Ex)
		    {
		        Logging.Log(this,Ex.StackTrace,LoggingType.Error);
		    }
		}

	    public override bool IsHandledByAECManagerIntersection()
	    {
	        // The floor takes part in AECManager intersection handling.
	        return true;
	    }
	    
	    public override bool TransferToNewStory()
	    {
	        // The floor is not carried over when a new story is created.
	        return false;
	    }
		
        public override void OnNewStoryInserted(BStory story,double offset)
        {
            base.OnNewStoryInserted(story,offset);
        }

        public override void OnStoryLevelChanged(BStory story,double offset)
        {
            base.OnStoryLevelChanged(story,offset);
        }                

        public override void OnStoryHeightChanged(BStory story,double offset)
        {
            base.OnStoryHeightChanged(story,offset);
        }
		// *************************************
		// PROPERTIES
		// *************************************		

	    public override double Level
	    {
			// Level is stored in FloorProps; OnAppliedData adds it to the working-plane height.
			get{return this.FloorProps.Level;}
			set{
				this.FloorProps.Level=value;
			}
	    }
        public ICyDialogObject ParentDialogObject
        {
            get
            {
                return this.parentDialogObject;
            }
            set
            {
                this.parentDialogObject=value;
            }
        }

        //IAreaProvider Implementation:
        public double GetArea(params object[] options)
        {
            // Returns the area of the first face polygon whose plane normal nearly equals +Z, or 0
            // if none. When GetNormalForArea filled the list, faces of the uppermost layer come
            // first, because ConstructPlainHull adds layers from the top.
            Vector3 n=GetNormalForArea(true);
            
            foreach(Poly3Ex poly in solidFacePolys)
            {
                if(poly.GetPolygonPlane().Normal.NearEqual(n))
    	        {
                    return poly.Area;
    	        }
            }
            
            return 0;
        }
		
		/// <summary>
		/// Same search as GetArea, but returns an AreaResult for the face, or null if none faces
		/// up.
		/// </summary>
		public AreaResult GetAreaResult(params object[] options)
        {
        	Vector3 n=GetNormalForArea(true);
        	
        	foreach(Poly3Ex poly in solidFacePolys)
            {
                if(poly.GetPolygonPlane().Normal.NearEqual(n))
    	        {
                    return FormulaCreator.CreateAreaResult(poly);
    	        }
            }
        	
        	return null;
        }

        #region IVolumeProvider Members

        public double GetVolume(params object[] options)
        {
            // Geometry is built on demand, then the solids' volumes are summed. For example,
            // layers of 0.2 and 0.05 on a 4 by 3 contour give 2.4 + 0.6 = 3.0.
            if(this.solids == null || this.solids.Count == 0)
            {
                ConstructSolidGeometry();
            }
            
            double volume=0;
            
            foreach(Solid tempSolid in this.Solids)
            {
                volume+=tempSolid.Volume();
            }
            
            return volume;
        }

        public VolumeResult GetVolumeResult(params object[] options)
        {
            if(this.solids == null || this.solids.Count == 0)
            {
                ConstructSolidGeometry();
            }

            // The first solid is cloned, so merging does not change the stored solids; the other
            // solids are merged into it in list order.
            Solid solid=new Solid((this.Solids[0].Clone() as Solid));
            
            int num=1;
            
            while(num < Solids.Count)
            {
            	solid=Solid.Merge(solid,Solids[num]);
            	num++;
            }
            
            return FormulaCreator.CreateVolumeResult(solid);
        }

        #endregion

        public BRoom Room
        {
            get
            {
                return this.room;
            }
            set
            {
                this.room=value;
            }
        }

        public Poly2 Contour
        {
            get
            {
                // Returns FloorProps.Polygon itself, not a copy, so changes through this property
                // change the stored properties.
                return this.FloorProps.Polygon;
            }
        }

		public Poly3Ex ContourEx
		{
			get
			{
				// GetNormalForArea is called also for its side effect of ensuring solids and face
				// polygons exist. The first upward polygon is returned, or null if there is none.
				Vector3 normal=GetNormalForArea(true);
				
				Poly3ExList polyList = solidFacePolys.GetPolys(normal);

				if(polyList != null)
				{
					if(polyList.Count > 0)
					{
						return polyList[0];
					}
				}
				
				return null;
			}
		}

        public double Thickness
        {
            get
            {
                // The layout's thickness wins when a layout exists. The setter adjusts the layout
                // and also stores the value in FloorProps, so both sources agree.
                if(this.Layout != null)
                {
                    return this.Layout.Thickness;
                }
                
                return this.FloorProps.Thickness;
            }
            set
            {
                if(this.Layout != null)
                {
                    this.Layout.AdjustLayout(value);
                }
                
                this.FloorProps.Thickness=value;
            }
        }

        [AssignableProperty(typeof(ResourceHelper),"strCommonProps",AssignablePropertyType.Floor)]
        public BaseFloorProperties FloorProps
        {
            get
            {
				// The property set is looked up by type in objectProps; the result is null when no
				// set of that type is present.
				return this.objectProps.GetTypedObject(typeof(BaseFloorProperties)) as BaseFloorProperties;
            }
        }

        [AssignableProperty(typeof(ResourceHelper),"strLayoutProps",AssignablePropertyType.Layout)]
        public BaseLayoutProperties Layout
        {
            get
            {
                return this.objectProps.GetTypedObject(typeof(BaseLayoutProperties)) as BaseLayoutProperties;
            }
        }

        [AssignableProperty(typeof(ResourceHelper),"strEnEVSuperStructureFloor",AssignablePropertyType.Floor)]
        public EnevSuperstructureProperties EnevSuperStrucProps
        {
            get
            {
                return this.objectProps.GetTypedObject(typeof(EnevSuperstructureProperties)) as EnevSuperstructureProperties;
            }
        }

        public Solid HullSolid
        {
            get
            {
                // The hull is built on first access; when thickness is at most 0.0001 it stays
                // null and is tried again on the next access.
                if(hullSolid == null)
                {
                    this.ConstructHull();
                }

                return hullSolid;
            }
        }
	    
		public void FireChangedEvent(bool reactive)
		{
			// Raises a Changed event carrying no extra data, passing the reactive flag on.
			this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.Changed,null,reactive);
		}
		
		/// <summary>
		/// If room contour change, may adjust contour of base floor
		/// </summary>
		public void AdjustContourToOpenings(bool rebuild, WallSegmentList segments)
		{
		    try
		    {
                // The contour is replaced by one the room builds, only when the room is on a story
                // and the result is non-null and valid. Rebuilding is optional, so callers can
                // batch changes, and errors are only logged.
                if(this.room != null)
                {
                    if(!(room.Parent is BStory))return;
                    
                    Poly2 newContour=room.CreateContour(false,true,segments);
    				
                    if(newContour != null)
                    {
                        if(newContour.IsValid)
                        {
                            this.Contour.CopyValuesFrom(newContour);
    						
                            if(rebuild)
                                ConstructSolidGeometry();
                        }
                    }
                }
            }
            catch(Exception Ex)
            {
                Logging.Log(this,Ex.StackTrace,LoggingType.Error);
            }
		}
        //*********************************
        // INTERNAL:
        //*********************************

	    //Set this floor to the same specifications as "newFloor"
	    internal void SetPropsAndDataFromObject(BaseFloor newFloor)
	    {
            if(newFloor == null) return;

            // Listeners are told about the assignment before any values are copied.
            AECManagerEventArgs eventArgs = new AECManagerEventArgs(this, newFloor);
            AECManager.InvokeFloorAssignPropsFromExistingFloor(eventArgs);

	        //do not set contour !!!
            Poly2 tempPoly = new Poly2(this.Contour);

            this.ClearVisualizationMaterials();                                                          
            // Visualization materials are replaced by a copy of the other floor's, and the floor
            // materials are then mapped onto them.
            this.visualizationMaterials=newFloor.visualizationMaterials.Copy();

            this.Properties.CopyValuesFrom(newFloor.Properties);
            this.FloorProps.Materials.CloneOrInstantiateVisuMaterials();
            this.FloorProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);
            
            this.Contour.CopyValuesFrom(tempPoly);
	    }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            base.GetObjectData(info, context);
			
            // Guid.Empty is written when there is no room; OnReconstructReferences reads it back
            // as no room.
            info.AddValue(A.PP.L(42779),this.room != null ? this.room.ObjectGuid : Guid.Empty);
		}

		private void ConstructHull()
		{
			// The old hull is disposed first, so a thickness at or below 0.0001 leaves hullSolid
			// null, not stale.
			if(hullSolid != null)
			{
				hullSolid.Dispose();
				hullSolid=null;
			}
            
		    if(this.Thickness <= 0.0001) return;

            hullSolid=new Solid();
            
            Poly2 newPoly=new Poly2(this.Contour);
            newPoly.Winding=WindingRule.CounterClockwise;
            
            // The sweep runs from the transformation's origin z upward by Thickness. For example,
            // origin z 3.0 and thickness 0.25 give a hull from 3.0 to 3.25.
            hullSolid.Sweep(new Poly3(newPoly,this.transformation.Matrix.Origin.z),
                            new Vector3(0,0,this.Thickness),
                            -1,
                            -1,
                            -1);
		}
		
		private Vector3 GetNormalForArea(bool up)
		{
			// Geometry is built on demand, and the face polygon list is filled from all solids
			// only when it is empty. Then +Z or -Z is returned, depending on up.
			if(this.solids == null || this.solids.Count == 0)
			{
				ConstructSolidGeometry();
			}
			
			if(solidFacePolys.Count == 0)
			{
				foreach(Solid solid in solids)
				{
					this.solidFacePolys.AddRange(solid.FacesPolys());
				}
            }

		    if(up)
		    {
		        return Vector3.unitZ;
		    }
			
		    return Vector3.unitZ.Inverted();
		}
		
		private void ConstructPlainHull()
		{
		    //Top level of the uppermost layer:
		    double z = this.transformation.ExtractTranslate().z + FloorProps.Thickness;
            
            //BBox texture mapping:
            BBox2 bbox2 = this.Contour.GetBBox();
    
            Vector3 bboxV0 = new Vector3(bbox2.min);
            
            Vector3 bboxV1 = new Vector3(bbox2.max.x, bbox2.min.y, 0);
            
            // The texture matrix uses the bounding box's minimum corner and the point (max.x,
            // min.y). All layers share it, so textures line up across layers.
            Matrix34 textureMatGlobInv = Matrix34.FromTwoPointsInvers(bboxV0, bboxV1);
            
            Poly2 polyTop = new Poly2(this.Contour);
            
            Poly2 polyBottom = new Poly2(this.Contour);
            
            // The bottom copy gets the opposite winding to the top copy, so the two caps of each
            // layer face opposite ways.
            polyBottom.Winding = WindingRule.Clockwise;
            
            for(int i = 0; i < this.Layout.Layers.Count; i++)
            {
                BaseLayer tempLayer = this.Layout.Layers[i];

                // Layers with zero or negative width are skipped and do not lower z.
                if(tempLayer.Width <= 0) continue;

                Poly3List faces = new Poly3List();

                faces.Add(new Poly3(polyTop, z));
                faces.Add(new Poly3(polyBottom, z - tempLayer.Width));
                
                // One quad per contour edge, with the last edge wrapping to point 0. A 4-point
                // contour gives edges 0-1, 1-2, 2-3 and 3-0, so six faces per layer.
                for(int l = 0; l < this.Contour.PointCount; l++)
                {
                    int m = l + 1;
                    
                    if(m >= this.Contour.PointCount) m = 0;
                    
                    Poly3 polyWall = new Poly3();

                    //wall:
                    polyWall.Points.Add(new Vector3(this.Contour.Points[l], z - tempLayer.Width));
                    polyWall.Points.Add(new Vector3(this.Contour.Points[m], z - tempLayer.Width));
                    polyWall.Points.Add(new Vector3(this.Contour.Points[m], z));
                    polyWall.Points.Add(new Vector3(this.Contour.Points[l], z));

                    faces.Add(polyWall);
                }
                
                Solid tempSolid=new Solid();
                
                // The solid is built with the first floor material's index, while MaterialInfo
                // uses the layout material at the same index as the layer.
                tempSolid.Construct(faces, FloorProps.Materials[0].VisuMaterialIndex);
                
                tempSolid.MaterialInfo=this.Layout.Materials[i];
                tempSolid.TextureMatrixInverted=textureMatGlobInv;
                
                this.solids.Add(tempSolid);

                // For example, thickness 0.3 with layers 0.05 and 0.25: the first layer spans 0.3
                // to 0.25 above the origin, and the second spans 0.25 to 0.
                z-=tempLayer.Width;
            }
		}
		
	    static FillProperties CreateDefaultFill()
	    {
	        // Black backward-diagonal hatch on a transparent background.
	        FillProperties fp=new FillProperties(FillStyle.Hatch,Color.Black,System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal);
	        fp.BackColor=Color.Transparent;
	        return fp;
	    }
	}
}
