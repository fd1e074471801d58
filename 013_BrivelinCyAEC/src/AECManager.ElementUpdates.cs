using System;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;

namespace Brivelin.CyAEC
{
	public sealed partial class AECManager
	{
		/// <summary>
		/// Registers 22 element types with the application's object catalog. Each type is filed
		/// under one of five group captions, and each caption is read from resources once before
		/// the calls.
		/// </summary>
		public static void RegisterAECBaseObjectTypes()
		{
			var text = ResourceHelper.GetString("Catalog.Group.Walls");
			var text2 = ResourceHelper.GetString("Catalog.Group.Openings");
			var text3 = ResourceHelper.GetString("Catalog.Group.Roofs");
			var text4 = ResourceHelper.GetString("Catalog.Group.Stairs");
			var text5 = ResourceHelper.GetString("Catalog.Group.TextObjects");
			// Every call passes the group caption, the element type and a display name looked up
			// from resources by a key that mostly mirrors the type name.
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseWall), ResourceHelper.GetString("Catalog.Objects.BaseWall"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseCeiling), ResourceHelper.GetString("Catalog.Objects.BaseCeiling"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseFloor), ResourceHelper.GetString("Catalog.Objects.BaseFloor"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseSupport), ResourceHelper.GetString("Catalog.Objects.BaseSupport"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseFoundation), ResourceHelper.GetString("Catalog.Objects.BaseFoundation"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseChimney), ResourceHelper.GetString("Catalog.Objects.BaseChimney"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseHole), ResourceHelper.GetString("Catalog.Objects.BaseHole"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseCutOut), ResourceHelper.GetString("Catalog.Objects.BaseCutOut"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(BaseBearer), ResourceHelper.GetString("Catalog.Objects.BaseBearer"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text2, typeof(BaseWindow), ResourceHelper.GetString("Catalog.Objects.BaseWindow"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text2, typeof(BaseWindowConstruction), ResourceHelper.GetString("Catalog.Objects.BaseWindowConstruction"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text2, typeof(BaseDoor), ResourceHelper.GetString("Catalog.Objects.BaseDoor"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text2, typeof(BaseInternalCladding), ResourceHelper.GetString("Catalog.Objects.BaseInternalCladding"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text3, typeof(BaseRoofWindow), ResourceHelper.GetString("Catalog.Objects.BaseRoofWindow"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text4, typeof(BEstate), ResourceHelper.GetString("Catalog.Objects.BEstate"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text4, typeof(Elements.Terrain.BaseTerrain), ResourceHelper.GetString("Catalog.Objects.BaseTerrain"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text4, typeof(Elements.Terrain.BaseTerrainElement), ResourceHelper.GetString("Catalog.Objects.BaseTerrainElement"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text4, typeof(Elements.Terrain.BaseTerrainShaper), ResourceHelper.GetString("Catalog.Objects.BaseTerrainShaper"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text5, typeof(Model.BRoomText), ResourceHelper.GetString("Catalog.Objects.BaseRoomText"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text5, typeof(Elements.Openings.BSillText), ResourceHelper.GetString("Catalog.Objects.BaseSillText"));
			Brivelin.CyCore.Application.RegisterBaseObjectType(text5, typeof(Elements.Stair.BStairText), ResourceHelper.GetString("Catalog.Objects.BaseStairText"));
			// DivideRoomWall goes into the walls group like the first nine types. It is simply
			// registered after the text objects.
			Brivelin.CyCore.Application.RegisterBaseObjectType(text, typeof(DivideRoomWall), ResourceHelper.GetString("Catalog.Objects.DivideRoomWall"));
		}

		/// <summary>
		/// Recomputes the wall intersections for every wall that is a direct child of the dormer,
		/// then refreshes clipping. It does nothing when the dormer or its environment is null.
		/// </summary>
		public static void UpdateDormer(BaseDormer dormer)
		{
			if (dormer == null)
			{
				return;
			}
			var bEnvironment = GetEnvironment(dormer.Document);
			if (bEnvironment == null)
			{
				return;
			}
			// The rebuild mode read here is written back in the finally block, whatever the calls
			// inside do to it and even if they throw.
			var rebuildMode = bEnvironment.RebuildMode;
			try
			{
				// This one list is shared by the remove and add calls for every wall in the loop,
				// so results pile up across walls rather than per wall.
				var baseObjectCollList = new Brivelin.CyCore.Collections.BaseObjectCollList();
				// The story current in the environment's current building supplies the foil, not a
				// story looked up from the dormer itself.
				var currentStory = bEnvironment.CurrentBuilding.CurrentStory;
				var enumerator = dormer.Children.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						var baseWall = enumerator.Current as BaseWall;
						if (baseWall == null)
						{
							continue;
						}
						// Each wall is reset first. It is then taken out of the intersection on
						// the current foil and added back with IntersectionMode.Always, so its
						// joins are worked out again against that same foil, and finally it is
						// rebuilt.
						baseWall.Reset();
						Elements.Wall.WallIntersector.RemoveOneWallEx(baseWall, currentStory.CurrentFoil, currentStory, false, baseObjectCollList);
						Elements.Wall.WallIntersector.AddOneWall(baseWall, currentStory.CurrentFoil, IntersectionMode.Always, false, false, baseObjectCollList);
						baseWall.Rebuild(false);
					}
				}
				finally
				{
					// The enumerator is disposed when it implements IDisposable, as a foreach loop
					// would do.
					var enumerator2 = enumerator as IDisposable;
					if (enumerator2 != null)
					{
						enumerator2.Dispose();
					}
				}
				// Clipping is refreshed once after all walls are processed, not once per wall.
				UpdateClipping(bEnvironment.Document);
				return;
			}
			finally
			{
				bEnvironment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Clears the environment's ChangedStory and rebuilds the terrain object when one exists.
		/// Without a document or environment it does nothing.
		/// </summary>
		public static void UpdateClipping(Brivelin.CyCore.Document doc)
		{
			if (doc == null)
			{
				return;
			}
			var bEnvironment = GetEnvironment(doc);
			if (bEnvironment == null)
			{
				return;
			}
			var rebuildMode = bEnvironment.RebuildMode;
			try
			{
				bEnvironment.ChangedStory = null;
				if (bEnvironment.Terrain.TerrainObject != null)
				{
					bEnvironment.Terrain.TerrainObject.Rebuild(false);
				}
				return;
			}
			finally
			{
				bEnvironment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Sends the wall straight to ChangeWall. Unlike ChangeElement, it skips the
		/// IsHandledByAECManagerIntersection check and the rebuild-mode save, and it does not route
		/// bearers elsewhere.
		/// </summary>
		public static void UpdateOneWall(BaseWall wall, bool transformed, bool reactive)
		{
			if (wall == null)
			{
				return;
			}

			BEnvironment environment = AECManager.GetEnvironment(wall.Document);

			if (environment == null)
				return;

			AECManager.ChangeWall(environment, wall, transformed, reactive);

		}
		
		/// <summary>
		/// Shorthand for the three-argument overload with transformed set to false.
		/// </summary>
		public static void UpdateOneWall(BaseWall wall, bool reactive)
		{
			AECManager.UpdateOneWall(wall, false, reactive);
		}
		
		/// <summary>
		/// Maps a base-object event to an insert, remove or change of the element. Reasons not
		/// listed in the switch leave the element untouched.
		/// </summary>
		public static void UpdateIntersection(AECElement element, Brivelin.CyCore.BaseObjectEventDescription reason, bool reactive)
		{
			Brivelin.CyCore.Document document = element.Document;

			if (document == null)
			{
				return;
			}
			BEnvironment environment = AECManager.GetEnvironment(document);
			if (environment == null)
			{
				return;
			}
			switch (reason)
			{
				// Both the copy-inserted event and its end marker trigger a full insert, so an
				// element that raises both is inserted twice.
				case Brivelin.CyCore.BaseObjectEventDescription.InsertedCopy:
				case Brivelin.CyCore.BaseObjectEventDescription.InsertedCopyEnd:
					AECManager.InsertElement(element);

					break;

				case Brivelin.CyCore.BaseObjectEventDescription.RemovedCopy:
				case Brivelin.CyCore.BaseObjectEventDescription.RemovedCopyEnd:
					// No foil is passed, so the remove handlers get null for the foil.
					AECManager.RemoveElement(element, null);
					break;

				case Brivelin.CyCore.BaseObjectEventDescription.Changed:
					AECManager.ChangeElement(element, reactive);
					break;

				// Every rotation, including the 90, 180 and 270 degree cases, counts as a
				// transformed change. A plain Changed event passes transformed as false.
				case Brivelin.CyCore.BaseObjectEventDescription.RotatedBy90:
				case Brivelin.CyCore.BaseObjectEventDescription.RotatedBy180:
				case Brivelin.CyCore.BaseObjectEventDescription.RotatedBy270:
				case Brivelin.CyCore.BaseObjectEventDescription.RotatedByAnyAngle:
					AECManager.ChangeElement(element, true, reactive);
					break;

			}

		}

		/// <summary>
		/// Inserts the element again only when it is a wall. Every other handled type passes
		/// through with no effect. The third argument to InsertWall is false here, while
		/// InsertElement passes true.
		/// </summary>
		public static void ReInsertElement(AECElement element)
		{
			if (!element.IsHandledByAECManagerIntersection())
				return;

			Document document = element.Document;

			if (document == null)
				return;

			BEnvironment environment = AECManager.GetEnvironment(document);

			if (environment == null)
				return;
			if (element is BaseWall)
			{
				AECManager.InsertWall(environment, element as BaseWall, false);
			}

		}

		/// <summary>
		/// Sends a new element to the matching Insert handler by type. Elements that report they
		/// are not handled by the manager's intersection are ignored.
		/// </summary>
		public static void InsertElement(AECElement element)
		{
			if (!element.IsHandledByAECManagerIntersection())
				return;

			Document document = element.Document;

			if (document == null)
				return;

			BEnvironment environment = AECManager.GetEnvironment(document);

			if (environment == null)
				return;

			var rebuildMode = environment.RebuildMode;
			try
			{
				// The terrain check does not return, so a terrain element is recorded as the
				// terrain object and then still runs through the type checks below.
				if (element is Elements.Terrain.BaseTerrainElement || element is Elements.Terrain.BaseTerrainShaper)
				{
					environment.SetTerrainObject(element);
				}
				// Bearers are kept out of the wall branch so that they reach InsertBearer at the
				// end. The checks run in order, and the first type that matches wins.
				if (element is BaseWall && !(element is BaseBearer))
				{
					AECManager.InsertWall(environment, element as BaseWall, true);
					return;
				}
				if (element is Elements.Roof.AECRoofElement)
				{
					AECManager.InsertRoofElement(environment, element as Elements.Roof.AECRoofElement);
					return;
				}
				if (element is BaseOpening)
				{
					AECManager.InsertDoorWindow(environment, element as BaseOpening);
					return;
				}
				// Ceilings are only inserted here if they did not already match the opening branch
				// above.
				if (element is BaseCeiling)
				{
					AECManager.InsertOpeningInCeiling(environment, element as BaseCeiling);
					return;
				}
				if (element is BaseChimney)
				{
					AECManager.InsertChimney(environment, element as BaseChimney);
					return;
				}
				if (element is BaseSupport)
				{
					AECManager.InsertSupport(environment, element as BaseSupport);
					return;
				}
				if (element is BaseFloor)
				{
					AECManager.InsertBaseFloor(environment, element as BaseFloor);
					return;
				}
				if (element is BaseBearer)
				{
					AECManager.InsertBearer(environment, element as BaseBearer);
				}
			}
			finally
			{
				environment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Removes an element from the intersection structures, using the same type-ordered
		/// dispatch as InsertElement. The foil, which may be null, is forwarded only to the wall,
		/// bearer and support handlers.
		/// </summary>
		public static void RemoveElement(AECElement element, Brivelin.CyCore.BFoil foil)
		{

			if (!element.IsHandledByAECManagerIntersection())
				return;

			Document document = element.Document;

			if (document == null)
				return;

			BEnvironment environment = AECManager.GetEnvironment(document);

			if (environment == null)
				return;

			var rebuildMode = environment.RebuildMode;
			try
			{
				// As with insert, bearers skip the wall branch and go to RemoveBearer.
				if (element is BaseWall && !(element is BaseBearer))
				{
					AECManager.RemoveWall(environment, element as BaseWall, foil);
					return;
				}
				if (element is BaseBearer)
				{
					AECManager.RemoveBearer(environment, element as BaseBearer, foil);
					return;
				}
				if (element is BaseRoof || element is BaseDormer)
				{
					AECManager.RemoveRoof(environment, element as BaseRoof);
					return;
				}
				if (element is BaseOpening)
				{
					AECManager.RemoveDoorWindow(environment, element as BaseOpening);
					return;
				}
				if (element is BaseCeiling)
				{
					AECManager.RemoveOpeningInCeiling(environment, element as BaseCeiling);
					return;
				}
				if (element is BaseChimney)
				{
					AECManager.RemoveChimney(environment, element as BaseChimney);
					return;
				}
				if (element is BaseSupport)
				{
					AECManager.RemoveSupport(environment, element as BaseSupport, foil);
					return;
				}
				// Terrain is checked last here, so the terrain object is cleared only when no
				// earlier branch has already returned.
				if (element is Elements.Terrain.BaseTerrainElement || element is Elements.Terrain.BaseTerrainShaper)
				{
					environment.ClearTerrainObject(element);
				}
			}
			finally
			{
				environment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Sends a changed element to its type's Change handler through a chain in which the first
		/// type that matches wins. Bearers are excluded from the wall branch, and dormers are
		/// tested after roofs.
		/// </summary>
		public static void ChangeElement(AECElement element, bool transformed, bool reactive)
		{

			if (!element.IsHandledByAECManagerIntersection())
				return;

			Document document = element.Document;

			if (document == null)
				return;

			BEnvironment environment = AECManager.GetEnvironment(document);

			if (environment == null)
				return;

			var rebuildMode = environment.RebuildMode;
			try
			{
				// Only the wall branch takes the transformed and reactive flags. The other
				// handlers get just the environment and the element.
				if (element is BaseWall && !(element is BaseBearer))
				{
					AECManager.ChangeWall(environment, element as BaseWall, transformed, reactive);
				}
				else
				{
					if (element is BaseBearer)
					{
						AECManager.ChangeBearer(environment, element as BaseBearer);
					}
					else
					{
						if (element is BaseCeiling)
						{
							AECManager.ChangeOpeningInCeiling(environment, element as BaseCeiling);
						}
						else
						{
							if (element is BaseChimney)
							{
								AECManager.ChangeChimney(environment, element as BaseChimney);
							}
							else
							{
								if (element is BaseInternalCladding)
								{
									AECManager.ChangeInternalCladding(environment, element as BaseInternalCladding);
								}
								else
								{
									if (element is BaseSupport)
									{
										AECManager.ChangeSupport(environment, element as BaseSupport);
									}
									else
									{
										if (element is BaseRoof)
										{
											AECManager.ChangeRoof(environment, element as BaseRoof);
										}
										else
										{
											if (element is BaseDormer)
											{
												AECManager.ChangeDormer(environment, element as BaseDormer);
											}
											else
											{
												if (element is BaseOpening)
												{
													AECManager.ChangeDoorWindow(environment, element as BaseOpening);
												}
												else
												{
													if (element is BaseFloor)
													{
														AECManager.ChangeBaseFloor(environment, element as BaseFloor);
													}
													else
													{
														if (element is BaseStair)
														{
															AECManager.ChangeStair(environment, element as BaseStair);
														}
														else
														{
															if (element is Elements.Terrain.BaseTerrainElement || element is Elements.Terrain.BaseTerrainShaper)
															{
																AECManager.ChangeTerrainElement(environment, element);
															}
														}
													}
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				// An exception from any handler is logged with its stack trace and not rethrown. A
				// caller looping over elements therefore goes on to the next one.
				Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
			}
			finally
			{
				// The rebuild mode is restored after the catch as well, so a logged failure still
				// leaves it as it was on entry.
				environment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Shorthand for the three-argument overload with transformed set to false.
		/// </summary>
		public static void ChangeElement(AECElement element, bool reactive)
		{
			AECManager.ChangeElement(element, false, reactive);
		}

		/// <summary>
		/// Marks the story that owns the foil as the environment's ChangedStory. A null or empty
		/// object list, a missing document or a missing environment leaves it untouched. The
		/// objects themselves are not inspected.
		/// </summary>
		public static void InsertElements(BFoilAEC foil, Brivelin.CyCore.Collections.BaseObjectCollList objects)
		{
			if (objects == null || objects.Count == 0)
			{
				return;
			}
			var document = foil.Document;
			if (document == null)
			{
				return;
			}
			var bEnvironment = GetEnvironment(document);
			if (bEnvironment == null)
			{
				return;
			}

			var rebuildMode = bEnvironment.RebuildMode;

			try
			{
				// GetStoryFromFoil may return null. In that case ChangedStory is set to null.
				var story = AECManager.GetStoryFromFoil(document, foil);
				bEnvironment.ChangedStory = story;
			}
			finally
			{
				bEnvironment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Same as InsertElements, except that it also does nothing during undo or redo groups.
		/// </summary>
		public static void RemoveElements(Brivelin.CyCore.BFoil foil, Brivelin.CyCore.Collections.BaseObjectCollList objects)
		{
			if (objects == null || objects.Count == 0)
			{
				return;
			}
			var document = foil.Document;
			if (document == null)
			{
				return;
			}
			var bEnvironment = AECManager.GetEnvironment(document);
			if (bEnvironment == null)
			{
				return;
			}
			// While the undo manager's current entry is an undo group or a redo group, the removal
			// is skipped here, so ChangedStory keeps its earlier value.
			if (document.DocUndoManager.CurrentEntry != null
				&& (document.DocUndoManager.CurrentEntry.TheType == Brivelin.CyCore.UndoRedo.UndoManager.UndoType.UndoGroup
				|| document.DocUndoManager.CurrentEntry.TheType == Brivelin.CyCore.UndoRedo.UndoManager.UndoType.RedoGroup))
			{
				return;
			}

			var rebuildMode = bEnvironment.RebuildMode;

			try
			{
				var story = AECManager.GetStoryFromFoil(document, foil);
				bEnvironment.ChangedStory = story;
			}
			finally
			{
				bEnvironment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Prepares a transform of several objects on a foil. It returns early for an empty list, a
		/// missing document or environment, or a foil with no story.
		/// </summary>
		public static void InitializeTransformElements(Brivelin.CyCore.BFoil foil, Brivelin.CyCore.Collections.BaseObjectCollList objects)
		{
			if (objects == null || objects.Count == 0)
			{
				return;
			}
			// A selection of exactly one object stops here. Only lists with two or more objects go
			// on.
			if (objects.Count == 1)
			{
				return;
			}
			var document = foil.Document;
			if (document == null)
			{
				return;
			}
			var bEnvironment = AECManager.GetEnvironment(document);
			if (bEnvironment == null)
			{
				return;
			}

			var story = AECManager.GetStoryFromFoil(document, foil);

			if (story == null)
			{
				return;
			}
			var rebuildMode = bEnvironment.RebuildMode;

			try
			{
				Brivelin.CyCore.Collections.BaseObjectCollList baseObjectCollList = new Brivelin.CyCore.Collections.BaseObjectCollList();
				var enumerator = objects.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						var baseWall = enumerator.Current as BaseWall;
						if (baseWall != null)
						{
							baseObjectCollList.Add(baseWall);
						}
					}
				}
				finally
				{
					var enumerator2 = enumerator as IDisposable;
					if (enumerator2 != null)
					{
						enumerator2.Dispose();
					}
				}
				return;
			}
			catch
			{
				bEnvironment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Recomputes every transformed AEC element after a transform, while wall and room clipping
		/// is switched off. Objects that are not AECElement are skipped.
		/// </summary>
		public static void FinalizeTransformElements(Brivelin.CyCore.BFoil foil, Brivelin.CyCore.Collections.BaseObjectCollList transformedObjects, object transformData)
		{
			if (transformedObjects == null || transformedObjects.Count == 0)
			{
				return;
			}
			var document = foil.Document;
			if (document == null)
			{
				return;
			}
			var story = GetStoryFromFoil(document, foil);
			if (story == null)
			{
				return;
			}

			// The flag records whether clipping was actually disabled, so that it is re-enabled
			// only in that case.
			bool clippingDisabled = false;

			try
			{
				clippingDisabled = DisableWallsAndRoomClipping();
				var enumerator = transformedObjects.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						var current = enumerator.Current;
						var aECElement = current as AECElement;
						if (aECElement != null)
						{
							// Each element is changed with transformed set to true and reactive
							// set to false. ChangeElement itself checks the document and
							// environment for each element.
							ChangeElement(aECElement, true, false);
						}
					}
				}
				finally
				{
					var enumerator2 = enumerator as IDisposable;
					if (enumerator2 != null)
					{
						enumerator2.Dispose();
					}
				}
			}
			catch
			{
			}

			// The empty catch lets control reach this point even if the loop throws, so clipping
			// that was disabled is always switched back on.
			if (clippingDisabled)
				EnableWallsAndRoomClipping();
		}

		/// <summary>
		/// Marks a new story as changed. It rebuilds the terrain when the story's vertical range
		/// reaches the terrain's top level.
		/// </summary>
		public static void AddStory(BStory story)
		{
			var document = story.Document;
			if (document == null)
			{
				return;
			}
			var bEnvironment = GetEnvironment(document);
			if (bEnvironment == null)
			{
				return;
			}
			if (bEnvironment.CurrentBuilding == null)
			{
				return;
			}
			var rebuildMode = bEnvironment.RebuildMode;
			try
			{
				bEnvironment.ChangedStory = story;
				if (bEnvironment.Terrain.TerrainObject != null)
				{
					// This is the story's upper bound. For example, Level 0 and Height 2.5 give
					// 2.5.
					var num = story.Level + story.Height;
					// The terrain is rebuilt only when the story starts below TopLevel and ends at
					// or above it. With TopLevel 1, the range 0 to 2.5 triggers a rebuild, while a
					// story at Level 3 does not.
					if (story.Level < bEnvironment.Terrain.TopLevel && num >= bEnvironment.Terrain.TopLevel)
					{
						bEnvironment.Terrain.TerrainObject.Rebuild(false);
					}
				}
			}
			finally
			{
				bEnvironment.RebuildMode = rebuildMode;
			}
		}

		/// <summary>
		/// Refreshes the floor of each room referenced by the segments on the wall's sides. It does
		/// nothing if the wall has no environment.
		/// </summary>
		public static void UpdateRooms(BaseWall wall)
		{
			var environment = GetEnvironment(wall.Document);
			if (environment == null)
				return;
			// i takes only the values 0 and 2, so wall sides 1 and 3 are never visited.
			for (int i = 0; i < 4; i += 2)
			{
				var enumerator = wall.WallSides[i].Segments.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						var current = enumerator.Current;
						if (current.Reference != null)
						{

							var room = current.Reference as Model.BRoom;
							if (room != null && room.Floor != null)
							{
								// The floor is taken out of the view manager before
								// ChangeBaseFloor and inserted again after it. Segments whose
								// reference is not a room with a floor are skipped.
								room.Floor.Document.ViewManRemove(room.Floor, false);

								AECManager.ChangeBaseFloor(environment, room.Floor);
								room.Floor.Document.ViewManInsert(room.Floor, false);
							}
						}
					}
				}
				finally
				{
					var enumerator2 = enumerator as IDisposable;
					if (enumerator2 != null)
					{
						enumerator2.Dispose();
					}
				}
			}
		}
	}
}
