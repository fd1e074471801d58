/*
 * Models one roof surface element: a stored surface polygon, which may have holes and optional
 * Rungs sub-surfaces, plus a Solid built from it. Parent elements (section, crease, roof shape,
 * roof element) are found through FindParent, and their level height, crease frame and reference
 * edge shape every result. ConstructSolidGeometry must run first, because the 2D verge drawing and
 * GetVisualizationObject both read the solid it leaves in mSolid. The static helpers split the
 * surface at a height into parts on either side of the line where it crosses that height. Chimney
 * openings are built by turning a plan footprint into an enlarged rectangle and projecting it onto
 * the crease plane as a tagged hole.
 */
using System;
using System.Collections;
using Brivelin.AECPlus.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex;
using Brivelin.CySolid;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CyNcStruct.Lib3D;

using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Xml.Serialization;
namespace Brivelin.AECPlus.Elements.Roof
{
	[Serializable()]
	public class BaseRoofSurface : AECRoofSurface, IAECTreeElement, ISerializable, ICustomTaskProvider
	{
		#region Variables
		/// <summary>
		/// Surface stored without the level height, which GetRoofSurface and ConstructSolidGeometry
		/// add. When Rungs is non-null, the rungs replace it as the faces used for the solid and
		/// for the height split.
		/// </summary>
		protected GarmeZo.GarmeZoSurface mGarmeZoSurface = null;
		/// <summary>
		/// Built by ConstructSolidGeometry, already shifted to the level height, and read by the 2D
		/// verge drawing and GetVisualizationObject.
		/// </summary>
		protected Solid mSolid = null;
		#endregion

		#region Public Properties
		public RoofSurfaceProperties SurfaceProperties
		{
			// Looked up by type, so it is null when no RoofSurfaceProperties entry was added, as
			// the main constructor does.
			get { return this.objectProps.GetTypedObject(typeof(RoofSurfaceProperties)) as RoofSurfaceProperties; }
		}
		public override GarmeZo.GarmeZoSurface RoofSurface
		{
			get { return this.mGarmeZoSurface; }
			set { this.mGarmeZoSurface = value; }
		}
		public override CyAEC.Elements.Roof.RoofSection ParentRoofSectionData
		{
			get
			{
				// Null when the surface has no BaseRoofSection ancestor.
				BaseRoofSection section = FindParent(typeof(BaseRoofSection)) as BaseRoofSection;
				if (section != null)
				{
					return section.SectionProperties.Data;
				}
				return null;
			}
		}
		public BaseRoofCrease ParentCreaseElement
		{
			get { return FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease; }
		}
		public BaseRoofSection ParentSectionElement
		{
			get { return FindParent(typeof(BaseRoofSection)) as BaseRoofSection; }
		}
		#endregion

		#region Public Methods
		public BaseRoofSurface(Document doc, RoofSurfaceProperties props, GarmeZo.GarmeZoSurface surPoly)
			: base(doc)
		{
			// The polygon is stored as given, not cloned, so later edits by the caller reach this
			// element.
			this.mGarmeZoSurface = surPoly;
			int pindex = this.Properties.Add(props);
		}
		public BaseRoofSurface(BaseRoofSurface src)
			: base(src)
		{

			// The copy gets a cloned polygon with its Crease link cleared, so it points to no
			// crease until one is assigned; the solid is cloned only if the source has one.
			this.mGarmeZoSurface = Brivelin.CyAEC.Elements.Roof.AECRoofSurface.SurfacePolyCloneFrom(src.mGarmeZoSurface, new CyMath.Matrix34());
			if (this.mGarmeZoSurface != null) this.mGarmeZoSurface.Crease = null;
			if (src.mSolid != null)
			{
				this.mSolid = src.mSolid.Clone() as Solid;
			}
		}
		/// <summary>
		/// Only base state is restored; both fields stay null until the surface and solid are set
		/// or rebuilt.
		/// </summary>
		public BaseRoofSurface(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
        }

        /// <summary>
        /// Adds nothing of its own to the stream, matching the serialization constructor.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

		public GarmeZo.GarmeZoSurface GetRoofSurface()
		{
			return this.GetRoofSurface(null);
		}
		/// <summary>
		/// Always returns a clone, never the stored polygon, tagged with this element so callers
		/// can map it back. Under an AECRoofElement the clone is raised by the level height, and
		/// mat is combined after. Example: level 3.0 and no mat moves a point (1, 2, 0.5) to (1, 2,
		/// 3.5).
		/// </summary>
		public GarmeZo.GarmeZoSurface GetRoofSurface(Matrix34 mat)
		{
			GarmeZo.GarmeZoSurface surface = null;
			if (this.mGarmeZoSurface == null) return null;

			AECRoofElement roofelement = FindParent(typeof(AECRoofElement)) as AECRoofElement;
			if (roofelement != null)
			{
				Matrix34 levelMatrix = Matrix34.Translation(0, 0, roofelement.GetLevelZ());
				if (mat != null)
				{
					levelMatrix *= mat;
				}
				surface = AECRoofSurface.SurfacePolyCloneFrom(this.mGarmeZoSurface, levelMatrix);
				surface.Tag = this;
				return surface;
			}
			// Without a roof element there is no level shift; only mat, or a default matrix, is
			// applied.
			if (mat != null)
			{
				surface = AECRoofSurface.SurfacePolyCloneFrom(this.mGarmeZoSurface, mat);
			}
			else
			{
				surface = AECRoofSurface.SurfacePolyCloneFrom(this.mGarmeZoSurface, new Matrix34());
			}
			surface.Tag = this;
			return surface;
		}
        #endregion

        #region Overrides
        public override object Clone()
		{
			// Clone gets a fresh GUID, so it becomes a distinct object; CloneUndo below keeps
			// whatever GUID the copy constructor carries over.
			return new BaseRoofSurface(this) { objectGuid = Guid.NewGuid() };
		}
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
		}
		public override object CloneUndo()
		{
			return new BaseRoofSurface(this);
		}
		#endregion

		#region ICustomTaskProvider Members
		/// <summary>
		/// Adds one remove-tree task bound to onDelete_Tree, then raises a select-change event
		/// carrying the task list. Returns true unless the list is null.
		/// </summary>
		public virtual bool AddCustomTasks(CustomTaskList customTasks)
		{
			if (customTasks == null)
			{
				throw new BaseArgumentNullException("customTasks");
			}

			int custTaskInsert = customTasks.Add(new CustomTask(ResourceHelper.GetString("Roof.BaseRoof.CustomTasks.RemoveTree"), new EventHandler(this.onDelete_Tree), Shortcut.None));

			AECEvents.FireOnSelectChangeBaseObject(this, new AECEventArgs(customTasks, eAECEventArgsDescription.eAddCustomTask));
			return true;
		}

		/// <summary>
		/// Stops if there is no document or the position-number prompt returns false. A surface
		/// inside a dormer or roof shape is not removed; selection is passed to that parent
		/// instead. Only a surface with neither parent removes its own tree, and failures there are
		/// logged, not thrown.
		/// </summary>
		private void onDelete_Tree(object sender, System.EventArgs e)
		{
			Document doc = this.Document;
			if (doc == null) return;
			if (!BatiUtils.AskForChangeExistPosNumbers(doc)) return;

			BaseDormerShape parentDormer = FindParent(typeof(BaseDormerShape)) as BaseDormerShape;
			if (parentDormer != null)
			{
				AECEvents.FireOnSelectChangeBaseObject(this, new AECEventArgs(parentDormer));
			}
			else
			{
				BaseRoofShape parentRoof = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
				if (parentRoof != null)
				{
					AECEvents.FireOnSelectChangeBaseObject(this, new AECEventArgs(parentRoof));
				}
				else
				{
					try
					{
						this.RemoveTreeFromDocument(CyAEC.Elements.TreeArgs.defaultTreeArgs);
					}
					catch (Exception ex)
					{
						Logging.Log(this, ex.StackTrace, LoggingType.Error);
					}
				}
			}
		}
		#endregion

		#region IAECTreeElement Members
		/// <summary>
		/// No rebuild work is done for this element.
		/// </summary>
		public virtual void RebuildTree(AECElement sender, object data)
		{

		}
		#endregion

		#region IViewable members
		/// <summary>
		/// Draws the outline and each hole as separate cuttable, projectable, shadowable polygons
		/// with the same line and fill, skipping any with fewer than 3 points. Errors are logged.
		/// </summary>
		public void Insert2DRepCreateSurface(ViewMan2D viewMan, LineProperties lineProps, FillProperties fillProps)
		{
			try
			{
				if (this.mGarmeZoSurface == null) return;

				GarmeZo.GarmeZoSurface roofSufrace = this.mGarmeZoSurface;

				if (roofSufrace.PointCount < 3) return;
				viewMan.InsertPoly3Ex(this, new Poly3Ex(roofSufrace), lineProps, fillProps, V2DObjectBehaviorFlags.ObjIsCuttable | V2DObjectBehaviorFlags.ObjIsProjectable | V2DObjectBehaviorFlags.ObjIsShadowable);

				if (roofSufrace.Holes != null)
				{
					foreach (Poly3 p in roofSufrace.Holes)
					{
						if (p.PointCount < 3) continue;
						viewMan.InsertPoly3Ex(this, new Poly3Ex(p), lineProps, fillProps, V2DObjectBehaviorFlags.ObjIsCuttable | V2DObjectBehaviorFlags.ObjIsProjectable | V2DObjectBehaviorFlags.ObjIsShadowable);
					}


				}
			}
			catch
			{
				Logging.Log(null, "Error creating the surface in Insert2DRep()", LoggingType.Error);
			}
		}
		public override void Insert2DRep(ViewMan2D viewMan)
		{

			// Inside a roof shape, nothing is drawn unless that shape is free timber work;
			// surfaces outside any roof shape are drawn.
			BaseRoofShape parentRoof = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
			if (parentRoof != null)
			{
				if (!parentRoof.ShapeProps.IsFreeTimberWork)
				{
					return;
				}
			}
			if (viewMan != null)
			{
				if (viewMan is ViewManTopView)
				{
					if (this.mGarmeZoSurface != null)
					{
						this.Insert2DRepCreateSurface(viewMan, new LineProperties(), new FillProperties());
					}
					else
					{
						// With no surface polygon, only a verge crease gives output: the faces of
						// the box solid from ConstructSolidGeometry, drawn without the shadowable
						// flag.
						BaseRoofCrease crease = FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
						if (crease != null)
						{
							if (crease.CreaseProperties.Data.IsVerge && this.mSolid != null)
							{
								foreach (Poly3Ex p3 in this.mSolid.FacesPolys())
								{
									if (p3.Contours.Count >= 1)
									{
										viewMan.InsertPoly3Ex(this, p3, new LineProperties(), new FillProperties(),
V2DObjectBehaviorFlags.ObjIsCuttable | V2DObjectBehaviorFlags.ObjIsProjectable);
									}
								}
							}

						}
					}
				}
				// Section views get no geometry here, only an inserted-2D-representation event.
				if (viewMan is ViewManSection)
				{
					AECEvents.FireOnInsertBaseObject(this, new AECEventArgs(viewMan, eAECEventArgsDescription.eInsertedRep2D));
				}
			}
		}

		/// <summary>
		/// Inserts a visualization geometry in 3D
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			try
			{
				// Same free-timber-work gate as Insert2DRep; the selection state is copied onto
				// the cached node on every insert.
				BaseRoofShape parentRoof = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
				if (parentRoof != null)
				{
					if (!parentRoof.ShapeProps.IsFreeTimberWork)
					{
						return;
					}
				}
				ISceneNode surfaceVisuGroup = this.GetVisualizationObject();
				if (surfaceVisuGroup != null)
				{
					surfaceVisuGroup.Selected = this.objectSelected;
					viewMan.InsertVisualizationObject(this, surfaceVisuGroup);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "BaseRoofSurface.Insert3DRep", ex.StackTrace, LoggingType.Error);
			}
		}
		#endregion IViewable members

		/// <summary>
		/// Copies the outline and then each hole into a new Poly3Ex. Callers read Contours[0] as
		/// the outline and later contours as holes. Null input gives null.
		/// </summary>
		internal static Poly3Ex ConvertC1Surface(GarmeZo.GarmeZoSurface surface)
		{
			if (surface != null)
			{
				Poly3Ex poly = new Poly3Ex((surface.Clone() as Poly3));
				if (surface.Holes != null)
				{
					foreach (Poly3 hole in surface.Holes)
					{
						poly.AddHole(hole.Clone() as Poly3);
					}
				}

				return poly;
			}
			return null;
		}
		/// <summary>
		/// Splits one surface at the horizontal plane z = height. Surfaces entirely at or below it
		/// go whole to outPoly, surfaces entirely above go to innerPoly, and crossing surfaces are
		/// clipped on both sides of the line where the two planes meet. Returns false when that
		/// line does not exist, when its span is degenerate, or on any exception.
		/// </summary>
		private static bool InterSurfaceVerticalPlane(double height, BaseRoofSurface roofSurface,
  GarmeZo.GarmeZoSurface surface, Poly3ExList outPoly, Poly3ExList innerPoly)
		{
			try
			{
				Plane p = surface.GetPolygonPlane();
				PlanePN R = new PlanePN(new Vector3(0, 0, height), new Vector3(0, 0, 1));
				RayXYZ ray = RayXYZ.GetInterRay(new PlanePN(surface.Points[0], p.Normal), R);

				if (ray == null) return false;
				// min and max hold each vertex's parameter along the intersection line; minZ and
				// maxZ hold the vertical range.
				double min = 1e99;
				double max = -1e99;
				double minZ = 1e99;
				double maxZ = -1e99;
				double d = 0;
				Vector3 heading = Vector3.Normalize(ray.Dir);
				foreach (Vector3 v in surface.Points)
				{
					d = RayXYZ.GetLambdaPlumb(ray, v);
					if (d < min) min = d;
					if (d > max) max = d;
					minZ = Util.Min(minZ, v.z);
					maxZ = Util.Max(maxZ, v.z);
				}
				double minSurface = 0.0001;
				// A tolerance of 1e-05 counts surfaces touching the height as below. Example:
				// height 2.5 with vertex z from 1.0 to 2.5 gives maxZ < 2.50001, so the whole
				// surface goes to outPoly. Pieces with area up to 1e-4 are dropped, but the call
				// still returns true.
				if (maxZ < height + 1e-05)
				{
					Poly3Ex poly = ConvertC1Surface(surface);
					if (poly != null)
					{
						if (poly.Contours.Count > 0)
						{
							if (poly.Contours[0].PointCount > 2)
							{
								if (poly.Contours[0].Area > minSurface)
								{
									poly.Tag = roofSurface;
									outPoly.Add(poly);
								}
							}
						}
					}
					return true;
				}
				if (minZ > height)
				{
					Poly3Ex poly = ConvertC1Surface(surface);
					if (poly != null)
					{
						if (poly.Contours.Count > 0)
						{
							if (poly.Contours[0].PointCount > 2)
							{
								if (poly.Contours[0].Area > minSurface)
								{
									poly.Tag = roofSurface;
									innerPoly.Add(poly);
								}
							}
						}
					}
					return true;
				}
				// A vertex span under 1e-05 along the line leaves no usable clip line.
				if ((max - min) < 1e-05) return false;
				min -= 10;
				max += 10;
				Vector2 start = new Vector2(ray.Org + min * heading);
				Vector2 end = new Vector2(ray.Org + max * heading);
				// (-y, x) * -200 is a perpendicular to the line. Example: heading (1, 0) gives (0,
				// -200), so the first rectangle lies on the negative-y side of the line.
				Vector2 orthHeading = new Vector2(-heading.y, heading.x) * -200;

				Poly2 p2 = new Poly2();
				p2.AddPoint(start);
				p2.AddPoint(end);
				p2.AddPoint(end + orthHeading);
				p2.AddPoint(start + orthHeading);
				// Subtracting the rectangle on one side leaves the part on the other side, which
				// goes to outPoly. The mirrored rectangle below, with reversed winding, gives the
				// innerPoly part.
				InterSurfaceVerticalPlane(outPoly, roofSurface, surface, p2);

				p2 = new Poly2();
				p2.AddPoint(end);
				p2.AddPoint(start);
				p2.AddPoint(start - orthHeading);
				p2.AddPoint(end - orthHeading);
				InterSurfaceVerticalPlane(innerPoly, roofSurface, surface, p2);
				return true;
			}
			catch
			{
				return false;
			}
		}
		/// <summary>
		/// Checks every edge, including the closing edge from the last point back to the first. The
		/// tolerance is whatever OnLineSegment uses.
		/// </summary>
		private static bool IsPointOnPoly(Vector2 point, Poly2 poly)
		{
			for (int i = 0; i < poly.Points.Count; ++i)
			{
				if (i == poly.Points.Count - 1)
				{
					if (point.OnLineSegment(poly.Points[i], poly.Points[0]))
					{
						return true;
					}
				}
				else
				{
					if (point.OnLineSegment(poly.Points[i], poly.Points[i + 1]))
					{
						return true;
					}
				}
			}
			return false;
		}
		/// <summary>
		/// Works on 2D copies. It rejects the hole if any of its vertices lies on an outline edge,
		/// and otherwise accepts it as soon as one vertex is inside. A hole with no points returns
		/// false, and errors also give false.
		/// </summary>
		private static bool IsPolygonInPoly(Poly3 poly, Poly3 hole)
		{
			try
			{
				Poly2 poly2 = new Poly2(poly);
				Poly2 hole2 = new Poly2(hole);
				foreach (Vector2 point in hole2.Points)
				{
					if (IsPointOnPoly(point, poly2))
					{
						return false;
					}
				}
				foreach (Vector2 point in hole2.Points)
				{
					if (poly2.IsPointInside(point))
					{
						return true;
					}
				}
				return false;
			}
			catch
			{
				return false;
			}
		}
		/// <summary>
		/// Subtracts the clip rectangle from the surface, then the merged holes from each remaining
		/// piece. It drops pieces under 3 points or with area up to 1e-4, and attaches as holes
		/// those merged holes accepted by IsPolygonInPoly.
		/// </summary>
		private static void InterSurfaceVerticalPlane(Poly3ExList arrSurface, BaseRoofSurface roofSurface,
			GarmeZo.GarmeZoSurface surface, Poly2 poly)
		{
			Poly3List holes = new Poly3List();
			if (surface.Holes != null)
			{
				// Overlapping holes are merged first, so each opening is handled once.
				holes = GarmeZo.C1Poly3W.Union(surface.Holes);
			}
			double minSurface = 0.0001;
			Poly3List clipPoly = new Poly3List();
			clipPoly.Add(new Poly3(poly));
			Poly3List polys = GarmeZo.C1Poly3W.Difference(surface, clipPoly);
			if (polys != null)
			{
				foreach (Poly3 p in polys)
				{
					if (p.PointCount < 3 || p.Area < minSurface) continue;
					Poly3List holderPolys = GarmeZo.C1Poly3W.Difference(p, holes);
					// If the hole difference gives null, the piece is kept unchanged.
					if (holderPolys == null)
					{
						holderPolys = new Poly3List();
						holderPolys.Add(p);
					}
					foreach (Poly3 p1 in holderPolys)
					{
						p1.RemoveDuplicates();
						p1.RemoveUnnecessaryPoints();

						if (p1.PointCount < 3) continue;
						if (p1.Area < minSurface) continue;
						Poly3Ex newPoly = new Poly3Ex(new Poly3(p1));
						newPoly.Tag = roofSurface;
						foreach (Poly3 h in holes)
						{
							// Cleans the shared merged hole polygons in place, and the same
							// polygon objects are passed to AddHole.
							h.RemoveDuplicates();
							h.RemoveUnnecessaryPoints();

							if (h.PointCount < 3) continue;
							if (h.Area < minSurface) continue;
							if (IsPolygonInPoly(p1, h))
							{
								newPoly.AddHole(h);
							}
						}
						arrSurface.Add(newPoly);
					}
				}
			}
		}
		/// <summary>
		/// Both outputs are non-null even on failure. A single surface is split directly. With
		/// Rungs, every rung is split, even after one fails, and the pieces are then merged. Status
		/// turns false if any rung failed, but the merged parts are still returned.
		/// </summary>
		internal bool InterVertical(double height, out Poly3ExList outPoly, out Poly3ExList innerPoly)
		{
			outPoly = new Poly3ExList();
			innerPoly = new Poly3ExList();
			try
			{
				if (this.mGarmeZoSurface == null) return false;
				if (this.mGarmeZoSurface.Rungs == null)
				{
					return InterSurfaceVerticalPlane(height, this, this.mGarmeZoSurface, outPoly, innerPoly);
				}
				Poly3ExList inter = new Poly3ExList();
				Poly3ExList inner = new Poly3ExList();
				bool status = true;
				foreach (GarmeZo.GarmeZoSurface surface in this.mGarmeZoSurface.Rungs)
				{
					if (!InterSurfaceVerticalPlane(height, this, surface, inter, inner))
					{
						status = false;
					}
				}
				outPoly = ConvertSurfacesToPoly3Exs(this, inter);
				innerPoly = ConvertSurfacesToPoly3Exs(this, inner);
				return status;
			}
			catch
			{
				return false;
			}
		}
		/// <summary>
		/// Takes each input's first contour as an outline and the rest as holes, converting each
		/// through Poly2. Outlines and holes are then merged separately with Union, so pieces from
		/// adjoining rungs join into single polygons. On error it logs and returns an empty list.
		/// </summary>
		private static Poly3ExList ConvertSurfacesToPoly3Exs(BaseRoofSurface roofSurface, Poly3ExList surfacesExs)
		{
			try
			{
				Poly3ExList polyList = new Poly3ExList();
				Poly3List mainPolys = new Poly3List();
				Poly3List holePolys = new Poly3List();
				foreach (Poly3Ex surfaceEx in surfacesExs)
				{
					Poly3Ex S = surfaceEx;
					mainPolys.Add(new Poly3(new Poly2(S.Contours[0])));
					for (int i = 1; i < S.Contours.Count; ++i)
					{
						holePolys.Add(new Poly3(new Poly2(S.Contours[i])));
					}
				}

				Poly3List mainList = GarmeZo.C1Poly3W.Union(mainPolys);
				Poly3List holeList = GarmeZo.C1Poly3W.Union(holePolys);

				foreach (Poly3 poly in mainList)
				{
					Poly3Ex surfaceEx = new Poly3Ex(poly);
					surfaceEx.Tag = roofSurface;
					// Each merged hole is added only to the merged outlines it lies inside.
					if (holeList != null && holeList.Count > 0)
					{
						foreach (Poly3 hole in holeList)
						{
							if (IsPolygonInPoly(poly, hole)) surfaceEx.AddHole(hole);
						}
					}
					polyList.Add(surfaceEx);
				}
				return polyList;
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
				return new Poly3ExList();
			}
		}
		/// <summary>
		/// Searches all BaseRoofWindow descendants of the parent roof shape and keeps those whose
		/// ParentRoofCrease equals this surface's crease data. Any exception is logged and gives an
		/// empty list.
		/// </summary>
		public BaseOpeningList GetRoofWindows()
		{
			try
			{
				BaseOpeningList wins = new BaseOpeningList();

				BaseRoofCrease crease = FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
				BaseRoofShape roof = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;

				foreach (BaseRoofWindow win in roof.FindChildren(typeof(BaseRoofWindow), true))
				{
					if (win.ParentRoofCrease.Equals(crease.CreaseProperties.Data)) wins.Add(win);
				}
				return wins;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return new BaseOpeningList();
			}
		}
		/// <summary>
		/// Disposes the cached visualization so GetVisualizationObject rebuilds it from the new
		/// solid.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			try
			{
				if (this.visualizationObject != null)
				{
					this.DisposeVisualizationObject(false);
				}
				ClearSolidGeometry();

				double heightLevel = 0;
				AECRoofElement roofelement = FindParent(typeof(AECRoofElement)) as AECRoofElement;
				if (roofelement != null)
				{
					heightLevel = roofelement.GetLevelZ();
				}

				if (this.mGarmeZoSurface != null)
				{

					GarmeZo.GarmeZoSurface surface = mGarmeZoSurface;
					BaseRoofCrease crease = FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;


					if (crease != null && !(crease is BaseDoubleRoofCrease))
					{
						BatiRoof.Crease iCrease = crease.CreaseProperties.Data;
					}

					Brivelin.CyMath.Collections.Poly3List faces;
					faces = new Brivelin.CyMath.Collections.Poly3List();

					int Material_Pattern_String_idx = -1;
					Solid apart;
					apart = new Solid();
					// Each face is added twice, once as given and once with its point order
					// reversed. This gives a sheet visible from both sides with no thickness;
					// Rungs, when present, replace the single surface.
					if (surface.Rungs == null)
					{
						AECRoofElement.AddFacePoly(faces, surface);// surface
						Poly3 R = new Poly3(surface);
						R.Points.Reverse();
						AECRoofElement.AddFacePoly(faces, R);      // surface
					}
					else
					{
						foreach (GarmeZo.GarmeZoSurface s in surface.Rungs)
						{
							AECRoofElement.AddFacePoly(faces, s);
							Poly3 R = new Poly3(s);
							R.Points.Reverse();
							AECRoofElement.AddFacePoly(faces, R);      // surface
						}
					}
					{
						// Construct is called with material index -1.
						apart.Construct(faces, Material_Pattern_String_idx);
						apart.Tag = null;
						apart.TextureMatrixInverted = null;
					}
					// Faces are in level-free coordinates, so the finished solid is raised to the
					// roof element's level, which is 0 without one.
					apart.Translate(0, 0, heightLevel);
					mSolid = apart;
				}
				else
				{
					BaseRoofCrease crease = FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
					if (crease != null)
					{
						// With no surface polygon, only a verge crease gets a solid: a box of
						// reference-edge length by 0.3 by 0.03.
						if (crease.CreaseProperties.Data.IsVerge)
						{
							BaseRoofSection section = crease.FindParent(typeof(BaseRoofSection)) as BaseRoofSection;
							if (section != null)
							{
								double distNeighbour = section.SectionProperties.Data.ReferenceEdge.Length;
								// A reference edge no longer than 1e-08 gives no box.
								if (distNeighbour > 1e-08)
								{
									Crease c = crease.CreaseProperties.Data;
									Matrix34 mat = c.GetMatrix();

									Solid br = new Solid();
									br.Box(new Vector3(distNeighbour, 0.3, 0.03));
									// Raised by the crease Overhang in crease-local space before
									// the crease matrix moves it to world coordinates.
									br.Translate(0, 0, c.Overhang);
									br.Transform(new Matrix4(mat));
									BaseRoofShape shape = section.Parent as BaseRoofShape;
									// The box is kept only if its area exceeds 1e-05; otherwise
									// mSolid is not assigned here.
									if (Math.Abs(br.Area()) > 0.00001)
									{
										br.Translate(0, 0, heightLevel);
										mSolid = br;
									}
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}
		/// <summary>
		/// Builds the group once from mSolid and caches it; it returns null while there is no
		/// solid. The node's material is forced to opaque untextured white, and the group is marked
		/// selectable with LockDispose set. The Transparent flag is set again on every call.
		/// </summary>
		public override ISceneNode GetVisualizationObject()
		{


			if (this.visualizationObject == null)
			{
				if (this.mSolid != null)
				{
					IGroupNode instnDepGroup = SceneManager.CreateGroupNode();
					instnDepGroup.GUID = this.ObjectGuid;

					ISceneNode visualNode = mSolid.VisualizationObject(this.VisualizationMaterials);
					if (visualNode.Material != null)
					{
						visualNode.Material.BaseColor = new Color4(1.0, 1.0, 1.0);
						visualNode.Material.BaseTexture = null;
						visualNode.Material.Transparency = 0.0;
					}
					instnDepGroup.AddChild(visualNode);
					visualizationObject = instnDepGroup;
					instnDepGroup.Selectable = true;
					instnDepGroup.LockDispose = true;
				}
			}
			if (visualizationObject != null)
			{
				visualizationObject.Transparent = true;
			}
			return visualizationObject;
		}

        #region Public Virtual Methods
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            try
            {
                // A null argument returns null and no pages.
                if (args == null)
                {
                    return null;
                }

                args.PageDialog.Text = ResourceHelper.GetString("BaseRoofSurface.PageDialog.Title");
                IList firstPage = AddDialogPages(args);

                // Dialog data is copied and set, defaults are only copied, and previews are only
                // set.
                args.PageDialog.DataEventHandling = CyGUI.Base.PageEventHandlingType.CopyAndSet;
                args.PageDialog.DefaultsEventHandling = CyGUI.Base.PageEventHandlingType.CopyOnly;
                args.PageDialog.PreviewEventHandling = CyGUI.Base.PageEventHandlingType.SetOnly;
                return firstPage;
            }
            catch (Exception ex)
            {
                Logging.Log(this, "Error while opening the page dialog.", ex.StackTrace, LoggingType.Error);
                return null;
            }
        }
        #endregion Public virtual Methods

        #region Static Methods
		/// <summary>
		/// Delegates fully to RoofStaticalStructure.
		/// </summary>
		public static Brivelin.CyCore.Collections.BaseObjectCollList CreateRaftersToCopy(BaseRoofSurface src, BaseRoofSurface des, bool cutRafters)
		{
			return BatiRoof.RoofStaticalStructure.CreateRaftersToCopy(src, des, cutRafters);
		}
		#endregion

		#region IMutable Members
		/// <summary>
		/// Returns false for every kind of modification.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			return false;
		}
		#endregion
		#region Create Chimney and dormer holes
		/// <summary>
		/// Returns only holes tagged with an A.ChimneyOpeningTag or a BaseRoofWindow; other holes
		/// are left out. The result is a separate list holding the same hole objects.
		/// </summary>
		internal CyMath.Collections.Poly3List getHoles()
		{
			CyMath.Collections.Poly3List ret = new CyMath.Collections.Poly3List();
			if (this.RoofSurface.Holes == null) return ret;
			foreach (GarmeZo.GarmeZoSurface p in this.RoofSurface.Holes)
			{
				if (p.Tag is A.ChimneyOpeningTag)
				{
					ret.Add(p);
				}
				else if (p.Tag is BaseRoofWindow)
				{
					ret.Add(p as CyMath.Geo3D.Poly3);
				}
			}
			return ret;
		}
		/// <summary>
		/// Removes exactly the holes getHoles returns. That list is separate, so removing from
		/// Holes does not disturb the loop. Other holes stay.
		/// </summary>
		internal void removeHoles()
		{
			try
			{
				if (this.RoofSurface == null || this.RoofSurface.Holes == null)
					return;
				foreach (CyMath.Geo3D.Poly3 p in this.getHoles())
				{
					this.RoofSurface.Holes.Remove(p);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}
		/// <summary>
		/// Get the top projektion of the chimney
		/// </summary>
		/// <param name="chimny">chimney for witch the projektion was created</param>
		/// <returns>Poly2 top projektion</returns>
		internal static CyMath.Geo2D.Poly2 GetPolyTopProjektion(Brivelin.CyAEC.Elements.BaseChimney chimny)
		{
			// Centred rectangle moved by the chimney's transformation. Example: width 1.0 and
			// depth 0.6 give corners at (±0.5, ±0.3) before the transform.
			double w2 = chimny.Width / 2;
			double h2 = chimny.Depth / 2;

			Brivelin.CyMath.Geo2D.Poly2 poly = new Brivelin.CyMath.Geo2D.Poly2();

			poly.Points.Add(new Vector2(-w2, -h2));
			poly.Points.Add(new Vector2(w2, -h2));
			poly.Points.Add(new Vector2(w2, h2));
			poly.Points.Add(new Vector2(-w2, h2));
			poly.Transform(chimny.Transformation.Matrix);
			return poly;
		}

		/// <summary>
		/// Creates a new hole polygon
		/// </summary>
		/// <param name="poly">Hole polygon structure</param>
		/// <param name="chimny">Reference chimney</param>
		/// <returns>the chimney hole polygon</returns>
		internal GarmeZo.GarmeZoSurface createChimneyHole(Poly3 poly, Brivelin.CyAEC.Elements.BaseChimney chimny)
		{
			try
			{
				// The parent crease matrix gives the plane to project onto: its origin and its
				// local Z axis as normal. Without a parent crease, the exception is logged and
				// null is returned.
				Matrix34 crease2World = this.ParentCreaseElement.CreaseProperties.Data.GetMatrix();
				Vector3 P_W = crease2World.Origin;
				Vector3 normal = crease2World.MultNormalNotNormalize(Vector3.unitZ);
				Poly3 HOLE = new Poly3();
				foreach (Vector3 v in poly.Points)
				{
					// Each vertex goes through PiercingVertialWidthPlane, so the hole lies on the
					// crease plane.
					HOLE.Points.Add(Vector3.PiercingVertialWidthPlane(v, P_W, normal));
				}
				GarmeZo.GarmeZoSurface hole = new GarmeZo.GarmeZoSurface();
				// The ChimneyOpeningTag lets getHoles and removeHoles find this hole later.
				hole.Tag = new A.ChimneyOpeningTag(chimny, this.ParentCreaseElement);
				RoofCrease.ReplacementHoleAddEdges(HOLE, hole);
				return hole;
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Creates a new hole polygon
		/// </summary>
		/// <param name="topPoly">Hole polygon structure</param>
		/// <param name="chimney">Reference chimney</param>
		/// <returns>the chimney hole polygon</returns>
		internal GarmeZo.GarmeZoSurface createChimneyHole(CyMath.Geo2D.Poly2 topPoly, Brivelin.CyAEC.Elements.BaseChimney chimney)
		{
			try
			{
				// Moves the plan footprint into the frame of the section's reference edge, takes
				// its bounding box there and enlarges it. It then moves the box back and projects
				// it onto the crease plane.
				Line3 refEdge = this.ParentSectionElement.SectionProperties.Data.ReferenceEdge;
				Matrix34 secMatrix = Matrix34.FromTwoPoints(refEdge.p1, refEdge.p2);
				Matrix34 secMatrixInv = Matrix34.FromTwoPointsInvers(refEdge.p1, refEdge.p2);

				Poly3 localPoly = new Poly3();
				foreach (Vector2 p in topPoly.Points)
				{
					localPoly.Points.Add(secMatrixInv.MultPoint(p.x, p.y, 0));
				}
				BBox3 box = localPoly.GetBBox();
				BatiRoof.Crease iCrease = this.ParentCreaseElement.CreaseProperties.Data;
				double pitch = iCrease.Pitch;
				TimberReplacementProperties rafterProps = null;
				// Keeps the last Rafter replacement entry on the chimney. If none exists, a
				// default one is created and added to the chimney's properties, which changes the
				// chimney.
				foreach (BaseProperties p in chimney.Properties)
				{
					TimberReplacementProperties repProp = p as TimberReplacementProperties;
					if (repProp != null)
					{
						if (repProp.Type == eReplacementTypes.Rafter)
						{
							rafterProps = repProp;
						}
					}
				}
				if (rafterProps == null)
				{
					TimberReplacementProperties repProp = new TimberReplacementProperties(typeof(BaseChimney), eReplacementTypes.Rafter, 0);
					int insert = chimney.Properties.Add(repProp);
					rafterProps = repProp;
				}
				double offsetSide = 0.05;
				double offsetTopBot = 0.05;
				double rafterWidth = iCrease.Rafter.Width;
				double rafterHeight = iCrease.Rafter.Height;
				double rafterWidthD = iCrease.Rafter.Width;
				double rafterHeightD = iCrease.Rafter.Height;
				if (rafterProps.Type == eReplacementTypes.TiePiece)
				{
					if (iCrease.TiePieces.Count > 0)
					{
						rafterWidth = iCrease.TiePieces[0].Width;
						rafterHeight = iCrease.TiePieces[0].Height;
						rafterWidthD = iCrease.TiePieces[0].Width;
						rafterHeightD = iCrease.TiePieces[0].Height;
					}
				}
				// The replacement settings override the default 0.05 offsets. The trimmer joist
				// width is used, and its height is either the crease rafter height or its own
				// value.
				if (rafterProps != null)
				{
					offsetSide = rafterProps.PackedPieceDistanceSides;
					offsetTopBot = rafterProps.TrimmerJoistDistance;
					double packWidth = rafterProps.PackedPieceWidth;
					double packHeight = (rafterProps.PackedPieceRafterHeight) ? rafterHeightD : rafterProps.PackedPieceHeight;

					rafterWidth = rafterProps.TrimmerJoistWidth;
					rafterHeight = (rafterProps.TrimmerJoistRafterHeight) ? rafterHeightD : rafterProps.TrimmerJoistHeight;
				}
				// Example: offsetTopBot 0.05, width 0.08, height 0.2 and Util.Cos(pitch) and
				// Util.Sin(pitch) both 0.7071 give botOffset 0.1066 and hOffset 0.248.
				double botOffset = offsetTopBot + rafterWidth * Util.Cos(pitch);
				double hOffset = offsetTopBot + rafterHeight * Util.Sin(pitch) + rafterWidth * Util.Cos(pitch);
				double rx = offsetSide;
				double lx = offsetSide;
				Poly3 rect = new Poly3();
				// hOffset widens the low-y side, botOffset the high-y side, and offsetSide both x
				// sides of the local box.
				rect.Points.Add(new Vector3(box.min.x - rx, box.min.y - hOffset, 0));
				rect.Points.Add(new Vector3(box.max.x + lx, box.min.y - hOffset, 0));
				rect.Points.Add(new Vector3(box.max.x + lx, box.max.y + botOffset, 0));
				rect.Points.Add(new Vector3(box.min.x - rx, box.max.y + botOffset, 0));

				rect.Transform(new Matrix4(secMatrix));
				return this.createChimneyHole(rect, chimney);
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}
		#endregion
	}
}
