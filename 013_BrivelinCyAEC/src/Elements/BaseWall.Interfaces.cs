/*
 * Wires the wall element into the editor's provider interfaces: dialog pages, child openings,
 * resizing, anchor and measure data, volume and area figures, serialization, target filtering and
 * a custom section task. Adding or removing an opening child changes the wall's cut-outs, raises a
 * modified event and updates rooms or the wall through AECManager. Cutting an opening also reaches
 * walls on an adjacent story. Area and volume results are built from the cached top-view outline,
 * the lower and upper levels, the wall sides and the solids. The static RefreshBaseWalls re-runs
 * view refresh on every wall in the active document.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Xml.Serialization;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Editing;
using Brivelin.CyCore.Editing.AssignProperties;
using Brivelin.CyCore.Quantities;
using Brivelin.CyCore.Sections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.PrilaZo;

using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Model;

namespace Brivelin.CyAEC.Elements
{
	public partial class BaseWall : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider, IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider, ICustomTaskProvider, IResizableObject
	{
		/// <summary>
		/// Returns null when args is null. Otherwise it titles the dialog, lets AddDialogPages
		/// build the pages, and then sets the dialog's event handling modes on the shared page
		/// dialog.
		/// </summary>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return null;
			}

			args.PageDialog.Text = ResourceHelper.GetString(LanguageCodes.Wall);

			IList pages = this.AddDialogPages(args);

			args.PageDialog.DataEventHandling = PageEventHandlingType.Manual;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.None;
			args.PageDialog.PreviewEventHandling = PageEventHandlingType.DoNotCare;

			return pages;
		}
		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}
		/// <summary>
		/// An opening gets its location on this wall before the base class adds it. The cut-out,
		/// the event and the room update follow only when the base returns a non-negative index. A
		/// negative index is passed back unchanged, with no cut made.
		/// </summary>
		public override int AddChildElement(IAECElement childElement, bool undoRedo)
		{
			if (childElement is BaseOpening)
			{
				this.SetOpeningLocation(childElement as BaseOpening);
			}

			int idx = base.AddChildElement(childElement, undoRedo);

			if (idx >= 0)
			{
				if (childElement is BaseOpening)
				{
					this.CutOutOpening(childElement as BaseOpening);
					this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.ModifyCutoutAdded, childElement, true);
					AECManager.UpdateRooms(this);
				}
			}

			return idx;
		}

		/// <summary>
		/// The base removal runs first. For an opening, the wall geometry is then restored and
		/// rebuilt, and the event fires last, so listeners see the updated wall.
		/// </summary>
		public override void RemoveChildElement(IAECElement childElement, bool undoRedo)
		{
			base.RemoveChildElement(childElement, undoRedo);

			if (childElement is BaseOpening)
			{
				this.RemoveOpeningFromWall(childElement, true, true);
				AECManager.UpdateOneWall(this, true);
				this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.ModifyCutoutRemoved, childElement, true);
			}
		}

		/// <summary>
		/// After cutting this wall, the cut is carried to walls of the adjacent story only if the
		/// opening overlaps the story of this wall's Foil.
		/// </summary>
		public override void CutOutOpening(BaseOpening opening)
		{
			base.CutOutOpening(opening);

			if( !AECManager.OpeningOverlapsStory(opening, this.Foil) )
				return;

			BaseWallList wallsOfAdjacentstory = this.GetWallsFromAdjacentStory(opening, true, true);
			if (wallsOfAdjacentstory == null || wallsOfAdjacentstory.Count == 0)
				return;

			// View managers are re-enabled only if this call reports that it disabled them. Each
			// wall is taken out of the views while its geometry changes and put back afterwards.
			// The finally block restores the views even when a cut throws.
			bool enableHandler = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.ExcludeNavigation);
			try
			{ // start try

				foreach (BaseWall wall in wallsOfAdjacentstory)
				{
					this.Document.ViewManRemove(wall, false);
					wall.CutOutOpening(opening);
					this.Document.ViewManInsert(wall, false);
				}
			} // end try
			finally
			{ // start finally
				if (enableHandler)
					this.Document.EnableAllViewMans(true);
			} // end finally
		}

		#region IAnchorPointsProvider Members

		public Vector3List AnchorPoints
		{
			get
			{
				return this.anchorPoints;
			}
		}

		#endregion

		#region IResizableObject Members

		/// <summary>
		/// Any request that contains ChangeBegin or ChangeEnd is refused, even when it is combined
		/// with other flags. For example, ChangeBegin|ChangeEnd returns false, while a request
		/// without either flag returns true.
		/// </summary>
		public bool CanDoModification(ResizeModifications modification)
		{
			if( FlagSet.AnyFlagsSet(modification, ResizeModifications.ChangeBegin|ResizeModifications.ChangeEnd) )
				return false;

			return true;
		}

		/// <summary>
		/// Hands out the centerLine field itself as the resize geometry.
		/// </summary>
		public IGeo3D ResizeData
		{
			get
			{
				return this.centerLine;
			}
		}

		/// <summary>
		/// The resize plane is horizontal, with a Z-axis normal, and passes through the first point
		/// of the center line.
		/// </summary>
		public Plane ResizePlane
		{
			get
			{
				return new Plane(Vector3.unitZ, this.centerLine.p1);
			}
		}

		#endregion

		#region IMeasureIntersectionLinesProvider Members

		public Line3List MeasureIntersectionLines
		{
			get
			{
				return this.measureIntersectionLines;
			}
		}

		#endregion

		#region IVolumeProvider Member
		/// <summary>
		/// Adds up the volume of each solid, giving 0 when there are none; the options are not
		/// read. Unlike GetVolumeResult, no union is taken first.
		/// </summary>
		public virtual double GetVolume(params object[] options)
		{
			double volume = 0.0;

			foreach (Solid solid in this.Solids)
			{
				volume += solid.Volume();
			}

			return volume;
		}

		/// <summary>
		/// Starts from a Solid built from the first solid and unions every later solid into it. The
		/// combined solid then becomes the formula result.
		/// </summary>
		public virtual VolumeResult GetVolumeResult(params object[] options)
		{
			Solid unionedSolid = new Solid(this.Solids[0]);
			int idx = 1;
			while (idx < this.Solids.Count)
			{
				Solid nextSolid = this.Solids[idx];
				unionedSolid.Union(nextSolid);

				++idx;
			}

			return FormulaCreator.CreateVolumeResult(unionedSolid);
		}
		#endregion

		#region IAreaProvider Member

		/// <summary>
		/// options[0] chooses the area type when it is a WallAreaType; otherwise SurfaceArea is
		/// used. A type not handled in the switch yields 0.
		/// </summary>
		public virtual double GetArea(params object[] options)
		{
			WallAreaType wat = WallAreaType.SurfaceArea;
			if ((options != null) && (options.Length > 0))
			{
				if ((options[0] != null) && (options[0] is WallAreaType))
				{
					wat = (WallAreaType)options[0];
				}
			}

			double area = 0.0;
			switch (wat)
			{
				#region WallAreaType.ContactArea
				case WallAreaType.ContactArea:
					area = this.topViewEdgesIntersected.Area;
				break; // WallAreaType.ContactArea
				#endregion

				#region WallAreaType.SurfaceArea
				case WallAreaType.SurfaceArea:
					// Walks the four edges of the intersected top-view outline, and j wraps so
					// that edge 3 closes back to point 0. Each edge is raised into a vertical quad
					// from lowerLevel to upperLevel. For example, an edge 5 long with levels 0 and
					// 2.5 adds 12.5. Only the four lateral faces are summed, and openings are not
					// subtracted here.
					for (int i = 0; i < 4; ++i)
					{
						int j = i+1;
						if (j >= 4)
							j = 0;

						Poly3 p3 = new Poly3();
						p3.Points.Add(new Vector3(this.topViewEdgesIntersected[i], this.lowerLevel));
						int p1Index = p3.Points.Add(new Vector3(this.topViewEdgesIntersected[j], this.lowerLevel));
						int p2Index = p3.Points.Add(new Vector3(this.topViewEdgesIntersected[j], this.upperLevel));
						p3.Points.Add(new Vector3(this.topViewEdgesIntersected[i], this.upperLevel));

						area += p3.Area;
					}
				break; // WallAreaType.SurfaceArea
				#endregion
			}
			return area;
		}

		/// <summary>
		/// Options are positional: [0] area type, [1] minimum hole area, [2] ignore openings when
		/// building face polygons. An entry that is missing or of the wrong type keeps its default.
		/// </summary>
		public virtual AreaResult GetAreaResult(params object[] options)
		{
			WallAreaType wat = WallAreaType.SurfaceArea;
			double minimumSubtractionArea = 0.0;
			bool ignoreOpeningsForFacePolys = false;

			if ((options != null) && (options.Length > 0))
			{
				if ((options[0] != null) && (options[0] is WallAreaType))
				{
					wat = (WallAreaType)options[0];
				}
			}
			if ((options != null) && (options.Length > 1))
			{
				if ((options[1] != null) && (options[1] is double))
				{
					minimumSubtractionArea = (double)options[1];
				}
			}
			if ((options != null) && (options.Length > 2))
			{
				if ((options[2] != null) && (options[2] is bool))
				{
					ignoreOpeningsForFacePolys = (bool)options[2];
				}
			}
			switch (wat)
			{
				#region WallAreaType.ContactArea
				case WallAreaType.ContactArea:
					// The contact area is the intersected top-view outline laid flat at the lower
					// level.
					return FormulaCreator.CreateAreaResult(new Poly3Ex(new Poly3(this.topViewEdgesIntersected, this.lowerLevel)));
					#endregion

					#region WallAreaType.SurfaceArea
				case WallAreaType.SurfaceArea:
					Poly3ExList surfaceFacePolys = new Poly3ExList();

					#region prepare wall faces

					for (int sIdx = 0; sIdx < 4; ++sIdx)
					{
						foreach (WallSegment wallSegment in this.wallSides[sIdx].Segments)
						{
							// A segment that yields no face polygon is skipped.
							Poly3Ex wallFacePoly = this.GetWallSegmentFacePoly(wallSegment, ignoreOpeningsForFacePolys);
							if (wallFacePoly == null)
							{
								continue;
							}

							#region Remove all holes less than minimumSubtractionArea
							if (minimumSubtractionArea > 0.0)
							{
								// we need to cycle trough this list because we remove from the original list
								Poly3List removeContourPolys = new Poly3List();

								// Contour 0 is always kept. Later contours are removed when their
								// area is at or below the minimum: with a minimum of 0.5, holes of
								// 0.4 and 0.5 go and a hole of 0.6 stays. Removal waits until the
								// scan is done so the index loop is not shifted.
								int pIdx = 1;
								while (pIdx < wallFacePoly.ContourCount)
								{
									if (wallFacePoly.Contours[pIdx].Area <= minimumSubtractionArea)
									{
										removeContourPolys.Add(wallFacePoly.Contours[pIdx]);
									}
									++pIdx;
								}

								foreach (Poly3 removeContourPoly in removeContourPolys)
								{
									wallFacePoly.Contours.Remove(removeContourPoly);
								}
							}
							#endregion

							surfaceFacePolys.Add(wallFacePoly);
						}
					}
					#endregion

					return FormulaCreator.CreateAreaResult(surfaceFacePolys);
				#endregion

				#region default (unsupported)
				// Any other area type gives no result.
				default:
					return null;
				#endregion
			}
		}

		#endregion

		#region serialization members
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The object version is set to 3 before the base class writes its data.
			this.ObjectVersion = 3;

			base.GetObjectData(info, context);

			info.AddValue(LanguageCodes.BaseWall_IntersectWithInserted, this.intersectWithInserted);
			info.AddValue(LanguageCodes.BaseWall_LayoutLocation, this.layoutLocation);

			info.AddValue(LanguageCodes.BaseWall_LowerLevel, this.lowerLevel);
			info.AddValue(LanguageCodes.BaseWall_UpperLevel, this.upperLevel);

			info.AddValue(LanguageCodes.BaseWall_CenterLine, this.centerLine);
			info.AddValue(LanguageCodes.BaseWall_Direction, this.direction);

			info.AddValue(LanguageCodes.BaseWall_TopMatID, this.topMatID);
			info.AddValue(LanguageCodes.BaseWall_BottomMatID, this.bottomMatID);
			info.AddValue(LanguageCodes.BaseWall_LateralMatID, this.lateralMatID);

			// The list is cleared and rebuilt at every save, so repeated saves do not pile up
			// entries. Only sides 0 and 2 are visited (i steps by 2), and only segments marked
			// IsInside contribute their material IDs.
			this.innerMatIDs.Clear();
			for (int i = 0; i < 4; i += 2)
			{
				foreach (WallSegment wallSegment in this.WallSides[i].Segments)
				{
					if (wallSegment.IsInside)
					{
						this.innerMatIDs.Add(wallSegment.MatID);
					}
				}
			}
			info.AddValue(LanguageCodes.BaseWall_SegmentedInnerMatIDs, this.innerMatIDs);

			// The fixed intersected walls are stored by their Guid, and Guid.Empty stands for no
			// wall.
			info.AddValue(LanguageCodes.BaseWall_IntersectionWallBeginningGuid, this.fixedIntersectedWallBeginning != null ? this.fixedIntersectedWallBeginning.ObjectGuid : Guid.Empty);
			info.AddValue(LanguageCodes.BaseWall_IntersectionWallEndGuid, this.fixedIntersectedWallEnd != null ? this.fixedIntersectedWallEnd.ObjectGuid : Guid.Empty);
		}

		public override void OnDeserialization(object sender)
		{
			// The base state is restored first, because the geometry rebuild below reads the
			// loaded center line and levels.
			base.OnDeserialization(sender);
			// the outline from the loaded center line and levels, because the cached geometry is
			// not read from the stream
			BuildPrimalGeometry(true);
		}
		#endregion

		#region IChooseTargetOptionsProvider implementation
		public System.Windows.Forms.UserControl CreateOptionsControl()
		{
			return new TargetWallOptionsControl();
		}

		/// <summary>
		/// Does nothing unless the options control is a TargetWallOptionsControl. Each wall falls
		/// into one category: complete outer, inner limiting a room, other inner, or partially
		/// outer. It is removed when that category's option is off.
		/// </summary>
		public void FilterTargetObjects(BaseObjectCollList targetObjects, System.Windows.Forms.UserControl optionsControl)
		{
			if( optionsControl == null )
				return;

			if( !(optionsControl is TargetWallOptionsControl) )
				return;

			TargetWallOptionsControl twoc = optionsControl as TargetWallOptionsControl;
			if( twoc == null )
				return;

			// When all four of these options are set, the list is left as it is.
			if( twoc.AssignInnerWalls &&
				twoc.AssignOuterWalls &&
				twoc.AssignPartialOuter &&
				twoc.AssignCompleteInnerWalls )
				return;	//no filtering required -> shortcut

			BaseObjectCollList filterList = new BaseObjectCollList();
			// Every target object is cast to BaseWall here.
			foreach( BaseWall w in targetObjects )
			{
				if( w.IsCompleteOutside() )
				{	//is a complete outer wall
					if( !twoc.AssignOuterWalls )
						filterList.Add(w);
				}
				else
				if( w.IsInnerWall() )
				{	//is an inner wall
					if( w.IsLimitingRoom() )
					{	//is inner wall that limits an enclosed space
						if( !twoc.AssignInnerWalls )
							filterList.Add(w);
					}
					else
					{	//total inner wall
						if( !twoc.AssignCompleteInnerWalls )
							filterList.Add(w);
					}
				}
				else
				{	//is outer but not complete
					if( !twoc.AssignPartialOuter )
						filterList.Add(w);
				}
			}

			// Removals are collected first and applied in a separate loop, so targetObjects is not
			// changed while it is being enumerated.
			foreach( BaseWall w in filterList )
				targetObjects.Remove(w);
		}
		#endregion

		#region ICustomTaskProvider implementation
		/// <summary>
		/// Throws for a null list. It adds the create-section task and returns true only when the
		/// wall is selected and a top-view segment is selected; otherwise it returns false.
		/// </summary>
		public bool AddCustomTasks(CustomTaskList customTasks)
		{
			if( customTasks == null )
				throw new BaseArgumentNullException("customTasks");

			if( this.IsSelected )
			{	//only for a selected Wall
				if( selectedSegment != null )
				{	//only for a wall segment in top view
					CustomTask ct = new CustomTask(ResourceHelper.GetString(LanguageCodes.CreateSectionForWall), new EventHandler(this.TaskHandler_CreateSection), Shortcut.None);
					customTasks.Add(ct);
					return true;
				}
			}

			return false;
		}

		void TaskHandler_CreateSection(object sender, EventArgs e)
		{
			// The active view manager is used if it is a top view. Otherwise the first top view in
			// the document's container is taken, and with none the handler does nothing.
			ViewManTopView virtualTopView = CyCore.Application.ActiveViewMan as ViewManTopView;
			if( virtualTopView == null )
				foreach( ViewMan viewMan in base.objectDocument.ViewManContainer )
				{
					virtualTopView = viewMan as ViewManTopView;
					if( virtualTopView != null )
						break;
				}
			if( virtualTopView == null )
				return;

			// The section is defined by the selected segment's two end points plus the center-line
			// point at parameter 0.5.
			Vector3List p3l = new Vector3List(3);
			if( selectedSegment != null )
			{
				p3l.Add( new Vector3(selectedSegment.p1) );
				p3l.Add( new Vector3(selectedSegment.p2) );
				p3l.Add( centerLine.CreateCollinearPointEx(0.5) );
			}
			else return;

			// The section is inserted into the first view mapped to the chosen top view.
			ToolStraightSection.CreateAndInsertSection(((ViewMapCollList)virtualTopView)[0].View, p3l, null, ResourceHelper.GetString(LanguageCodes.CreateSectionForWall));
		}
		#endregion

		/// <summary>
		/// Returns false when there is no active document or environment, or when any exception is
		/// caught; the stack trace of a caught exception is logged. Otherwise it refreshes every
		/// BaseWall found in the document scope and returns true.
		/// </summary>
		public static bool RefreshBaseWalls()
		{
			try
			{
				Document doc = CyCore.Application.ActiveDocument;
				if (doc == null)
				{	
					return false;
				}

				BEnvironment env = AECManager.GetEnvironment(doc);
				if (env == null)
				{
					return false;
				}

				foreach (CyCore.BaseObject obj in env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseWall)))
				{
					BaseWall bw = obj as BaseWall;
					if (bw != null)
					{
						bw.ViewManRefresch();
					}
				}
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.ExceptionCaught);
				return false;
			}
		}
	}
}
