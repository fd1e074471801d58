using System;
using System.Runtime.Serialization;
using System.Collections;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Elements.Energy.Enev;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Elements.Openings;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyAEC.Elements
{
	[Serializable()] 
	public class BaseWindow : BaseOpeningObject
	{
		public BaseWindow(Document doc,AECElement insertionParent,Transform3D transformation,Vector3 referenceNormal,IList propsList,bool previewObject) : 
			base(doc,(BaseOpeningElementContour)null,transformation,referenceNormal)
		{
			// clone or reference props
			Type windowType = typeof(BaseWindow);
			foreach(object o in propsList)
			{
				BaseProperties props = o as BaseProperties;
				if(props == null)
					continue;

				if(	props.BaseObjectType == windowType && 
					props.BaseObjectSubType == (int)BWindowSubType.DefaultWindow)
				{
					// Preview objects share the given property objects. Real objects clone them so
					// that later edits stay independent.
					objectProps.Add(previewObject ? (BaseProperties)props : (BaseProperties)((CyDialogData)props).Clone());
				}
			}

			// instantiate visu materials of sill
			SillProperties sillProps = SillProps;
			if(sillProps != null)
			{
				if(previewObject)
					sillProps.Materials.InstantiateVisuMaterials(true);
				else
					sillProps.Materials.CloneOrInstantiateVisuMaterials();
			}
	
			SetInsertionParent(insertionParent);
			OnParentChanged();

			UpdateWindow(true,true,false);

			// this is necessary to avoid consuming temporary object data, that might be added because it is
			// necessary to attach it to some parent in order to load defaults ...
			SetInsertionParent(null);
		}

		/// <summary>
		/// Copy constructor, this should always copy EVERY field of BaseWindow .
		/// </summary>
		/// <param name="source">
		/// An instance of the BaseWindow class to copy from.
		/// </param>
		public BaseWindow(BaseWindow source) : base((BaseOpeningObject)source)
		{
			if(source.loadedObject != null)
			{
				// Clones get this element's GUID so that picking resolves to it. Clone() later
				// replaces the GUID with a new one.
				loadedObject = source.loadedObject.Clone(true,false);
				loadedObject.GUID = ObjectGuid;
				loadedObject.Selectable = true;
				loadedObject.LockDispose = true;
			}
			else
				loadedObject = null;

			//cloned loadedObject uses a different list of materials -> have to copy this list for clointg as well
			loadedMaterials = new MaterialList();
			if(loadedObject != null)
				loadedObject.ExtractMaterials(loadedMaterials);

			if(source.solidObject != null)
			{
				solidObject = source.solidObject.Clone(true,false);
				solidObject.GUID = ObjectGuid;
				solidObject.Selectable = true;
				solidObject.LockDispose = true;
			}
			else
				solidObject = null;

			UpdateVisuMaterials();
		}

		protected BaseWindow(SerializationInfo info,StreamingContext context) : base(info,context)
		{
		}

		
		private ISceneNode loadedObject = null;
		private MaterialList loadedMaterials = null;
		// representing the sill
		private ISceneNode solidObject = null;
		// sill visu material ids
		private int sillInsideMatID = -1;
		private int sillOutsideMatID = -1;




		[AssignableProperty(typeof(ResourceHelper),"strCommonProps")]
		public BaseWindowProperties WindowProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(BaseWindowProperties)) as BaseWindowProperties;
			}
		}

		public override OpeningRepresentationProperties RepresentationProps
		{
			get {return objectProps.GetTypedObject(typeof(WindowRepresentationProperties)) as OpeningRepresentationProperties;}
		}

		[AssignableProperty(typeof(ResourceHelper),"strRepresentationProps",AssignablePropertyType.AllInstances)]
		public WindowRepresentationProperties WindowRepresentationProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(WindowRepresentationProperties)) as WindowRepresentationProperties;
			}
		}

		[AssignableProperty(typeof(ResourceHelper),"strSillProps")]
		public SillProperties SillProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(SillProperties)) as SillProperties;
			}
		}
		
		
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData (eventArgs);
			
			// event args are null when deserializing
			if(eventArgs == null || eventArgs.EventArgs == null)
			{
				UpdateWindow(true,true,false);
				if(eventArgs != null)
				{
					if(eventArgs.Data is WindowRepresentationProperties || eventArgs.Data == null)
					{
						UpdateSillText();
					}
				}
			}
			else
			{
				switch(eventArgs.EventArgs.Reason)
				{
					// update solid geometry (when loading defaults(e.g. replicating walls) stuff isn't placed right,
					// since documents insertion-parent isn't yet properly set.
					case DialogChangeReason.DefaultsLoading:
						// Defaults can load before the insertion parent is set, so the object file
						// is not reloaded here.
						UpdateWindow(false,eventArgs.EventArgs.UpdateLevel >= Brivelin.CyGUI.Base.CyDialogChangeEventArgs.UpdateLevelMedium,false);
						break;
					// load object etc
					case DialogChangeReason.Ok:
						UpdateWindow(true,true,false);
						break;
					// update materials after re0ld from file
					case DialogChangeReason.MaterialsReloaded:
						SillProps.Materials.UpdateVisuMaterials(visualizationMaterials);
						UpdateVisualMaterials();
						break;
						// user selected material on sill
					case DialogChangeReason.MaterialsSelected:
						UpdateVisualMaterials();
						break;
					default:
						break;
				}
			}
		}

		// an openingobjects constraint gets taken only if we are NOT inside a wall
		// the openingsmutableelement constraint fullfills the requiremnts for a window inside a wall
		public override ToolConstraint GetMutationConstraint(Tool tool,Modifications modification)
		{
			if(Parent != null)
			{
				if(Parent is BaseWall)
					return new WallElementToolConstraint(tool,this,Parent as BaseWall);
			}

			return base.GetMutationConstraint (tool,modification);
		}

		/// <summary>
		/// Create an identical copy of this element.
		/// </summary>
		public override object Clone()
		{
			BaseWindow win = new BaseWindow(this);
			// A new identity is given to the copy and to each of its scene nodes. CloneUndo keeps
			// the old GUID so that undo restores the same element.
			win.objectGuid = Guid.NewGuid();
			if(win.loadedObject != null)
				win.loadedObject.GUID = win.objectGuid;
			if(win.solidObject != null)
				win.solidObject.GUID = win.objectGuid;
			if(win.visualizationObject != null)
				win.visualizationObject.GUID = win.objectGuid;
			return win;
		}

		public override object CloneUndo()
		{
			return new BaseWindow(this);
		}
		
		public override bool PrepareForCopying(bool notifyDereferencedObjects,BaseObjectCollList origs,BaseObjectCollList copies)
		{
			bool copiedWindow = base.PrepareForCopying(notifyDereferencedObjects,origs,copies);

			if(copiedWindow)
			{
				// have to clone sill text manually if existent
				int widx = copies.IndexOf(this);
				// origs and copies are parallel lists, so the same index gives the source window.
				BaseWindow origWindow = widx >= 0 ? origs[widx] as BaseWindow : null;
				if(origWindow == null)
				{
					return false;
				}

				BSillText origSillText = origWindow.FindSillText();

				if(origSillText != null)
				{
					// see if origSillText is in origs (thus copied also)
					if(origs.Contains(origSillText))
						return copiedWindow;

					// clone if mutable
					BSillText sillTextClone = null;
					if(origSillText.IsMutableBy(Modifications.Copying))
						sillTextClone = origSillText.Clone() as BSillText;

					if(sillTextClone != null)
					{
						// Tag links the clone to its source. If preparing the clone fails, both
						// list entries are removed to keep the lists parallel.
						sillTextClone.Tag = origSillText;
						int x1 = origs.Add(origSillText);
						int y1 = copies.Add(sillTextClone);
						if(sillTextClone.PrepareForCopying(false,origs,copies))
						{
							CopyObjectsEventArgs etarg = new CopyObjectsEventArgs(copies);
							origWindow.Document.FireObjectsCopyingEvent(etarg);
						}
						else
						{
							origs.Remove(origSillText);
							copies.Remove(sillTextClone);
						}
					}
				}
			}
			
			return copiedWindow;
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch(nameCase)
			{
				case TypeNameCase.ObjectName:
					return ResourceHelper.GetString("TB_OBJNAME_WIN");
				case TypeNameCase.UserName:
					return ResourceHelper.GetString("TB_USERNAME_WIN");
				case TypeNameCase.Description:
					return ResourceHelper.GetString("TB_DESCR_WIN");
				default:
					return base.GetTypeName(nameCase);
			}
		}

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if(args == null)
				return null;

			IList tabPageGuids = AddDialogPages(args);
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.Disabled;
			return tabPageGuids;
		}

		/// <summary>
		/// Creates the objects visualization represenatation is 'forced' to recreate ist, i.e. it ignores
		/// previous visualization data and creates new.
		/// </summary>
		/// <returns>A SceneNode representing this element.</returns>
		public override ISceneNode CreateVisualizationObject()
		{
						
			UpdateWindow(true,true,false);
			return GetVisualizationObject();
		}

		/// <summary>
		/// Returns the visualization represenatation. Creates  non-existing 
		/// representation.
		/// </summary>
		/// <returns>A SceneNode representing this element.</returns>
		public override ISceneNode GetVisualizationObject()
		{
			if(visualizationObject == null)
			{
				// With nothing loaded or built, this returns null and no group is created.
				if(loadedObject == null && solidObject == null)
					return visualizationObject;

				visualizationObject = SceneManager.CreateGroupNode();
				visualizationObject.GUID = ObjectGuid;			
				// add loaded, if any
				if(loadedObject != null)
					visualizationObject.AddChild(loadedObject);
		
				// add solid if any
				if(solidObject != null)
					visualizationObject.AddChild(solidObject);

				visualizationObject.Selectable = true;
				visualizationObject.LockDispose = true;
				// have to update materials ...
				UpdateVisualMaterials();
				UpdateLoadedObject();
			}

			return visualizationObject;
		}
	
		/// <summary>
		/// Updates the visuallyData, i.e. loads object and constructs solidGeometry.
		/// A call to UpdateSolidGeometry is not necessary since this method calls it inc asu.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			try
			{
				mirrorOpeningSolid = false;
				BaseWindowProperties winProps = WindowProps;
				if(winProps != null)
				{
					if(ElementContour != null)
					{
						// The loaded contour has a fixed hinge side. When the property asks for
						// the other side, the loaded object and the opening solid are mirrored.
						if((!winProps.LeftHinge && ElementContour.ElementType == OpeningObjectType.SingleLeafLeftHinge) ||
							(winProps.LeftHinge && ElementContour.ElementType == OpeningObjectType.SingleLeafRightHinge))
						{
							mirrorOpeningSolid = true;
						}
					}
				}

				// Must run first, since the base computes the values used below. Afterward the old
				// solids are cleared and rebuilt.
				base.ConstructSolidGeometry(); // dispatch 

				// ConstructSolidGeom always reconstructes solidObject -> lockDispose false
				if(solidObject != null)
					solidObject.LockDispose = false;
				
				// The group node holds loadedObject and solidObject, so it is dropped and rebuilt
				// lazily by GetVisualizationObject.
				DisposeVisualizationObject(false);
				// remove, calculated everythin needed
				ClearSolidGeometry();

				ConstructSolidGeometryInternal();
				UpdateSolidVisuObjects();
				UpdateLoadedObject();

			}
			catch(Exception e)
			{
				// Errors are logged, not rethrown, so that a failed rebuild leaves the element in
				// the document.
				Logging.Log(this,e.StackTrace,LoggingType.Error);
			}	
		}

		public override double Width
		{
			get {return WindowProps.Width;}
			set {WindowProps.Width = value;}
		}

		public override double Height
		{
			get {return WindowProps.Height;}
			set {WindowProps.Height = value;}
		}

		[AssignableProperty(typeof(ResourceHelper),"strOpeningProps")]
		public override BaseOpeningProperties OpeningProps
		{
			get
			{
				return base.OpeningProps;
			}
		}

		public override OpeningObjectProperties OpeningObjectProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(BaseWindowProperties)) as OpeningObjectProperties;
			}
		}

		[AssignableProperty(typeof(ResourceHelper),"strEnEVWindows")]
		public EnevWindowsProperties EnevWindowsProps
		{
			get {return objectProps.GetTypedObject(typeof(EnevWindowsProperties)) as EnevWindowsProperties;}
		}


		public override void OnReconstructSolidGeometry()
		{
			// Runs at most once per reconstruct pass. The position is updated without a file
			// reload and with loaded materials rebuilt.
			if(reconstructedSolidGeometry)
				return;

			// update or position
			OnParentChanged();
			UpdateWindow(true,false,true);

			base.OnReconstructSolidGeometry();
		}

		public override void OnNewStoryInserted(BStory story,double offset)
		{
			// object is not serialized -> undo stuff -> reget
			visualizationObject = GetVisualizationObject();
			base.OnNewStoryInserted (story,offset);	
		}

		/// <summary>
		/// The elements vertical level, i.e. height above the stories floor plane.
		/// </summary>
		public override double Level
		{
			get {return WindowProps.ParapetHeight;}
			set {WindowProps.ParapetHeight = value;}
		}

		public void UpdateWindow(bool reloadObjectFile,bool constructSolidGeometry,bool rebuildLoadedMaterials)
		{	
			BaseWindowProperties winProps = WindowProps;
			if(winProps == null)
				return;

			// update level stuff
			if(Foil != null)
			{
				// Aligns the window's vertical position with Level, the parapet height above the
				// foil plane. The transform origin is the window's center, so half the height is
				// subtracted first. Example: translate z 3.6, Height 1.2, plane z 2.0 gives
				// foilLevel 1.0; with Level 0.9 the window is moved by -0.1.
				double foilLevel = transformation.ExtractTranslate().z - 0.5 * Height - Foil.WorkingPlane.PlanePoint.z;
				if(!Util.NearEqual(foilLevel,Level))
					transformation.Move(0,0,(Level - foilLevel));
			}
	
			// check wheter we have to load object
			string loadedWinObject = null;
			if(reloadObjectFile)
			{
				loadedWinObject = winProps.ObjectFile;				
				// A missing, empty or nonexistent object file skips loading and leaves the current
				// loaded object as is. Only the visualization material list is rebuilt.
				if(loadedWinObject == null || loadedWinObject.Length == 0 || !System.IO.File.Exists(loadedWinObject))
				{
					reloadObjectFile = false;
					UpdateVisuMaterials();
				}
			}

			
			if(reloadObjectFile)
			{
				// default don't load materials
				bool useExtractedMaterials = true;
				// if different object is next laoded materials will be replaced automatically ... so no need to extract or repaint them
				if(latestObjectFile == null || latestObjectFile.Length == 0 || string.Compare(latestObjectFile,loadedWinObject,true) != 0)
				{
					useExtractedMaterials = false;
				}
				// when rebuilding, the loaded materials are kept alive since they get reassigned below
				if(rebuildLoadedMaterials)
					useExtractedMaterials = true;

				// remove / unlock loaded object if existent
				if(loadedObject != null)
				{
					// only want to free materials if we reassign loaded materials
					if(useExtractedMaterials == false)
					{
						// Unlocking lets these materials be disposed together with the old scene
						// node. When they will be reassigned to the new node, they stay locked.
						foreach(IMaterial mat in loadedMaterials)
							mat.LockDispose = false;
					}
					
					loadedObject.LockDispose = false;
					SceneManager.DisposeSceneNode(loadedObject);	
					loadedObject = null;

					// only neccessary if we reassign the loaded materials
					if(useExtractedMaterials == false)
						loadedMaterials.Clear();
				}

				// create object with underlying solid geometry(or whatever representation we wanna use)
				loadedObject = SceneManager.LoadSceneNode(loadedWinObject);
				// bring it to CenterPosition
				loadedObject.HardCenterObject();

				// mabye this wasnt load thru model -> set id-> otherwise we couldnt select it                
				loadedObject.GUID = ObjectGuid;              
				loadedObject.Selectable = true;
				loadedObject.LockDispose = true;
				// Remembers the file so the next reload of the same path can reuse loadedMaterials
				// instead of extracting them again.
				latestObjectFile = loadedWinObject;

				// try to read elementContour from object ...	
				elementContour = BaseOpening.ReadOpeningElementChunkFromSceneNode(loadedObject);
				// The freshly loaded geometry is unmirrored, so the mirror state must be reset.
				// UpdateLoadedObject decides again whether to flip it.
				objectReverted = false;

				// extract symbol represenation
				PersistentSymbol ps = SymbolLoader.ReadSymbolChunkFromSceneNode(loadedObject);
				if(ps != null)
					elementSymbol = ps.V2DObjects;

				// set object size
				objectSize = loadedObject.GetWorldExtends();
	
				// we need set materials, because upon enev calculation materials style might change
				// in this case we want to have a correctly scaled loadedObject
				// update loadedObjects materials ?

				if(rebuildLoadedMaterials)
				{
					if(loadedMaterials == null)
						loadedMaterials = new MaterialList();
					loadedMaterials.Clear();
					// have to replace materials which are used by the winProps,
					// hence we clone the list of the winProps and replace its materials with its
					// visualizationMaterials, thus getting the union of the property-materials and the loaded ones without double
					// inclusion of materials
					foreach(IMaterial mat in visualizationMaterials)
					{
						if(winProps.Materials.ContainsVisuMaterial(mat) == false)
						{
							loadedMaterials.Add(mat);
						}
					}

					// replace existing materials of the scene object (that really exist in the received scene object) with the materials just calculated
					loadedObject.ReassignMaterials(loadedMaterials);
				}
				else if(useExtractedMaterials == false)
				{	
					// extract materials we want to use those for reassigning
					if(loadedMaterials == null)
						loadedMaterials = new MaterialList();
					loadedObject.ExtractMaterials(loadedMaterials);
				}
				else
					loadedObject.ReassignMaterials(loadedMaterials);

	
				// the visualization materials have to be rebuilt from the loaded materials
				UpdateVisuMaterials();
			}

			// With solid geometry built, ConstructSolidGeometry also ends by calling
			// UpdateLoadedObject, so one of the two branches always places the loaded object.
			if(constructSolidGeometry)
				ConstructSolidGeometry();
			else
				UpdateLoadedObject();
		}

		public override V2DObjectList CreateDefaultTopViewRepresentation(Poly3 topViewPoly)
		{
			V2DObjectList v2ds = new V2DObjectList();
			
			BaseOpeningProperties openProps = OpeningProps;
			WindowRepresentationProperties reprProps = WindowRepresentationProps;

			// nothing to do
			if(reprProps == null ||reprProps.DefaultRepresentationType == 
				WindowRepresentationProperties.WindowRepresentationType.ObjectsRepresentation)
			{
				return v2ds;
			}

			double depthOti = 0;
			if(reprProps.UseRabbetDepth && openProps != null)
			{
				// Puts the single line or the pair of lines at the rabbet instead of the wall
				// center. Example: parentDepth 0.36, RabbetDepth 0.05 gives 0.13, and with
				// LineDistance 0.06 the pair's center moves to 0.10.
				depthOti = 0.5 * parentDepth - openProps.RabbetDepth;
				if(reprProps.DefaultRepresentationType != WindowRepresentationProperties.WindowRepresentationType.SingleLine)
					depthOti -= 0.5 * reprProps.LineDistance;

				// move lines slightly inside so that they dont overlap with polygon edges
				depthOti -= 0.001;
			}


			Poly2 topView = null;
			if(openProps != null)
			{
				if(openProps.MitreInfoLeft != null || openProps.MitreInfoRight != null || openProps.RabbetType != RabbetType.None)
					topView = new Poly2(topViewPoly);
			}

			if(reprProps.DefaultRepresentationType == WindowRepresentationProperties.WindowRepresentationType.SingleLine)
			{
				Line2 singleLine = new Line2(-0.5 * Width,depthOti,0.5 * Width,depthOti);
				if(topView != null)
				{
					// The line is lengthened by 1 on each end before it is clipped against the
					// wall outline, so that mitres and rabbets set its ends. The first clipped
					// piece is kept, and if nothing is returned, the unclipped line stays.
					singleLine.Extend(1,1);
					Line2List clipLines = topView.CreateClippedLines(singleLine,true);
					if(clipLines.Count > 0)
						singleLine.CopyValuesFrom(clipLines[0]);
				}

				V2DLine v2dSingleLine = V2DLine.CreateFromLine(singleLine,reprProps.TopViewLineProps,V2DObjectBehaviorFlags.SelectableByObject|V2DObjectBehaviorFlags.SelectableByGroup);
				v2ds.Add(v2dSingleLine);
			}
			else
			{
				Line2 frontLine = new Line2(-0.5 * Width,-0.5 * reprProps.LineDistance,0.5 * Width,-0.5 * reprProps.LineDistance);
				Line2 backLine = new Line2(-0.5 * Width,0.5 * reprProps.LineDistance,0.5 * Width,0.5 * reprProps.LineDistance);
				frontLine.Translate(0,depthOti);
				backLine.Translate(0,depthOti);

				if(topView != null)
				{
					frontLine.Extend(1,1);
					backLine.Extend(1,1);
					Line2List clipLines = topView.CreateClippedLines(frontLine,true);
					if(clipLines.Count > 0)
						frontLine.CopyValuesFrom(clipLines[0]);
					clipLines = topView.CreateClippedLines(backLine,true);
					if(clipLines.Count > 0)
						backLine.CopyValuesFrom(clipLines[0]);
				}
				
				V2DLine v2dBackLine = V2DLine.CreateFromLine(backLine,reprProps.TopViewLineProps,V2DObjectBehaviorFlags.SelectableByObject|V2DObjectBehaviorFlags.SelectableByGroup);
				v2ds.Add(v2dBackLine);
				V2DLine v2dFrontLine = V2DLine.CreateFromLine(frontLine,reprProps.TopViewLineProps,V2DObjectBehaviorFlags.SelectableByObject|V2DObjectBehaviorFlags.SelectableByGroup);
				v2ds.Add(v2dFrontLine);
			}

			if(reprProps.DefaultRepresentationType == WindowRepresentationProperties.WindowRepresentationType.DoubleLineWithJambs)
			{
				// we have done clipping already(since we extracted topViewPoly from parentBody}
				Line2 leftJambLine = new Line2(-0.5 *Width + reprProps.JambWidth,-0.5 * reprProps.LineDistance,-0.5 * Width + reprProps.JambWidth,0.5 * reprProps.LineDistance);
				leftJambLine.Translate(0,depthOti);
				V2DLine v2dLeftJambLine = V2DLine.CreateFromLine(leftJambLine,reprProps.TopViewLineProps,V2DObjectBehaviorFlags.SelectableByObject|V2DObjectBehaviorFlags.SelectableByGroup);
				v2ds.Add(v2dLeftJambLine);

				Line2 rightJambLine = new Line2(0.5 * Width - reprProps.JambWidth,-0.5 * reprProps.LineDistance,0.5 * Width - reprProps.JambWidth,0.5 * reprProps.LineDistance);
				rightJambLine.Translate(0,depthOti);
				V2DLine v2dRightJambLine = V2DLine.CreateFromLine(rightJambLine,reprProps.TopViewLineProps,V2DObjectBehaviorFlags.SelectableByObject|V2DObjectBehaviorFlags.SelectableByGroup);
				v2ds.Add(v2dRightJambLine);
			}

			return v2ds;
		}

		
		#region helper methods

		public BSillText FindSillText()
		{			
			if(objectFoil == null)
				return null;
			foreach (IBaseObject obj in ((BGroup)objectFoil).BaseObjectList)
			{
				BSillText st = obj as BSillText;
				if(st != null)
				{
					if (st.Parent == this)
					{
						return st;
					}
				}
			}
			
			return null;
		}


		private void UpdateLoadedObject()
		{
			if(loadedObject != null)
			{
				BaseOpeningProperties openProps = OpeningProps;
				BaseWindowProperties winProps = WindowProps;
				
				if(winProps != null && objectSize != null && elementContour != null)
				{					
					Matrix4 mat;
					// The mirror is baked into the geometry itself, with faces reverted to keep
					// their orientation, and objectReverted records this. Flipping happens only
					// when the wanted state differs from objectReverted, because applying it twice
					// would undo it.
					if(mirrorOpeningSolid)
					{
						mat = new Matrix4();
						if(!objectReverted)						
						{
							// apply mirror matrix
							loadedObject.TransformControl.SetTransform(Matrix4.Mirror(Plane.planeYZ));
							loadedObject.TextureTransform.Matrix = Matrix4.Mirror(Plane.planeYZ);
							loadedObject.ApplyTransformToGeometry();
							loadedObject.RevertFaces(false);
							objectReverted = true;
						}
					}
					else
					{
						mat = new Matrix4();
						if(objectReverted)						
						{
							// apply mirror matrix
							loadedObject.TransformControl.SetTransform(Matrix4.Mirror(Plane.planeYZ));
							loadedObject.TextureTransform.Matrix = Matrix4.Mirror(Plane.planeYZ);
							loadedObject.ApplyTransformToGeometry();
							loadedObject.RevertFaces(false);
							objectReverted = false;
						}
					}

					// scale loaded object
					mat.PostScale(winProps.Width / objectSize.x,1,(winProps.Height - floorOffset)/ objectSize.z);

					// was: by snp.Postconcat(snp.Translate(transformataion) - with the loadedObject.TransformControl it is placed relative to snapPoint - so objectgeomery mustnt be moved
					mat.PostConcat(transformation.Matrix);					

					// scale - depth is saved in ObjSize , correct via depthCorrection and move so sothat it stick to the wall
					double moveInDepth = 0.5 * parentDepth - (elementContour.DepthCorrection + 0.5 * elementContour.ElementThickness);
	                
					// also adjust depending on rabbet depth 
					if(openProps != null)					
					{
						if(openProps.RabbetType == RabbetType.Outside)
							moveInDepth -= (openProps.RabbetDepth - elementContour.ElementThickness);
						else
							moveInDepth -= openProps.RabbetDepth;
					}

					// we use refNormal to move inside
					Vector3 vecInDepth = refNormal *  -moveInDepth;
					// concerning horizontal level no level offset is applied
					vecInDepth.z = 0.5 * floorOffset;

					mat.PostTranslate(vecInDepth);
					loadedObject.TransformControl.SetTransform(mat);
				}
				else
				{
					loadedObject.TransformControl.SetTransform(transformation);
				}
			}

			// well sill object is created 'in place',
			if(solidObject != null)
			{
				solidObject.TransformControl.SetTransform(transformation);
				// The sill solids are built in place, so they take only the element transform plus
				// the floor offset.
				solidObject.TransformControl.MoveBy(0,0,floorOffset);
			}
		}

		private void UpdateVisuMaterials()
		{
			//get all the different materials needed for drawing
			SillProperties sillprops = SillProps;
			visualizationMaterials.Clear();
			if(loadedMaterials != null)
				visualizationMaterials.AddRange(loadedMaterials);

			// update opening object visu materials
			if(sillprops != null)
			{
				// need this here since its used elsewhere
				if(sillprops.InsideMaterial != null && sillprops.OutsideMaterial != null)
				{
					// reset vis idx if instantiated
					sillprops.InsideMaterial.ResetVisuMaterialIndex();
					sillprops.OutsideMaterial.ResetVisuMaterialIndex();
					sillprops.Materials.UpdateVisuMaterials(visualizationMaterials);

					sillInsideMatID = sillprops.InsideMaterial.VisuMaterialIndex;
					sillOutsideMatID = sillprops.OutsideMaterial.VisuMaterialIndex;
				}
			}
		}

		private void ConstructSolidGeometryInternal()
		{
			BaseOpeningProperties openProps = OpeningProps;
			SillProperties sillProps = SillProps;
			if(openProps == null || sillProps == null || elementContour == null)
				return;

			sillProps.CreateSolids(solids,this,openProps,elementContour,sillInsideMatID,sillOutsideMatID);
		}


		private void UpdateSolidVisuObjects()
		{
			// dispose of old object
			if(solidObject != null)
			{
				// The sill materials are kept locked so that disposing the old node does not free
				// materials that are still in visualizationMaterials.
				if(sillInsideMatID >= 0 && sillInsideMatID < visualizationMaterials.Count)
					visualizationMaterials[sillInsideMatID].LockDispose = true;
				if(sillOutsideMatID >= 0 && sillOutsideMatID < visualizationMaterials.Count)
					visualizationMaterials[sillOutsideMatID].LockDispose = true;

				solidObject.LockDispose = false;
				SceneManager.DisposeSceneNode(solidObject);
				solidObject = null;
			}

			solidObject = SceneManager.CreateGroupNode();
			solidObject.GUID = ObjectGuid;

			// all solids
			foreach(Brivelin.CySolid.Solid solid in solids)
			{
				ISceneNode solidNode = solid.VisualizationObject(VisualizationMaterials);
				solidObject.AddChild(solidNode);
			}

			solidObject.Selectable = true;
			solidObject.LockDispose = true;
		}

		private void UpdateVisualMaterials()
		{
			if(visualizationObject == null)
				return;
			UpdateMaterials(visualizationObject);
		}

		private void UpdateMaterials(ISceneNode node)
		{
			if(node == null)
				return;

			// set materials first
			if(node.SolidMaterialIndex >= 0 && node.SolidMaterialIndex < visualizationMaterials.Count)
			{
				node.Material.CopyFrom(visualizationMaterials[node.SolidMaterialIndex],false);

				if(node.SolidMaterialIndex == sillInsideMatID && SillProps != null)
					node.TextureTransform.CopyValuesFrom(SillProps.Inside.TextureTransform);

				if(node.SolidMaterialIndex == sillOutsideMatID && SillProps != null)
					node.TextureTransform.CopyValuesFrom(SillProps.Outside.TextureTransform);
			}
			
			// now do a DFS
			for(int idx = 0;idx < node.ChildCount;idx++)
				UpdateMaterials(node.GetChild(idx));
		}

		private void UpdateSillText()
		{
			// check out if we already have a sill text associated with this object
			WindowRepresentationProperties winRepProps = WindowRepresentationProps;

			if(winRepProps == null)
				return;

			BSillText sillText = FindSillText();
			// Creates or removes the label to match ShowSillText.
			if(winRepProps.ShowSillText && sillText == null)
			{
				// have to create a sill text association ...
				TextProperties props = new TextProperties(typeof(BSillText),(int)BTextSubType.DefaultText);
				bool ok = props.ReadDefaults(new CyDialogDefaultsEventArgs(props,false));
				sillText = new BSillText(objectDocument,this,Application.ActiveView,props);
			}
			else if(!winRepProps.ShowSillText && sillText != null)
			{
				objectDocument.Remove(sillText);
				// see wheter we are inside a creation routine?;
				if(Document.DocUndoManager.CurrentEntry != null)
				{
					object stackTop = Document.DocUndoManager.CurrentEntry.ClonedObjStack.Peek();
					if(stackTop != null)
					{
						BaseWindow win = stackTop as BaseWindow;
						if(win != null)
						{
							if(win.ObjectGuid == objectGuid)
							{
								sillText.Parent = win;
							}
						}
					}
				}
			}
		}
		
		#endregion
	}
}
