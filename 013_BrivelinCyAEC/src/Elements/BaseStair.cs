using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Elements.Stair;

using Brivelin.CyAEC.Elements.Stair.StairMath;

namespace Brivelin.CyAEC.Elements
{
#region BaseStair...
	#region # class BaseStair
	[Serializable]
	//! Base stair.
	public class BaseStair : AECElement, IChildTextProvider
	{
		#region [fields]...
		private StaircaseBase mTheStairModel = null;
		private BStory parentStory = null;
		private Guid parentStoryGuid = Guid.Empty;
		private BaseOpening aperture = null;
		private Guid apertureGuid = Guid.Empty;
		private bool updateAperture = false;
		#endregion

		#region [constructors]...
		public BaseStair(Document doc, BStory story, BaseStairProperties properties)
			: base(doc)
		{
			//objectProps
			int index = objectProps.Add(properties);
			//visualizationMaterials
			visualizationMaterials.Clear();
			properties.Materials.CloneOrInstantiateVisuMaterials();
			properties.Materials.UpdateVisuMaterials(visualizationMaterials);
			properties.LevelChangeable = true;
			//parentStory
			parentStory = story;

			UpdateModifiedForced();
		}

		public BaseStair(BaseStairProperties properties)
			: base((Document)null)
		{
			// objectProps
			objectProps.Add(properties);
			//inputPoly
			if (properties.InputPolygon == null || properties.InputPolygon.PointCount < 2)
			{
				// Fewer than two input points are replaced with a default straight run 5 units
				// long along x, because the geometry code reads Points[0] and Points[1].
				properties.InputPolygon = new Poly3();
				int pointIndex = properties.InputPolygon.Points.Add(new Vector3(0, 0, 0));
				int index = properties.InputPolygon.Points.Add(new Vector3(5, 0, 0));
			}
			//visualizationMaterials
			visualizationMaterials.Clear();
			properties.Materials.InstantiateVisuMaterials(true);
			properties.Materials.UpdateVisuMaterials(visualizationMaterials);
			//init object
			properties.GetMaterialsIDs();			
			UpdateModifiedForced();
		}

		public BaseStair(BaseStair source)
			: base(source)
		{
			parentStory = source.parentStory;
			aperture = source.aperture;
		}
		#endregion

		#region [constructor serialization]...
		protected BaseStair(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The keys must match those written in GetObjectData. Story and aperture are restored
			// as Guids and resolved later in OnReconstructReferences.
			parentStoryGuid = (Guid)info.GetValue(A.PP.L(43707), typeof(Guid));
			apertureGuid = (Guid)info.GetValue(A.PP.L(43738), typeof(Guid));
		}
		#endregion
		 
		#region [public: methods]...
		#region General...
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue(A.PP.L(43707), parentStory != null ? parentStory.ObjectGuid : Guid.Empty);
			info.AddValue(A.PP.L(43738), aperture != null ? aperture.ObjectGuid : Guid.Empty);
		}

		public override bool IsMutableBy(Modifications modification)
		{
			// Not allowed: Scale, Stretch.
			if (FlagSet.AnyFlagsSet(modification, Modifications.Scale | Modifications.Stretch))
			{
				return false;
			}

			return true;
		}

		public override bool ApplyDataToObject(IList dataObjects, CyDialogChangeEventArgs eventArgs)
		{
			// The flag is set only when some incoming property set changes StairAperture.
			// UpdateModifiedForced then creates, rebuilds or removes the opening accordingly.
			updateAperture = false;
			bool locAperture = StairProps.StairAperture;
			for (int i = 0; i < dataObjects.Count; i++)
			{
				BaseStairProperties locProps = dataObjects[i] as BaseStairProperties;
				if (locProps != null)
				{
					if (locProps.StairAperture != locAperture)
					{
						updateAperture = true;
						break;
					}
				}
			}
			
			return base.ApplyDataToObject(dataObjects, eventArgs);
		}
		#endregion

		#region Events...
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			// Update visualization materials.
			visualizationMaterials.Clear();
			StairProps.Materials.UpdateVisuMaterials(visualizationMaterials);
			// Check visu model update.
			if ((eventArgs == null) || (eventArgs.EventArgs == null))
			{
				// With no dialog reason the geometry is rebuilt and the visual recreated
				// immediately. Closing the dialog, or any unknown reason, leaves the geometry as
				// it is.
				UpdateModifiedForced();
				visualizationObject = CreateVisualizationObject();
			}
			else
			{
				switch (eventArgs.EventArgs.Reason)
				{
					case DialogChangeReason.DialogClosed:
					default:
						{
							break;
						}
					case DialogChangeReason.OkButtonPressed:
						{
							this.UpdateVisualizationObject();
						}
						break;
					case DialogChangeReason.ApplyButtonPressed:
						{
							ConstructSolidGeometry();
							visualizationObject = CreateVisualizationObject();
						}
						break;
				}
			}
		}
		#endregion

		#region Move, Rotate, Mirror, Transform...
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
			StairProps.InputPolygon.Translate(translation);
			UpdateModifiedForced();
		}
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			Matrix4 locTMatrix = Matrix4.Rotation(center, axis, angle);
			// The input polygon is transformed before the base rotation runs, so the rebuilt
			// geometry already reflects the new orientation.
			UpdateModifiedForced(locTMatrix);
			base.Rotate(center, axis, angle, createUndoEntry);
		}
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			// Mirroring swaps the left and right input side so the walking side keeps the same
			// handedness. Middle stays unchanged.
			if (StairProps.InputMode != eStairSide.Middle)
			{
				if (StairProps.InputMode == eStairSide.Left)
				{
					StairProps.InputMode = eStairSide.Right;
				}
				else if (StairProps.InputMode == eStairSide.Right)
				{
					StairProps.InputMode = eStairSide.Left;
				}
			}
			base.Mirror(center, axis, createUndoEntry);
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
			if (StairProps.InputMode != eStairSide.Middle)
			{
				if (StairProps.InputMode == eStairSide.Left)
				{
					StairProps.InputMode = eStairSide.Right;
				}
				else if (StairProps.InputMode == eStairSide.Right)
				{
					StairProps.InputMode = eStairSide.Left;
				}
			}
			base.Mirror(plane, createUndoEntry);
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
			UpdateModifiedForced(matrix);
		}

		/// <summary>
		/// Transform params.
		/// </summary>
		internal void UpdateModifiedForced(Matrix4 matrix)
		{
			StairProps.InputPolygon.Transform(matrix);
			UpdateModifiedForced();
		}
		#endregion

		#region Clone...
		public override object Clone()
		{
			// A new Guid is assigned so the clone does not share identity with its source.
			// CloneUndo keeps the Guid.
			return new BaseStair(this) { objectGuid = Guid.NewGuid() };
		}

		public override bool PrepareForCopying(bool notifyDereferencedObjects,
			BaseObjectCollList origs, BaseObjectCollList copies)
		{
			// Override base version.
			bool result = base.PrepareForCopying(notifyDereferencedObjects, origs, copies);
			
			if (result)
			{
				int origIndex = copies.IndexOf(this);
				BaseStair orig = (origIndex >= 0 ? origs[origIndex] : null) as BaseStair;
				if (orig == null)
				{
					return false;
				}
				// The label is a separate object on the foil, found through its Parent. It is only
				// cloned here when the copy set does not already contain it.
				BStairText origText = orig.FindStairText();
				if (origText == null)
				{
					return result;
				}

				// Check if source label is included.
				if (origs.Contains(origText))
				{
					return result;
				}

				// Clone label of source.
				BStairText newText = null;
				if (origText.IsMutableBy(Modifications.Copy))
				{
					// By default we clone objects and create objects implicitly.
					newText = origText.Clone() as BStairText;
				}

				if (newText != null)
				{
					// Store mappings cloned object - original object (AFTER cloning!).
					newText.Tag = origText;

					// Add *everything* (source-to-clone mappings) to the collection lists.
					int origTextIndex = origs.Add(origText);
					int newTextIndex = copies.Add(newText);

					// CAUTION: here we modify all nested references of the label clone!
					if (newText.PrepareForCopying(false, origs, copies))
					{
						// Fire event to notify *application* about nested references.
						CopyObjectsEventArgs eventArgs = new CopyObjectsEventArgs(copies);
						orig.Document.FireObjectsCopyingEvent(eventArgs);
					}
					else
					{
						// If error occurred remove from collection lists.
						origs.Remove(origText);
						copies.Remove(newText);	
					}
				}				
			}

			return result;
		}

		public override object CloneUndo()
		{
			// Equal to default: The text is included as child 
			// element of stair and is clonded with undo clone call.
			return new BaseStair(this); 
		}
		#endregion

		#region Insert2DRep()...
		private void UpdateModifiedForced(Vector3 location, double stairAngle, ViewMan2D viewMan)
		{
			try
			{
				TextProperties textProps =
					new TextProperties(typeof(BStairText), 0);
				// Min. angle.
				double Min = Util.DegreesToRadians(-180);
				// Left limit.
				double Min0 = Util.DegreesToRadians(-90);
				// Right limit.
				double Max0 = Util.DegreesToRadians(90);
				// Max. angle.
				double Max = Util.DegreesToRadians(180);
				// Angle correction.
				double tmp = stairAngle - Max0;
				// The conditions fold the rotated angle back into the range -90° to 90°. For
				// example, a stairAngle of 270° gives tmp = 180° and then 360°, which is the same
				// direction as 0°. This is the same folding as in GetAutoAngle.
				if (tmp > Max0)
				{
					// Inside 180°-270°
					tmp = tmp + Max;
				}
				else if (tmp < Min0)
				{
					// Inside -360°-(-270°)
					tmp = tmp + Min;
				}
				textProps.Angle = tmp;

				string stairStepsAsString = StairProps.StairSteps.ToString();
				// Properties are multiplied by 100 and rounded to one decimal place. A StepHeight
				// of 0.1785 becomes "17.9".
				string stairHeightAsString = Util.Round(StairProps.StepHeight * 100, 1).ToString();
				string stairStepWidthAsString = Util.Round(StairProps.Going * 100, 1).ToString();
				textProps.Text = stairStepsAsString + A.PP.L(43763) + stairHeightAsString + A.PP.L(43770) + stairStepWidthAsString;

				// This throws if the active view is not a Form. The surrounding catch then logs
				// the error and no label is inserted.
				Graphics graphics = (Application.ActiveView as System.Windows.Forms.Form).CreateGraphics();
				double width = 0;
				double height = 0;
				if (V2DText.GetTextBoxDIN(graphics, textProps.Font, textProps.Text, ref width, ref height))
				{
					// A scale of 50 is used when no view manager is passed. The measured text box
					// is multiplied by the scale to give model units.
					double scale = 50;
					if (viewMan != null)
					{
						scale = viewMan.Scale;
					}
					width *= scale;
					height *= scale;
					
					//Text position.
					Matrix34 tmp1 =
						Matrix34.Translation(-0.750 * width, 0, 0) *
						Matrix34.RotationZ(-stairAngle) *
						Matrix34.Translation(location.x, location.y, 0);
					Matrix34 tmp2 =
						Matrix34.Translation(-0.5 * height, 0.5 * width , 0) *
						Matrix34.RotationZ(-tmp);
					Vector3 textPos = tmp1.Origin + tmp2.Origin;
					ViewMap2D viewMap = viewMan[0] as ViewMap2D;
					if (viewMap == null)
					{
						return;
					}
					// New children text.
					BStairText newText =
						new BStairText(Document, this, viewMap.View, textProps);
					newText.Move(textPos, false);
					// Insert to document model.
					Document.Insert(newText, Foil, Document.UndoMode.CreateItem);
				}
			}
			catch (System.Exception ex)
			{
				// Ok.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				if (viewMan is ViewManTopView)
				{
					// The model is built on demand. When it still cannot be built, the fallback
					// below draws the upward-facing faces of the old solids.
					if (mTheStairModel == null)
					{
						UpdateModifiedForced();
					}
					
					if (mTheStairModel != null)
					{
						#region New model...
						Poly3List solidList = new Poly3List();
						//get Solid from model
						StairStepBaseCollection curentStepsCollection =
							mTheStairModel.GetSteps(new StairStepBase(null, 0));						
						if (curentStepsCollection == null)
						{
							return;
						}

						foreach (StairStepBase step in curentStepsCollection)
						{
							Poly2 currentPoly = step.GetPoly2();
							if (currentPoly != null)
							{
								// Fewer than three points cannot form a closed area, so such
								// polygons are skipped.
								if (currentPoly.Points.Count > 2)
								{
									currentPoly.Closed = true;
									int poly3Id = solidList.Add(new Poly3(currentPoly));
								}
							}
						}

						LandingStaircaseBase landingStrairs = mTheStairModel as LandingStaircaseBase;
						if (landingStrairs != null)
						{
							foreach (CurveBaseEle curentEle in landingStrairs.ArcElements)
							{
								LandingElement landingArea = curentEle.Tag as LandingElement;
								if (landingArea != null)
								{
									Poly2 currentPoly = landingArea.GetPoly2(landingStrairs);
									if (currentPoly != null)
									{
										if (currentPoly.PointCount > 2)
										{
											int poly3Id = solidList.Add(new Poly3(currentPoly));
										}
									}
								}
							}
						}
						#endregion
						
						// For insert to LandingObject 
						StairReplacementDraw stairDraw = new StairReplacementDraw( viewMan, this, mTheStairModel );
						stairDraw.DrawReplacement(solidList);
					}
					else
					{
						#region Old code...
						foreach (Solid solid in solids)
						{
							foreach (Poly3Ex poly in solid.FacesPolys())
							{
								// Only faces whose normal points up more than 0.0001 are drawn, so
								// the plan view shows the treads and top surfaces.
								if (poly.GetPolygonPlane().Normal.z > 0.0001)
								{
									viewMan.InsertPoly3Ex(
										this,
										poly,
										LineProperties.Default,
										FillProperties.Empty,
										V2DObjectBehaviorFlags.Rep2D |
										V2DObjectBehaviorFlags.Boundary);
								}
							}
						}
						#endregion
					}
				}
				else
				{
					InsertSolid2DRep(
						viewMan,
						LineProperties.Default,
						FillProperties.Empty);
				}
			}
			catch (System.Exception ex)
			{
				// Ok.
				Logging.Log(this, ex.StackTrace, LoggingType.Error); 
			}
		}
		#endregion

		#region Insert3DRep()...
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			base.Insert3DRep(viewMan);
		}
		#endregion

		#region TypeName()...
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				default:
					return ResourceHelper.GetString(A.PP.L(22679));
				case TypeNameCase.Lower:
					return ResourceHelper.GetString(A.PP.L(22696));
				case TypeNameCase.Upper:
					return ResourceHelper.GetString(A.PP.L(22679));
			}
		}
		#endregion

		#region On...
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Text for model tree.
			args.PageDialog.Text = ResourceHelper.GetString(A.PP.L(22679));
			// Add default and application dialogs.
			IList dialogs = AddDialogPages(args);
			// Default dialog handling.
			args.PageDialog.DataEventHandling = PageEventHandlingType.ArithmeticDocument;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.ArithmeticDocument;
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.ArithmeticDocument;

			return dialogs;
		}

		// (used by AECManager).
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);

			AECElement childElement = eventArgs.Sender as AECElement;
			if (childElement != null)
			{
				if (childElement.Parent == this)
				{
					switch (eventArgs.Description)
					{
						case BaseObjectEventDescription.ObjectRemoved:
						case BaseObjectEventDescription.ObjectDeleted:
							// Child chceck.
							if (childElement is BaseOpening)
							{
								// The child is detached and removed before the aperture is
								// deleted. StairAperture is then cleared so a later rebuild does
								// not recreate the hole.
								DetachChildElement(childElement);
								RemoveChildElement(childElement, false);
								DeleteAperture();
								// Change property if needed.
								StairProps.StairAperture = false;
							}
							break;
						case BaseObjectEventDescription.ObjectCloned:
							// The cloned opening is adopted only when the stair has no aperture
							// and none is requested. It is then also cut into the ceiling found at
							// the hole's centre.
							if (aperture == null)
							{
								// Update property.
								if(!StairProps.StairAperture)
								{
									aperture = childElement as BaseOpening;
									StairProps.StairAperture = true;
									Poly2 holePoly = aperture.GetOpeningPoly2(BaseOpening.OpeningContourType.Inside);
									holePoly.Transform(aperture.Transformation.Matrix);
									BaseCeiling ceiling = FindCeilingAtCenter(holePoly);
									if (ceiling == null)
									{
										// There is no ceiling above opening.
										return;
									}
									AECManager.ChangeElement(ceiling, false);
									(aperture as BaseHole).AddOpeningToFloorAbove();
								}
							}
							break;
						case BaseObjectEventDescription.ObjectReferencesReseting:
						case BaseObjectEventDescription.ObjectReferencesReseted:
							// In the reactive pass only the existing hole is re-applied to the
							// floor above. Otherwise the aperture property is reset and the stair
							// rebuilt without one.
							if (eventArgs.Reactive)
							{
								if (aperture != null)
								{
									(aperture as BaseHole).AddOpeningToFloorAbove();
								}
								break;
							}
							StairProps.StairAperture = false;
							updateAperture = false;
							UpdateModifiedForced();
							break;
						default:
							break;
					}
				}
			}
		}
		
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			base.UpdateModified(eventArgs);

			switch (eventArgs.Description)
			{
				// Remove aperture from document model.
				case BaseObjectEventDescription.ObjectRemoved:
					Document.Remove(aperture, Document.UndoMode.None);
					break;
				// Remove aperture from document model.
				case BaseObjectEventDescription.ObjectCloned:
					if (eventArgs.Reactive)
					{
						if (eventArgs.Data != null)
						{
							BaseStair data = eventArgs.Data as BaseStair;
							if (data != null)
							{
								if (data.StairProps.StairAperture)
								{
									// Removes the aperture belonging to the stair that was cloned
									// from, so it is not carried over. A fresh aperture is created
									// after the rebuild below.
									Document.Remove(data.Aperture, Document.UndoMode.None, true, true);
								}
							}
						}
					}

					// Stair will be recalculated.
					BaseOpening locAperture = null;
					foreach(AECElement child in this.Children)
					{
						if(child is BaseOpening)
						{
							locAperture = (BaseOpening)child;
							break;
						}
					}

					// A child opening is detached when this stair holds no aperture reference of
					// its own, as happens with a copied child.
					if(aperture == null && locAperture != null)
					{
						RemoveChildElement(locAperture, false);
					}

					updateAperture = false;
					UpdateModifiedForced();
					CreateAndInsertAperture();
					break;
				default:
					break;
			}
		}

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();

			parentStory = Document.FindBaseObjectByGuid(parentStoryGuid) as BStory;
			aperture = Document.FindBaseObjectByGuid(apertureGuid) as BaseOpening;

			// Update dialogs.
			visualizationMaterials.Clear();
			StairProps.Materials.UpdateVisuMaterials(visualizationMaterials);
		}

		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();

			UpdateModifiedForced();

			if (FindStairText() == null)
			{
				// Insert new label to the document if it not exist (old model).
				Application.DocManager.DocumentLoaded += new DocumentEventHandler(OnDocumentLoaded);
			}
		}
		#endregion
		//Create U need renew Visualization Object(Get)
		public override ISceneNode GetVisualizationObject()
		{
			// The flag is read before the base call, because that call may create the object.
			// UpdateVisualizationObject then runs only for a newly created visual.
			bool flag = visualizationObject == null;
			ISceneNode visuObj = base.GetVisualizationObject();
			if (flag) UpdateVisualizationObject();

			return visuObj;
		}
		#region ConstructSolidGeometry()...
		//Create
		public override void ConstructSolidGeometry()
		{
			//when in Documentmodel, must Clear visualizationObject
			if (visualizationObject != null)
			{
				DisposeVisualizationObject(false);
			}

			// Collection of solids will be initialized by base call.
			base.ClearSolidGeometry();

			BaseStairProperties stairProps = StairProps;
			// Adjust z-coordinate.
			// New version of height groundFloor adjustment.
			Vector2 startPos = new Vector2(stairProps.InputPolygon.Points[0]);
			
			// Unit direction from the first to the second input point; the start point is later
			// pushed 0.300 along it. Normalize returns the original length, which nothing here
			// reads.
			Vector2 secondPos = new Vector2 (stairProps.InputPolygon.Points[1]) - startPos;
			double length = secondPos.Normalize();
			// Move the starting point further into the floor.
			startPos += secondPos * 0.300;
			// Without a parent story the level adjustment is skipped and LevelEnd keeps its stored
			// value, so a detached stair is built from its properties alone.
			if (ParentStory != null)
			{
				int index = stairProps.InputPolygon.PointCount - 1;
				Vector2 lastPos = new Vector2(stairProps.InputPolygon.Points[index]);

				// Unit direction from the last point back to the one before it. Subtracting 0.300
				// of it moves the end point 0.300 past the last input point, on the far side from
				// the second-to-last point.
				Vector2 secondLastPosZDiff = new Vector2(stairProps.InputPolygon.Points[index - 1]) - lastPos;
				secondLastPosZDiff.Normalize();
				// Move the endpoint into the floor.
				lastPos -= secondLastPosZDiff * 0.300;

				BStory adjacentStory = ParentStory.Building.GetAdjacentStory(ParentStory, true);

				// Primarily the changed z-coordinate is taken into account.
				if (stairProps.LevelChangeable)
				{
					if (adjacentStory != null)
					{
						double startLevel = ParentStory.LevelAtPos(startPos, StoryLevelType.FinishedFloor, false);
						double endLevel = adjacentStory.LevelAtPos(lastPos, StoryLevelType.FinishedFloor, false);

						// Rise measured between the finished floor at the shifted start point on
						// this story and at the shifted end point on the adjacent story. For
						// example, 0.05 and 2.80 give a LevelEnd of 2.75.
						stairProps.LevelEnd = endLevel - startLevel;
					}
					else
					{
						// We modify the property "StairHeight" and recalculate the model.
						stairProps.LevelEnd = ParentStory.Height;
					}
				}
			}
			if (CreateStairModel(stairProps))
			{
				// Create staircase solids.
				SolidCollList stairSolids = mTheStairModel.CreateSolids();
				if (stairSolids != null)
				{
					solids.AddRange(stairSolids);
				}
				// Create floor slightly broader than the staircase solid and
				// subtract the hole polygon from the floor.
				if (ParentStory != null)
				{
					Solid floorSolid = new Solid();
					// Make sure floor polygon is outside the floor polygon
					// of parent story.
					double side = stairProps.StairWidth * 4;
					// Thickness of new floor.
					double thickness = 2;
					// Currently "floor thickness" is not in the paren story anymore!
					double woodProtection = ParentStory.Props.FloorHeightPreset;
					// The box top sits FloorHeightPreset below the local zero and its bottom a
					// further 2 below that. With a 0.15 preset the box spans z from -2.15 to -0.15
					// before the level shift.
					double zPos = -(woodProtection + thickness);
					// Absolute z-coordinate of floor.
					floorSolid.Box(new Vector3(side, side, thickness));
					floorSolid.Translate(-side / 2, -side / 2, zPos);
					// Rotating by minus the atan2 of the first-segment direction aligns the box
					// edges with that direction, since the box is centred on the origin at this
					// point.
					floorSolid.Rotate(0, 0, -Util.Atan2(secondPos.y, secondPos.x));
					floorSolid.Translate(new Vector3(startPos));

					int index = stairProps.InputPolygon.PointCount - 1;
					startPos = new Vector2(stairProps.InputPolygon.Points[index]);
					secondPos = new Vector2(stairProps.InputPolygon.Points[index - 1]) - startPos;
					double length2 = secondPos.Normalize();

					// The floor solid goes into the stair model and not into solids, so the level
					// translation below does not move it.
					mTheStairModel.Add(floorSolid);

					double level = ParentStory.LevelAtPos(startPos, StoryLevelType.FinishedFloor, false);
					// Important: transform BaseStair that 
					// derived objects get notified - Cloned as well!
					foreach (Solid solid in solids)
					{
						// This shift must run on solids before the transformation is reset. Every
						// stair solid is raised to the finished-floor level under the last input
						// point.
						solid.Translate(0, 0, level);
					}

					// The transformation is rebuilt so that its translation is the input-polygon
					// centre at the stair's level. GetAutoPosition falls back to this value when
					// no model exists.
					transformation.Reset();
					Vector3 transVector = new Vector3(stairProps.InputPolygon.GetCenter());
					transVector.z = level;
					transformation.Move(transVector);
					// Hole polygon is inside floor polygon.
				}				
			}
		}
		#endregion

		// Calls for GeometryObject
		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}

		// Calls for CyStairObject
		public override void OnNewStoryInserted(BStory story, double offset)
		{
			base.OnNewStoryInserted(story, offset);
			// The old aperture reference is dropped and not deleted. The flag makes the rebuild
			// create a new one when the stair asks for it.
			DisconnectAperture();
			parentStory = story;
			updateAperture = StairProps.StairAperture;
			// Recalculate stairs model.
			UpdateModifiedForced();
		}

		public override void AfterNewStoryInserted(BStory story)
		{
			base.AfterNewStoryInserted(story);

			if (aperture == null)
			{
				CreateAndInsertAperture();
			}
		}

		public override void OnStoryHeightChanged(BStory story, double offset)
		{
			base.OnStoryHeightChanged(story, offset);
			// Update  stairs model.
			UpdateModifiedForced();
		}

		public override void OnFoilLevelChanged(BStory story, double offset)
		{
			base.OnFoilLevelChanged(story, offset);
			// Update  stairs model.
			UpdateModifiedForced();
		}

		#region #IChildTextProvider implementation
		public Vector3 GetAutoPosition(int childTextIndex)
		{
			if(mTheStairModel != null)
			{
				// The label is anchored at the first point of the walking line, with z set to 0.
				return new Vector3(mTheStairModel.CurveWalkingLine.GetPointsXY().Points[0], 0);
			}

			return transformation.ExtractTranslate();
		}

		public string GetAutoText(int childTextIndex)
		{
			string stairStepsAsString = StairProps.StairSteps.ToString();
			string stairHeightAsString = Util.Round(StairProps.StepHeight * 100, 1).ToString();
			string stairStepWidthAsString = Util.Round(StairProps.Going * 100, 1).ToString();
			return stairStepsAsString + A.PP.L(43763) + stairHeightAsString + A.PP.L(43770) + stairStepWidthAsString;
		}

		public double GetAutoAngle(int childTextIndex)
		{
			if (mTheStairModel != null)
			{
				// Normalize angle interval.
				Poly2 points = mTheStairModel.CurveWalkingLine.GetPointsXY();
				double stairAngle = points[1].SubtractNormalized(points[0]).Angle;
				// Min. angle.
				double Min = Util.DegreesToRadians(-180);
				// Left limit.
				double Min0 = Util.DegreesToRadians(-90);
				// Right limit.
				double Max0 = Util.DegreesToRadians(90);
				// Max. angle.
				double Max = Util.DegreesToRadians(180);
				// Angle correction.
				double tmp = stairAngle - Max0;
				if (tmp > Max0)
				{
					// Inside 180°-270°
					tmp = tmp + Max;
				}
				else if (tmp < Min0)
				{
					// Inside -360°-(-270°)
					tmp = tmp + Min;
				}
				
				return tmp; 
			}
			return 0;
		}

		public HAlignment GetAutoHAlign(int childTextIndex)
		{
			return HAlignment.Center;
		}

		public VAlignment GetAutoVAlign(int childTextIndex)
		{
			double angle = 0;
			if (mTheStairModel != null)
			{
				Poly2 points = mTheStairModel.CurveWalkingLine.GetPointsXY();
				angle = points[1].SubtractNormalized(points[0]).Angle;
			}
			// Angles of zero and above put the label below the line, and negative angles put it
			// above.
			if (angle > 0 || Util.NearEqual(angle, 0))
			{
				// Below.
				return VAlignment.Bottom;
			}
			else
			{
				// Above.
				return VAlignment.Top;
			}
		}
		#endregion
		#endregion

		#region [public: properties]...
		public StaircaseBase StairModel
		{
			get
			{
				return mTheStairModel;
			}
		}

		public BStory ParentStory
		{
			get
			{
				return parentStory;
			}
		}

		public BaseOpening Aperture
		{
			get
			{
				return aperture;
			}
		}

		internal BaseStairProperties StairProps
		{
			get
			{
				return objectProps.GetTypedObject(typeof(BaseStairProperties)) as BaseStairProperties;
			}
		}
		#endregion

		#region #public: functions
		public void DeleteAperture()
		{			
			if (aperture == null)
			{
				return;
			}
			// Cleanup aperture
			aperture.ClearSolidGeometry();
			aperture.Dispose();
			aperture = null;
		}

		public void CreateAndInsertAperture()
		{
			if (aperture != null)
			{
				// Don't fire an event because we're called inside an event handler!
				Document.Remove(aperture, Document.UndoMode.None, false, false);
				if (aperture != null)
				{
					aperture.ClearSolidGeometry();
					aperture.Dispose();
					aperture = null;
				}
			}

			if (!StairProps.StairAperture)
			{
				return;
			}

			if (Document == null || Foil == null)
			{
				// Aperture mustn't be streamed or the staircase must be in the building model.
				return; 
			}
			if (AECManager.GetEnvironment(Document) == null)
			{
				return;
			}

			//------------------------------------------------------
			// Opening polygon.
			if (parentStory == null)
			{
				// From foil.
				BFoil foil = Foil;
				// When the parent story is missing it is recovered from the foil, or from the
				// stored foil Guid when no foil object is present.
				parentStory = foil != null ? AECManager.GetStoryFromFoil(Document, foil) 
					: AECManager.GetStoryFromFoil(Document, objectFoilGuid);
			}

			if (parentStory == null)
			{
				return;
			}

			// Create aperture polygon.
			Poly2 holePoly = GetAperturePoly();
			if (holePoly == null)
			{
				// No aperture polygon could be created for some reason.
				return;
			}
			Vector2 center = holePoly.GetCenter();

			// Stair must stand just below the ceiling.
			BaseCeiling ceiling = FindCeilingAtCenter(holePoly);
			if (ceiling == null)
			{
				return;
			}

			// The contour is stored relative to the hole centre. The transformation below moves it
			// to the centre at mid-ceiling height.
			holePoly.Translate(-center.x, -center.y);
			BaseOpeningElementContour contour = new BaseOpeningElementContour();
			contour.Origin.CopyValuesFrom(holePoly.Points[0]);
			bool retval = contour.AddPoly(holePoly);

			// Hole properties.
			BasePropertiesCollList empty =
				Application.BaseProps.FindBasePropertiesList(typeof(BaseHole), 1);
			if (empty.Count == 0)
			{
				// Create default hole properties if none exist.
				int index = empty.Add(new BaseHoleProperties(HoleType.Ceiling));
			}

			// Transformation
			Transform3D transform = new Transform3D();
			// The z value is the foil plane plus the ceiling level plus half its thickness, which
			// puts the hole in the middle of the slab.
			transform.Move(new Vector3(center, Foil.WorkingPlane.PlanePoint.z + (ceiling.CeilingProps.Level + (0.5 * ceiling.CeilingProps.Thickness))));

			// Create the opening.
			aperture = new BaseHole(Document, this, contour, transform, Vector3.unitZ, empty, HoleType.Ceiling, false);
			
			// Insert aperture in document model.
			int recIndex = AddChildElement(aperture, false);
			// Insert aperture in ceiling.
			int apertureIndex = ceiling.AddOpening(aperture);
			
			Document.Insert(aperture, Foil, Document.UndoMode.None);
			(aperture as BaseHole).AddOpeningToFloorAbove();
			updateAperture = true;
		}

		public void DisconnectAperture()
		{
			aperture = null;
		}

		public Poly2 GetAperturePoly()
		{
			// Staircase polygon near walking line with 2/2 of the width.
			Poly2 aperturePoly = new Poly2();

			try
			{
				double woodProtection = 0;
				if (AECManager.GetEnvironment(Document) == null)
				{
					return null;
				}
				
				// AddCeilingAndFloorHeight is executed in project settings...
				double ceilingHeight = ParentStory.Props.CeilingHeightPreset;
				double floorHeight = ParentStory.Props.FloorHeightPreset;
				// This is the part of the story height left after the ceiling and floor presets.
				// For example, 2.75 minus (0.20 plus 0.15) gives 2.40.
				woodProtection = ParentStory.Height - (ceilingHeight + floorHeight);

				// The aperture's polygon should lay in walking line area. It's defined by the height of walking line point.
				aperturePoly = mTheStairModel.AperturePoly(woodProtection);
			}
			catch
			{
				// Create aperture polygon.
				// First attempt: we use staircase border lines for the hole polygon.
				aperturePoly.Points.AddRange(StairModel.CurveBorderLeft.GetPointsXY().Points);
				Poly2 tmpPoly = new Poly2();
				tmpPoly.Points.AddRange(StairModel.CurveBorderRight.GetPointsXY().Points);
				// Right curve traversal reverse!
				for (int i = tmpPoly.Points.Count - 1; i >= 0; i--)
				{
					aperturePoly.Points.Add(tmpPoly.Points[i]);
				}
				aperturePoly.Closed = true;
			}

			return aperturePoly;
		}

		public Solid GetReplacementSolid(double offset, double addHeight, bool aboveStair)
		{
			SolidCollList detectedSolids;
			// Replacement solid generation method builds up a solid 
			// from the boundary of the visualization.
			Solid result = mTheStairModel.ReplacementSolid(offset, addHeight, aboveStair, out detectedSolids);
			// The BOO database might miss floor solids that
			// stair solids are involved with. Only allow NO collisions.
			if (detectedSolids != null && detectedSolids.Count > 0)
			{
				return null;
			}
			return result;
		}
		#endregion

		#region #private: functions
		/// <summary>
		/// Creates a new stair model.
		/// </summary>
		/// <param name="props">The object that contains all stair properties.</param>
		/// <returns></returns>
		public static StaircaseBase NewStairModel(BaseStairProperties props)
		{
			try
			{
				StaircaseBase staircaseModel = null;

				switch (props.StairType)
				{
					case eStairType.WoodenStaircase:
						staircaseModel = new A.WoodenFlight(props);
						break;
					case eStairType.SolidStaircase:
					// Unknown stair types fall back to the solid small-landing model.
					default:
						staircaseModel = new L_SolidStair(props);
						break;
					case eStairType.WoodenLanding:
						staircaseModel = new L_WoodenTraditional(props);
						break;
					case eStairType.SolidLanding:
						staircaseModel = new L_SolidStair(props);
						break;
				}

				return staircaseModel;
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		public BStairText FindStairText()
		{
			if (objectFoil != null)
			{
				IIBaseObjectEnumerator iter = objectFoil.BaseObjectList.GetEnumerator();
				while (iter.MoveNext())
				{
					BStairText bstairText = iter.Current as BStairText;
					if (bstairText != null)
					{
						// No IsConsructed or IsDisposed check!
						if (bstairText.Parent == this)
						{
							return bstairText;
						}
					}
				}
			}

			return null;
		}

		void OnDocumentLoaded(DocumentEventArgs e)
		{
			TextProperties textProps =
				new TextProperties(typeof(BStairText), 0);
			textProps.ReadDefaults(new CyDialogDefaultsEventArgs(textProps, false));

			// Trying to get position information to asssist user.
			// just called in FloorPlan
			BStairText newText =
				new BStairText(objectDocument, this, Application.ActiveView, textProps);
			// The text places itself at GetAutoPosition; a Move would shift it further and end
			// its automatic placement.
			objectDocument.Insert(newText, Foil, Document.UndoMode.None);
			
			FireBaseObjectModifiedEvent(BaseObjectEventDescription.ObjectModified, null);
			// The handler unsubscribes itself so the label is created only once per stair, even
			// when more documents load later.
			Application.DocManager.DocumentLoaded -= OnDocumentLoaded;
		}

		/// <summary>
		/// Find ceiling in aimed parent story.
		/// </summary>
		/// <param name="holePoly">The polygon where to search for a ceiling.</param>
		/// <returns>Null if no ceiling has been found.</returns>
		private BaseCeiling FindCeilingAtCenter(Poly2 holePoly)
		{
			// Find ceiling for proper stair insertion.
			BEnvironment env = AECManager.GetEnvironment(Document);
			if (env == null)
			{
				return null;
			}
			return env.GetObjectAtPos(ObjectSearchScope.GivenObject, parentStory,
				typeof(BaseCeiling), holePoly.GetCenter()) as BaseCeiling;
		}

		private bool CreateStairModel(BaseStairProperties stairProps)
		{
			// The stair height is only overwritten when the span is larger than
			// DefaultOpeningExtrudeFaces. Otherwise the StairHeight stored in the properties is
			// kept.
			if (stairProps.LevelEnd - stairProps.LevelStart > DefaultOpeningExtrudeFaces)
			{
				// Adjust stair property with height.
				stairProps.StairHeight = stairProps.LevelEnd - stairProps.LevelStart;					
			}

			mTheStairModel = NewStairModel(stairProps);
			// Stair might be too high (above ceiling)!
			if (mTheStairModel.Compute() == false)
			{
				return false;
			}
			return true;
		}

		private void UpdateModifiedForced()
		{
			try
			{
				ConstructSolidGeometry();

				// The aperture is only touched when the flag is set. An existing aperture is
				// reshaped, and a missing one is created.
				if (updateAperture)
				{
					// Fix opening.
					if (aperture != null)
					{
						// Can happen if ApplyDataToObject is used
						// with unmodified controls.
						UpdateAperturePoly();
					}
					else
					{
						// Create our opening for BOO ceiling intersection.
						CreateAndInsertAperture();
					}
				}
			}
			catch (System.Exception ex)
			{
				// Ok.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		private Solid CreateExtrudedCutter()
		{
			Poly2 holePoly = GetAperturePoly();
			if (holePoly == null)
			{
				return null;
			}

			// Extrude floor polygon.
			Poly3 floorPoly = new Poly3(holePoly, 3.7);
			floorPoly.Revert();

			// Move disk in negativ z-direction to make sure it will cut
			// through the ceiling.
			Vector3 transVector = new Vector3();
			transVector.x = 0;
			transVector.y = 0;
			transVector.z = -0.5;

			// Opening polygon.
			Solid oSolid = new Solid();
			oSolid.Sweep(floorPoly, transVector);

			return oSolid;
		}

		private void UpdateAperturePoly()
		{
			if (!StairProps.StairAperture)
			{
				// Check undefined state.
				if (aperture != null)
				{
					Document.Remove(aperture, Document.UndoMode.None, false, true);
					DeleteAperture();
				}
				return;
			}

			Poly2 aperturePoly = GetAperturePoly();
			if (aperturePoly == null)
			{
				// No aperture poly could be created.
				return;
			}

			// Make backup of drawing state.			
			bool enabled =
				Document.DisableAllViewMans(ViewManEnableToggleFlags.RepresentationsOnly);
			try
			{
				Document.ViewManRemove(this.aperture, false);

				Vector2 center = aperturePoly.GetCenter();
				aperturePoly.Translate(-center.x, -center.y);

				aperture.ElementContour.Clear();
				aperture.ElementContour.Origin.CopyValuesFrom(aperturePoly.Points[0]);
				bool retval = aperture.ElementContour.AddPoly(aperturePoly);
				BBox2 bbox = aperture.ElementContour.GetBBox();
				aperture.Width = bbox.Width;
				aperture.Height = bbox.Height;

				// Notify aperture recipient that original object has been changed.
				Vector3 transVector = aperture.Transformation.ExtractTranslate();
				// The aperture keeps its existing z and moves only in x and y to the new hole
				// centre.
				transVector.x = center.x;
				transVector.y = center.y;

				aperture.Transformation.Reset();
				aperture.Transformation.Move(transVector);
				aperture.ConstructSolidGeometry();
				BaseObjectEventArgs eventArgs =
					new BaseObjectEventArgs(aperture, BaseObjectEventDescription.ObjectModified, null);
				// A modified event is sent so the ceiling holding the opening recomputes its cut.
				aperture.UpdateModified(eventArgs);
				
				Document.ViewManInsert(this.aperture, false);
			}
			finally
			{
				if (enabled)
				{
					Document.EnableAllViewMans(true);
				}
			}
		}
		#endregion
		
	}
	#endregion
	#endregion

}
