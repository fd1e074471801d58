/*
 * Draws a sectioned 2D view. Every point, line, rectangle, solid and mesh inserted through the
 * overrides below is first tested or cut against the clipping planes from SectionData, and only
 * the part that is kept reaches the ViewMan2D base. A point counts as inside when no plane reports
 * it on the negative side. Solids are split plane by plane, and the faces the split creates carry
 * the ClipFlagPoly marker, so they get the clip line and fill properties instead of the uncut
 * ones. With hidden-line removal on, solids and meshes are stored per base object as view-space
 * triangles, and RecalculateContent feeds them all to HiddenLine, replacing the polygons it made
 * before. Mesh inserts that arrive while the view is frozen or disabled are queued and replayed by
 * Enable or by unfreezing.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyCore.Sections;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.V2D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;
using Brivelin.CyMath.HiddenLine;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using PlaneSide = Brivelin.CyMath.Util.PlaneSide;
using System.Collections.Generic;


namespace Brivelin.CyCore
{
	/// <summary>
	/// Serialized through GetObjectData and the protected SerializationInfo constructor, which must
	/// use the same keys.
	/// </summary>
	[Serializable()]
	public class ViewManSection : ViewMan2D
	{
		/// <summary>
		/// Tag carried by every triangle handed to HiddenLine and by every V2DPolygon that
		/// RecalculateContent makes. It leads a computed line back to its base object and property
		/// set. Its presence on a V2D object also marks that object as hidden-line output, to be
		/// removed on the next recalculation.
		/// </summary>
		public class TriangleInfo
		{
			public BaseObject baseObject;
			public TriangledObject triangledObject;
			/// <summary>
			/// Source face of a solid triangle, read back from Triangle3.Tag. Clipped triangles
			/// with a source face are redrawn once per face; clipped lines without one are drawn
			/// line by line.
			/// </summary>
			public Poly3Ex poly;
			/// <summary>
			/// True for triangles from clippedFaceTris, which selects the clipped line and fill
			/// properties when drawing.
			/// </summary>
			public bool clipped;
		}

		/// <summary>
		/// View-space triangles of one solid or mesh, with two property sets. faceTris goes with
		/// lineProps and fillProps for faces outside the cut; clippedFaceTris goes with the clipped
		/// properties for faces the cut created.
		/// </summary>
		public abstract class TriangledObject
		{
			public Triangle3List faceTris;
			public Triangle3List clippedFaceTris;
			// Attributes
			public LineProperties lineProps;
			public FillProperties fillProps;
			public LineProperties clippedLineProps;
			public FillProperties clippedFillProps;
			public V2DObjectBehaviorFlags objectBehaviorFlags;

			/// <summary>
			/// Both lists start empty rather than null, so subclasses can add to them and
			/// RecalculateContent can iterate them even when no triangles are produced.
			/// </summary>
			public TriangledObject ()
			{
				faceTris = new Triangle3List ();
				clippedFaceTris = new Triangle3List ();
			}
		}

		/// <summary>
		/// Triangulates a solid that SplitSolid has already cut.
		/// </summary>
		public class SolidInfo : TriangledObject
		{
			public Solid solid;
			public Poly3ExList facePolys;
			public Poly3ExList clippedFacePolys;

			/// <summary>
			/// Transforms the passed solid in place into view coordinates, so the caller must hand
			/// over a solid it may change. Faces are then sorted by the ClipFlagPoly marker: the
			/// false query gives uncut faces and the true query gives the cut faces. Each group is
			/// tessellated into its own triangle list.
			/// </summary>
			public SolidInfo (Solid solid, Matrix4 viewTrans)
			{
				this.solid = solid;
				this.solid.Transform (viewTrans);
				facePolys = new Poly3ExList ();
				clippedFacePolys = new Poly3ExList ();
				facePolys.AddRange (this.solid.GetFacesPolysMaterialSpecific (ClipFlagPoly, false));
				clippedFacePolys.AddRange (this.solid.GetFacesPolysMaterialSpecific (ClipFlagPoly, true));
				FindTris (facePolys, faceTris);
				FindTris (clippedFacePolys, clippedFaceTris);
				// The lists are kept for every later recalculation, so spare capacity is released
				// here.
				faceTris.TrimToSize ();
				clippedFaceTris.TrimToSize ();
			}

			/// <summary>
			/// Only faces whose plane normal passes a z test are tessellated. A face with a single
			/// contour needs positive z and a face with several contours needs negative z. Example:
			/// a single-contour face with normal z = -0.3 is skipped, and one with z = 0.8 is
			/// tessellated.
			/// </summary>
			private void FindTris (Poly3ExList facePolys, Triangle3List tris)
			{
				foreach (Poly3Ex polyEx in facePolys)
				{
					Poly3Ex poly = polyEx;
					Plane plane = poly.GetPolygonPlane ();
					// Faces whose plane cannot be computed are skipped.
					if (plane == null)
						continue;
					if (poly.ContourCount == 1)
					{
						if (plane.Normal.z <= 0.0)
							continue;
					}
					else
					{
						if (plane.Normal.z >= 0.0)
							continue;
					}
					foreach (Poly3 pl in poly.Contours)
					{
						// Duplicate points are removed in the face's own contours, which are also
						// the objects kept in facePolys.
						pl.RemoveDuplicates ();
					}
					// A null or empty tessellation result drops the face without error.
					Triangle3List faceTris = Tesselator.Tesselate (poly);
					if (faceTris == null)
						continue;
					if (faceTris.Count <= 0)
						continue;
					// Neighbours are computed for the triangles of this one face before they join
					// the shared list; RecalculateContent later reads them through
					// TriangleGetFlag.
					TriangleNeighbours.FindNeighbours (faceTris);
					foreach (Triangle3 tri in faceTris)
					{
						// Tag points back to the source face, so RecalculateContent can redraw a
						// cut face as one whole polygon.
						tri.Tag = polyEx;
						// do not use degenerated triangles
						if (!CyMath.Util.NearZero (tri.Area))
							tris.Add (tri);
					}
				}
			}
		}

		/// <summary>
		/// Triangulates a scene-node tree. Only faceTris is filled, so mesh triangles are never
		/// treated as clipped.
		/// </summary>
		public class MeshInfo : TriangledObject
		{
			private ISceneNode meshObject;
			public MeshInfo (ISceneNode meshObject, Matrix4 viewTrans, ViewMan2D.Representation2D reprFlags)
			{
				this.meshObject = meshObject;
				FindTris (meshObject, viewTrans, reprFlags);
				faceTris.TrimToSize ();
				clippedFaceTris.TrimToSize ();
			}

			/// <summary>
			/// Walks the node and all its children depth first. Each node's faces are transformed
			/// by its own WorldTransform followed by viewTrans, so children receive the unchanged
			/// viewTrans rather than the parent's combined matrix.
			/// </summary>
			private void FindTris (ISceneNode currObject, Matrix4 viewTrans, ViewMan2D.Representation2D reprFlags)
			{
				// A null node or transform silently ends this branch, including its children.
				if (currObject == null || viewTrans == null)
					return;
				IDisplayList displayList = currObject.DisplayList;
				if (displayList != null)
				{
					Matrix4 theTrans = currObject.WorldTransform.Matrix * viewTrans;
					// The index array and the three vectors are reused for every face of the
					// display list.
					int[] indices = new int[3];
					Vector3 vec1 = new Vector3 ();
					Vector3 vec2 = new Vector3 ();
					Vector3 vec3 = new Vector3 ();

					Triangle3List currTris = new Triangle3List ();


					for (int i = 0; i < displayList.FaceCount; ++i)
					{
						displayList.GetFace (i, ref indices[0], ref indices[1], ref indices[2]);
						// Faces with any negative index are skipped.
						if (indices[0] < 0 || indices[1] < 0 || indices[2] < 0)
							continue;
						displayList.GetVertex (indices [0], vec1);
						displayList.GetVertex (indices[1], vec2);
						displayList.GetVertex (indices[2], vec3);
						vec1.Transform (theTrans);
						vec2.Transform (theTrans);
						vec3.Transform (theTrans);
						Triangle3 tri = new Triangle3 (vec1, vec2, vec3);
						// Only triangles whose view-space normal has positive z are kept; for
						// example, a normal of (0, 0, -1) is discarded.
						if (tri.Normal.z <= 0)
							continue;
						currTris.Add (tri);
					}

					// Neighbour search runs only when mesh contours are requested through
					// Representation2D.MeshObjectsContour; otherwise the triangles carry no
					// neighbour flags.
					if ((reprFlags & ViewMan2D.Representation2D.MeshObjectsContour) == ViewMan2D.Representation2D.MeshObjectsContour)
						TriangleNeighbours.FindNeighbours (currTris);
					faceTris.AddRange (currTris);
				}
				for (int i = 0; i < currObject.ChildCount; ++i)
					FindTris (currObject.GetChild (i), viewTrans, reprFlags);
			}
		}

		/// <summary>
		/// One base object may insert several solids or meshes, and each one becomes an entry here.
		/// </summary>
		public class TriangledObjectList : List<TriangledObject>
		{}

		#region Internal defs
		/// <summary>
		/// Maps each base object to its stored hidden-line input.
		/// </summary>
		private class BaseTriangledObjectDictionary : Dictionary<BaseObject, TriangledObjectList>
		{}  

		/// <summary>
		/// Captures the arguments of an insert that cannot run yet; Execute replays it against the
		/// view it is given.
		/// </summary>
		private abstract class DelayedInsert
		{
			private BaseObject baseObject;
			private LineProperties lineProps;
			private FillProperties fillProps;
			private V2DObjectBehaviorFlags objectBehaviorFlags;
			private int priority;
			public abstract void Execute (ViewMan contObj);
			protected DelayedInsert (BaseObject baseObject, LineProperties lineProps, FillProperties fillProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
			{
				this.baseObject = baseObject;
				this.lineProps = lineProps;
				this.fillProps = fillProps;
				this.objectBehaviorFlags = objectBehaviorFlags;
				this.priority = priority;
			}
			public BaseObject BaseObject
			{
				get { return baseObject; }
			}
			public LineProperties LineProps
			{
				get { return lineProps; }
			}
			public FillProperties FillProps
			{
				get { return fillProps; }
			}
			public V2DObjectBehaviorFlags ObjectBehaviorFlags
			{
				get { return objectBehaviorFlags; }
			}
			public int Priority
			{
				get { return priority; }
			}
		}

		/// <summary>
		/// Replays InsertMeshObject with the captured arguments.
		/// </summary>
		private class DelayedMeshInsert : DelayedInsert
		{
			private ISceneNode meshObject;
			public DelayedMeshInsert (BaseObject baseObject, ISceneNode meshObject, LineProperties lineProps, FillProperties fillProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority) : base (baseObject, lineProps, fillProps, objectBehaviorFlags, priority)
			{
				this.meshObject = meshObject;
			}

			public override void Execute (ViewMan contObj)
			{
				// If the view passed is not a ViewManSection, the insert is dropped without error.
				ViewManSection section = contObj as ViewManSection;
				if (section != null)
					section.InsertMeshObject (this.BaseObject, this.meshObject, this.LineProps, this.FillProps, this.ObjectBehaviorFlags, this.Priority);
			}
		}

		/// <summary>
		/// Pending inserts for this view, holding at most one per base object.
		/// </summary>
		private class DelayedInsertList : List<DelayedInsert>
		{
			private ViewMan viewMan;
			/// <summary>
			/// True while Execute runs. InsertMeshObject checks it so that replayed inserts run at
			/// once instead of being queued again into the list being enumerated, which would make
			/// the enumeration throw.
			/// </summary>
			private bool executing;
			public DelayedInsertList (ViewMan viewMan)
			{
				this.viewMan = viewMan;
				executing = false;
			}
			/// <summary>
			/// A newer insert for the same base object, compared with ==, overwrites the queued one
			/// in place and keeps its position. Items with a null base object are ignored. Example:
			/// queueing A, B and then a second A gives [A', B].
			/// </summary>
			public void AddOrReplace (DelayedInsert item)
			{
				if (item.BaseObject == null)
					return;
				int j = 0;
				bool found = false;
				for (j = 0; j < Count; j++)
				{
					if (item.BaseObject == this [j].BaseObject)
					{
						found = true;
						break;
					}
				}
				if (found)
					this [j] = item;
				else
					base.Add (item);
			}
			public void RemoveBaseObject (BaseObject baseObject)
			{
				// Iterates backwards so that RemoveAt does not shift entries that have not been
				// checked yet.
				for (int j = this.Count - 1; j >= 0; --j)
				{
					if (baseObject == this [j].BaseObject)
					{
						this.RemoveAt (j);
					}
				}
			}
			/// <summary>
			/// Replays the items in queue order and clears the list only after all of them
			/// succeeded. If one throws, the flag is still reset in finally, but the whole list,
			/// including items already replayed, stays queued.
			/// </summary>
			public void Execute ()
			{
				executing = true;
				try
				{
					foreach (DelayedInsert item in this)
						item.Execute (viewMan);
					this.Clear ();
				}
				finally
				{
					executing = false;
				}
			}
			public bool IsExecuting
			{
				get { return executing; }
			}
		}
		#endregion
		/// <summary>
		/// SectionData is required here, because GetClippingPlanes and every clipping method rely
		/// on it. The clip styles start from the InitClipProperties defaults.
		/// </summary>
		public ViewManSection (CyCore.Document doc, Matrix4 viewTrans, SectionData sectionData) : base (doc, viewTrans)
		{
			if (sectionData == null)
				throw new BaseArgumentNullException (ResourceHelper.GetString("ViewManSection.ctor.sectionDataIsNull"));
			this.sectionData = sectionData;
			delayedInserts = new DelayedInsertList (this);
			this.InitClipProperties ();
		}
		/// <summary>
		/// Copies the section data and all four property objects so the copy can change them on its
		/// own. Pending inserts and stored hidden-line triangles are not copied; both start empty.
		/// </summary>
		public ViewManSection (ViewManSection source) : base (source)
		{
			this.sectionData = source.sectionData.Clone () as SectionData;
			this.clipDefaultFillProps = new FillProperties (source.clipDefaultFillProps);
			this.clipLineProps = new LineProperties (source.clipLineProps);
			this.noClipFillProps = new FillProperties (source.noClipFillProps);
			this.noClipLineProps = new LineProperties (source.noClipLineProps);
			delayedInserts = new DelayedInsertList (this);
			this.applyClipFillPropsGenerally = source.applyClipFillPropsGenerally;
		}
		/// <summary>
		/// Reads fields according to ViewManVersion. Version 3 and later add
		/// applyClipFillPropsGenerally, version 1 and later add the four clip property objects, and
		/// version 0 data gets the defaults from InitClipProperties. Example: version 2 data reads
		/// the stored properties and leaves applyClipFillPropsGenerally false.
		/// </summary>
		protected ViewManSection (SerializationInfo info, StreamingContext context) : base (info, context)
		{
			sectionData = (SectionData)info.GetValue ("SectionData",
			                                          typeof(SectionData));

			// Read version 3 data.
			if (this.ViewManVersion >= 3)
			{
				try
				{
					// A missing entry only logs a warning and leaves the flag false.
					this.applyClipFillPropsGenerally = (bool)info.GetValue ("applyClipFillPropsGenerally", typeof(bool));
				}
				catch (SerializationException se)
				{
					Brivelin.PrilaZo.Logging.Log (this, "applyClipFillPropsGenerally", se.Message, LoggingType.Warning);
				}
			}


			if (this.ViewManVersion >= 1)
			{
				clipLineProps = (LineProperties)info.GetValue ("clipLineProps", typeof(LineProperties));
				clipDefaultFillProps = (FillProperties)info.GetValue ("clipDefaultFillProps", typeof(FillProperties));
				noClipLineProps = (LineProperties)info.GetValue ("noClipLineProps", typeof(LineProperties));
				noClipFillProps = (FillProperties)info.GetValue ("noClipFillProps", typeof(FillProperties));
			}
			// convert version 0 data passed the normal extension way
			if (this.ViewManVersion == 0)
			{
				this.InitClipProperties ();
			}
			// The queue is not serialized, so it is recreated empty.
			delayedInserts = new DelayedInsertList (this);
		}
        #region Atributes
        #region Internal attributes
		/// <summary>
		/// Marker passed to Solid.Split for faces created by a cut. GetFacesPolysMaterialSpecific
		/// later uses it to separate the marked cut faces (true) from the rest (false).
		/// </summary>
		private const int ClipFlagPoly = -4711;
		private DelayedInsertList delayedInserts;
		protected SectionData sectionData;
		/// <summary>
		/// Set whenever the stored triangles change. RecalculateContent runs HiddenLine only while
		/// this is true, and resets it first.
		/// </summary>
		private bool hiddenLineContentChanged;
		/// <summary>
		/// Hidden-line input per base object. It is kept across recalculations until
		/// RemoveBaseObject drops the entry.
		/// </summary>
		BaseTriangledObjectDictionary baseTriangledObjectInfo = new BaseTriangledObjectDictionary();
		/// <summary>
		/// Line style of faces created by the cut.
		/// </summary>
		private LineProperties clipLineProps;
		/// <summary>
		/// Fill of cut faces, unless a solid supplies its own fill and applyClipFillPropsGenerally
		/// is false.
		/// </summary>
		private FillProperties clipDefaultFillProps;
		/// <summary>
		/// Fallback line style for uncut faces when InsertSolid receives no line properties.
		/// </summary>
		private LineProperties noClipLineProps;
		/// <summary>
		/// Fill of uncut solid faces.
		/// </summary>
		private FillProperties noClipFillProps;
		private bool applyClipFillPropsGenerally;
        #endregion
        #endregion
        #region Public functions
        public override bool PrefersViewSpecific
        {
            get
            {
                return true;
            }
        }

        public SectionData SectionData
        {
            get
            {
                return this.sectionData;
            }
        }

        /// <summary>
        /// Tests and sets the HiddenLineSection bits in RepresentationFlags. The getter requires
        /// every bit of that flag value, and the setter leaves all other bits unchanged.
        /// </summary>
        public bool HiddenLineRemoval
        {
            get
            {
                return ((uint)(this.RepresentationFlags & Representation2D.HiddenLineSection)) ==
					   ((uint)(Representation2D.HiddenLineSection));
            }
            set
            {
                if (value)
                    this.RepresentationFlags |= Representation2D.HiddenLineSection;
                else
                    this.RepresentationFlags &= ~Representation2D.HiddenLineSection;
            }
        }

        public LineProperties ClipLineProps
        {
            get
            {
                return this.clipLineProps;
            }
            set
            {
                this.clipLineProps = value;
            }
        }

        public FillProperties ClipDefaultFillProps
        {
            get
            {
                return this.clipDefaultFillProps;
            }
            set
            {
                this.clipDefaultFillProps = value;
            }
        }

		/// <summary>
		/// Flag whether to use the default clip fill properties for all solids (false uses the solid specific clip fill properties if given)
		/// </summary>
		public bool ApplyClipFillPropsGenerally
		{
			get
			{
				return this.applyClipFillPropsGenerally;
			}
			set
			{
				this.applyClipFillPropsGenerally = value;
			}
		}

        /// <summary>
        /// Returns null when there is no section data; InsideClipPlanes and GetClipPlanesSide throw
        /// on a null array.
        /// </summary>
        public CyMath.Plane[] GetClippingPlanes()
        {
            CyMath.Plane[] clippingPlanes = null;
            if (this.sectionData != null)
            {
                clippingPlanes  = this.sectionData.GetClippingPlanes();
            }
            return clippingPlanes;
        }

        /// <summary>
        /// Coarse test: the box is rejected only when all eight corners lie on the negative side of
        /// a single plane. A box that reaches the positive side of each plane separately passes,
        /// even if no point of it is inside all of them. Example: for a plane whose positive side
        /// is x &gt;= 0, a box spanning x from -3 to -1 has every corner negative and returns
        /// false, while one spanning -3 to 1 passes.
        /// </summary>
        public bool InsideClippingPlanes(BBox3 bBox)
        {
            if (bBox == null)
                throw new BaseArgumentNullException(ResourceHelper.GetString("ViewManSection.InsideClippingPlanes.bBox"));
            CyMath.Plane[] clippingPlanes = null;
            if (this.sectionData != null)
            {
                clippingPlanes = this.sectionData.GetClippingPlanes();
            }
            // Missing planes are an error here, unlike in GetClippingPlanes, which returns null.
            if (clippingPlanes == null)
                throw new BaseNullReferenceException(ResourceHelper.GetString("ViewManSection.InsideClippingPlanes.clippingPlanesIsNull"));

            // Die 8 Ecken
            Vector3 min = bBox.min;
            Vector3 max = bBox.max;

            // Corners 1 to 4 form the min-z face and corners 5 to 8 the max-z face.
            Vector3 vec1 = new Vector3(min.x, min.y, min.z);
            Vector3 vec2 = new Vector3(min.x, max.y, min.z);
            Vector3 vec3 = new Vector3(max.x, max.y, min.z);
            Vector3 vec4 = new Vector3(max.x, min.y, min.z);
            Vector3 vec5 = new Vector3(min.x, min.y, max.z);
            Vector3 vec6 = new Vector3(min.x, max.y, max.z);
            Vector3 vec7 = new Vector3(max.x, max.y, max.z);
            Vector3 vec8 = new Vector3(max.x, min.y, max.z);

            // if one point is inside the clipping planes -> true
            foreach (CyMath.Plane plane in clippingPlanes)
            {
                // Null plane entries are ignored.
                if (plane == null)
                    continue;
                PlaneSide side = plane.GetPlaneSide(vec1);
                // A single corner on the positive side or on the plane is enough to keep this
                // plane from rejecting the box.
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                side = plane.GetPlaneSide(vec2);
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                side = plane.GetPlaneSide(vec3);
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                side = plane.GetPlaneSide(vec4);
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                side = plane.GetPlaneSide(vec5);
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                side = plane.GetPlaneSide(vec6);
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                side = plane.GetPlaneSide(vec7);
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                side = plane.GetPlaneSide(vec8);
                if (side == PlaneSide.Positive || side == PlaneSide.Coplanar)
                    continue;
                // if we come here one pro plane is negative -> bBox outside
                return false;
            }
            // Also reached when the array is empty or holds only null entries.
            return true;
        }

        /// <summary>
        /// The override of Enable(update) updates the representations if ViewMan has delayedInserts.
        /// If the View uses the hidden line removal it recalculates the shown content.
        /// </summary>
        public override void Enable(bool immediateUpdate)
        {
            // Pending inserts are replayed before base.Enable, while the view is still disabled;
            // this works because InsertMeshObject does not queue while the list is executing.
            // Hidden-line output is rebuilt here because inserts made while disabled only stored
            // triangles and set the dirty flag.
            if (!this.IsFrozen)
                this.delayedInserts.Execute();
            if (this.HiddenLineRemoval)
                this.RecalculateContent();
            base.Enable(immediateUpdate);
        }

		/// <summary>
		/// Removes the base object.
		/// </summary>
		/// <param name="baseObject">Base object.</param>
		/// <param name="updateOnly">If set to <c>true</c> update only.</param>
		public override void RemoveBaseObject (BaseObject baseObject, bool updateOnly)
		{
			// Dropping this base object's triangles changes what it hides of other objects, so the
			// dirty flag is set. The next RecalculateContent, for example from Enable, redraws.
			if (this.baseTriangledObjectInfo.ContainsKey (baseObject))
			{
				bool retVal = this.baseTriangledObjectInfo.Remove (baseObject);
				this.hiddenLineContentChanged = true;
			}
			// Any pending mesh insert is dropped too, so it is not replayed after the removal.
			this.delayedInserts.RemoveBaseObject (baseObject);
			base.RemoveBaseObject (baseObject, updateOnly);
		}

		/// <summary>
		/// Inserts the visible objects of all base objects in the document.
		/// </summary>
		public override void InsertAllObjects ()
		{
			// Disables the view for the batch, so stored triangles and queued meshes are processed
			// once in Enable instead of after each object. Enable is called only if the view was
			// enabled on entry.
			bool reEnable = false;
			if (this.viewManagerEnabled == true)
			{
				bool currEnable = Disable (false);
				reEnable = true;
			}

			IIBaseObjectEnumerator enumerator = document.DocumentGroup.BaseObjectList.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
				BaseObject baseObject = (BaseObject)enumerator.Current;
				this.InsertRepresentation (baseObject);
			}
			if (reEnable)
				Enable (true);
		}

		/// <summary>
		/// Deletes all objects that have this view as viewMan.
		/// </summary>
		/// <param name="updateOnly">if true, only the display data is removed.
		/// if false, the entire stack is removed.</param>
		public override void RemoveAllObjects (bool updateOnly)
		{
			// Uses the same disable and re-enable bracket as InsertAllObjects, so the view is
			// updated once after all representations are removed.
			bool reEnable = false;
			if (this.viewManagerEnabled == true)
			{
				bool currEnable = Disable (false);
				reEnable = true;
			}
			IIBaseObjectEnumerator enumerator = this.document.DocumentGroup.BaseObjectList.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
				BaseObject baseObject = (BaseObject)enumerator.Current;
				baseObject.RemoveRepresentation(this, updateOnly);
			}
			if (reEnable)
				Enable (true);
		}

	    protected override void FrozenStateChanged (bool toFrozen)
	    {
	        // Only the change out of frozen does work here. The view is disabled, the queue is
	        // replayed directly regardless of IsFrozen, and the view is re-enabled if it was
	        // enabled before. The base handler runs afterwards in both directions.
	        if (!toFrozen)
	        {
	            bool reenable = false;
	            if (this.ViewManagerEnabled)
	            {
	                reenable = true;
	                bool enabled = this.Disable (true);
	            }

	            this.delayedInserts.Execute();

	            if (reenable)
	                this.Enable (true);
	        }

	        base.FrozenStateChanged (toFrozen);
	    }

	    protected override void AdjustToRepresentationFlags()
	    {
	        // Any change of the representation flags reinserts every object, because solids and
	        // meshes are stored differently with and without hidden-line removal.
	        this.ReInsertAllObjects();
	    }

        /// <summary>
        /// Combines the sides reported by each plane. The result is Negative as soon as any plane
        /// reports Negative, otherwise Coplanar if at least one plane reports Coplanar, otherwise
        /// Positive. Example: (Positive, Coplanar, Positive) gives Coplanar and (Coplanar,
        /// Negative) gives Negative. Null entries are ignored, so an array holding only nulls gives
        /// Positive.
        /// </summary>
        protected virtual CyMath.Util.PlaneSide GetClipPlanesSide (Vector3 point, CyMath.Plane[] clippingPlanes)
        {
			if (point == null)
				throw new BaseArgumentNullException (ResourceHelper.GetString("ViewMan.GetClipPlanesSide.pointIsNull"));
			if (clippingPlanes == null)
				throw new BaseArgumentNullException (ResourceHelper.GetString("ViewMan.GetClipPlanesSide.clippingPlanesIsNull"));
            bool isOnPlane = false;
            foreach (CyMath.Plane plane in clippingPlanes)
            {
                if (plane == null)
                    continue;
                CyMath.Util.PlaneSide side = plane.GetPlaneSide(point);
                if (side == PlaneSide.Negative)
                    // if we come here one pro plane is negative
                    return PlaneSide.Negative;
                if (side == CyMath.Util.PlaneSide.Coplanar)
                    isOnPlane = true;
            }
            if (isOnPlane)
                return CyMath.Util.PlaneSide.Coplanar;
            return PlaneSide.Positive;
        }

        /// <summary>
        /// Points lying on a plane count as inside.
        /// </summary>
        protected virtual bool InsideClipPlanes(Vector3 point, CyMath.Plane[] clippingPlanes)
        {
             return CyMath.Util.PlaneSide.Negative != this.GetClipPlanesSide(point, clippingPlanes); 
        }

        /// <summary>
        /// If both ends are inside, the segment is returned unchanged. If exactly one end is
        /// inside, each plane hit on the segment moves the outside end to that hit, and later
        /// planes are intersected with the already shortened segment. If neither end is inside, the
        /// hits are collected and only those inside all planes are kept; exactly two give the
        /// result, and any other count returns null.
        /// </summary>
        protected virtual Line3  GetClippedLineSegment(Vector3 point1, Vector3 point2, CyMath.Plane[] clippingPlanes)
        {
            bool containsPoint1 = this.InsideClipPlanes(point1, clippingPlanes);
            bool containsPoint2 = this.InsideClipPlanes(point2, clippingPlanes);
            if (containsPoint1 && containsPoint2)
                return new Line3(point1, point2);

            Vector3 startPoint = new Vector3(point1);
            Vector3 endPoint = new Vector3(point2);
            Vector3List intersectionPoints = new Vector3List();

            foreach (CyMath.Plane clipPlane in clippingPlanes)
            {
                if (clipPlane == null)
                    continue;
                Vector3 planeNormal = new Vector3(clipPlane.Normal);
                Vector3 planePoint = new Vector3() + (planeNormal * clipPlane.D); // point on plane = origin * D in direction of normal

				Vector3 currentPoint = Vector3.IntersectionLinePlane (startPoint, endPoint, planePoint, planeNormal);
                // A null hit, or one outside the current segment, contributes nothing for this
                // plane.
                if (currentPoint == null || !Vector3.OnLineSegment (currentPoint, startPoint, endPoint))
                    continue;
                // With one end inside, the inside end stays fixed and the other end is pulled in.
                if (containsPoint1 || containsPoint2)
                {
                    if (containsPoint1)
                        endPoint = currentPoint;
                    else
                        startPoint = currentPoint;
                    continue;
                }
                int retVal = intersectionPoints.Add(currentPoint);
            }
            if (containsPoint1 || containsPoint2)
                return new Line3(startPoint, endPoint);

            Vector3List checkedPoints = new Vector3List();
            foreach (Vector3 point in intersectionPoints)
            {
                if (this.InsideClipPlanes(point, clippingPlanes))
                    checkedPoints.Add(point);
            }
            // Example: a segment crossing a slab between two parallel planes has two hits, both
            // inside the slab, giving the inner piece. A segment passing beside the region has
            // hits that fail the inside test, so it is dropped.
            if (checkedPoints.Count == 2)
                return new Line3(checkedPoints[0], checkedPoints[1]);
            return null;
        }

        /// <summary>
        /// Uses point1 and point2 only to fix the unbounded line. Each plane is intersected with
        /// that line, hits outside the region are discarded, and exactly two remaining hits become
        /// the visible segment; any other count gives null. Example: for a line passing through two
        /// opposite faces of a box bounded by six planes, only the hits on those two faces lie
        /// inside.
        /// </summary>
        protected virtual CyMath.Geo3D.Line3 ClipInfiniteLine(Vector3 point1, Vector3 point2, CyMath.Plane[] clippingPlanes)
        {
			Vector3List intersectionPoints = new Vector3List();
            foreach (CyMath.Plane clipPlane in clippingPlanes)
            {
                if (clipPlane == null)
                    continue;
                Vector3 planeNormal = new Vector3(clipPlane.Normal);
                Vector3 planePoint = new Vector3() + (planeNormal * clipPlane.D);
                Vector3 currentPoint = Vector3.IntersectionLinePlane(point1, point2, planePoint, planeNormal);
                // A null hit skips the plane.
                if (currentPoint == null)
                    continue;
                int retVal = intersectionPoints.Add(currentPoint);
            }
			Vector3List checkedPoints = new Vector3List();
			foreach (Vector3 point in intersectionPoints)
			{
				if (this.InsideClipPlanes(point, clippingPlanes))
					checkedPoints.Add(point);
			}
			if (checkedPoints.Count == 2)
				return new Line3(checkedPoints[0], checkedPoints[1]);
			return null;
        }

		/// <summary>
		/// A rectangle fully inside is only projected to view coordinates. Otherwise it is cut with
		/// ClipPoly3 and the resulting polygon is projected. Either way the result is a closed 2D
		/// polygon that keeps the point order.
		/// </summary>
		protected virtual Poly2Ex GetClippedRect (Vector3 point1, Vector3 point2, Vector3 point3, Vector3 point4, CyMath.Plane[] clippingPlanes)
		{
			bool containsP1 = this.InsideClipPlanes (point1, clippingPlanes);
			bool containsP2 = this.InsideClipPlanes (point2, clippingPlanes);
			bool containsP3 = this.InsideClipPlanes (point3, clippingPlanes);
			bool containsP4 = this.InsideClipPlanes (point4, clippingPlanes);
			if (containsP1 && containsP2 && containsP3 && containsP4)
			{
				Vector2List points = new Vector2List ();
				int a = points.Add (new Vector2 (WCtoViewManC (point1)));
				int b = points.Add (new Vector2 (WCtoViewManC (point2)));
				int c = points.Add (new Vector2 (WCtoViewManC (point3)));
				int d = points.Add (new Vector2 (WCtoViewManC (point4)));
				return new Poly2Ex (new Poly2 (points, true));
				}

			Vector3List points3d = new Vector3List ();
			int p1 = points3d.Add (point1);
			int p2 = points3d.Add (point2);
			int p3 = points3d.Add (point3);
			int p4 = points3d.Add (point4);
			Poly3 poly3d = new Poly3 (points3d, true);

			// ClipPoly3 returns the input polygon when no plane removed anything.
			Poly3 clippedPoly = this.ClipPoly3 (poly3d, clippingPlanes);

			Vector2List vec2Pts = new Vector2List ();
			foreach (Vector3 vec3Pt in clippedPoly.Points)
			{
				// Null points in the clipped contour are skipped.
				if (vec3Pt == null)
					continue;
				int ptID = vec2Pts.Add (new Vector2 (this.WCtoViewManC (vec3Pt)));
			}
			return new Poly2Ex (new Poly2 (vec2Pts, true));
		}

		/// <summary>
		/// Reuses solid splitting for a flat polygon. The polygon and a reversed copy form a
		/// two-faced solid, which is split by each plane, keeping the right part as SplitSolid
		/// does. Only the first contour of the first face of the result is returned. Null is
		/// returned for a null or open polygon, or when there are no planes.
		/// </summary>
		protected virtual Poly3 ClipPoly3 (Poly3 poly, CyMath.Plane[] clippingPlanes)
		{
			if (poly == null || !poly.Closed || clippingPlanes == null)
				return null;
			Solid solid = new Solid ();
			Vector3List reversedPoints = poly.Points.Copy ();
			// The reversed point order gives the second face the opposite orientation.
			reversedPoints.Reverse ();
			Poly3 reversedPoly = new Poly3 (reversedPoints, true);
			Poly3List solidPolys = new Poly3List ();
			int a = solidPolys.Add (poly);
			int b = solidPolys.Add (reversedPoly);
			solid.Construct (solidPolys);
			bool clipped = false;
			Solid currSolid = new Solid (solid);
			foreach (CyMath.Plane plane in clippingPlanes)
			{
				if (plane == null)
					continue;
				Solid tempSolid = new Solid (currSolid);
				Solid leftSolid = new Solid ();
				Solid rightSolid = new Solid ();
				tempSolid.Split (plane, leftSolid, rightSolid, ClipFlagPoly);
				// A plane that leaves nothing on the right side is ignored, so the polygon is
				// unchanged by that plane.
				if (rightSolid.IsEmpty)
					continue;
				currSolid.Dispose ();  // destroy old solid
				leftSolid.Dispose ();
				currSolid = rightSolid;
				clipped = true;
			}
			if (clipped)
			{
				Poly3ExList faces = currSolid.FacesPolys ();
				if (faces != null)
				{
					// If the split solid yields no faces, the original polygon is returned.
					if (faces.Count > 0)
						return faces [0].Contours [0];
				}
				return poly;
			}
			return poly;
		}
		#endregion
        #region Internal functions

        /// <summary>
        /// Defaults: cut faces get half-width lines and the default hatch, and uncut faces get
        /// default lines and an empty fill. Each is a new object built from the shared defaults.
        /// </summary>
        private void InitClipProperties()
        {
            this.clipLineProps = new LineProperties(LineProperties.Default);
            this.clipLineProps.Width = 0.5f;
            this.noClipLineProps = new LineProperties(LineProperties.Default);
            this.clipDefaultFillProps = new FillProperties(FillProperties.DefaultHatch);
            this.noClipFillProps = new FillProperties(FillProperties.Empty);
        }
        #endregion
        #region overrides
        /// <summary>
        /// The keys must match the deserialization constructor. applyClipFillPropsGenerally is
        /// always written, but that constructor reads it only for version 3 and later.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("SectionData", this.sectionData);
            info.AddValue("clipLineProps", this.clipLineProps);
            info.AddValue("clipDefaultFillProps", this.clipDefaultFillProps);
            info.AddValue("noClipLineProps", this.noClipLineProps);
            info.AddValue("noClipFillProps", this.noClipFillProps);
            info.AddValue("applyClipFillPropsGenerally", this.applyClipFillPropsGenerally);
        }

        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
        }

        public override void OnDeserialization(object sender)
        {
            base.OnDeserialization(sender);
        }
		#endregion
        #region ICloneable Members

        public override object Clone()
        {
            // Copies through the copy constructor and gives the clone its own GUID, so it does not
            // share this view's identity.
            ViewManSection clone = new ViewManSection(this);
            clone.viewManGuid = Guid.NewGuid();
            return clone;
        }

        #endregion

        #region DrawingContainer Methods
        public override void InsertPoint(BaseObject baseObject, Vector3 point, MarkerProperties markerProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            // Points outside any clipping plane are dropped, and points on a plane are kept; a
            // null plane array throws.
            CyMath.Plane[] clippingPlanes = this.GetClippingPlanes();
            if (!this.InsideClipPlanes(point, clippingPlanes))
                return;
            base.InsertPoint(baseObject, point, markerProps, objectBehaviorFlags, priority);
        }

        public override void InsertPoint(BaseObject baseObject, Vector3 point,
            MarkerProperties markerProps, V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            // The overloads without a priority use the base object's DrawingPriority, so
            // baseObject must not be null here.
            this.InsertPoint(baseObject, point, markerProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

        public override void InsertLineSegment(BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            CyMath.Plane[] clippingPlanes = this.GetClippingPlanes();
            // Only the part left by GetClippedLineSegment is inserted, and nothing when the
            // segment lies outside.
            CyMath.Geo3D.Line3 line = this.GetClippedLineSegment(point1, point2, clippingPlanes);
            if (line == null)
                return;

            base.InsertLineSegment(baseObject, line.p1, line.p2, lineProps, objectBehaviorFlags, priority);
        }

        public override void InsertLineSegment(BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertLineSegment(baseObject, point1, point2, lineProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

		public void InsertLineSegmentNoClip (BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{
			// Bypasses the clipping override by calling the base directly.
			base.InsertLineSegment (baseObject, point1, point2, lineProps, objectBehaviorFlags, priority);
		}

		public void InsertLineSegmentNoClip (BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			base.InsertLineSegment (baseObject, point1, point2, lineProps, objectBehaviorFlags, baseObject.DrawingPriority);
		}

        /// <summary>
        /// If the line crosses the region in a bounded piece, only that piece is inserted, as a
        /// segment. Otherwise the whole infinite line is inserted when both defining points are
        /// inside. In all other cases nothing is inserted.
        /// </summary>
        public override void InsertInfiniteLine(BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            CyMath.Plane[] clippingPlanes = this.GetClippingPlanes();
            CyMath.Geo3D.Line3 line = this.ClipInfiniteLine(point1, point2, clippingPlanes);
            if (line != null)
            {
               base.InsertLineSegment(baseObject, line.p1, line.p2, lineProps, objectBehaviorFlags, priority );
               return;
            }
            // hmmm, we have the infinit line. Does it lie in the clip plane?
            if (this.InsideClipPlanes(point1, clippingPlanes) && this.InsideClipPlanes(point2, clippingPlanes))
            {
                base.InsertInfiniteLine(baseObject, point1, point2, lineProps, objectBehaviorFlags, priority);
                return;
            }
        }

        public override void InsertInfiniteLine(BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertInfiniteLine(baseObject, point1, point2, lineProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

		public void InsertInfiniteLineNoClip (BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{
			base.InsertInfiniteLine(baseObject, point1, point2, lineProps, objectBehaviorFlags, priority);
		}

		public void InsertInfiniteLineNoClip (BaseObject baseObject, Vector3 point1, Vector3 point2, LineProperties lineProps, V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			base.InsertInfiniteLine(baseObject, point1, point2, lineProps, objectBehaviorFlags, baseObject.DrawingPriority);
		}

        public override void InsertRect(BaseObject baseObject, Vector3 pt1, Vector3 pt2, 
			Vector3 pt3, Vector3 pt4, LineProperties lineProps, FillProperties fillProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            CyMath.Plane[] clippingPlanes = this.GetClippingPlanes();

			// The clipped result is inserted as a V2DPolygon already in view coordinates, not
			// through base.InsertRect.
			Poly2Ex clippedPoly2 = GetClippedRect (pt1, pt2, pt3, pt4, clippingPlanes);
			if (clippedPoly2 != null)
			{
				V2DPolygon clippedPoly = new V2DPolygon (clippedPoly2, fillProps, lineProps, objectBehaviorFlags, priority);
				this.InsertV2DObject (baseObject, clippedPoly);
			}
        }

        public override void InsertRect(BaseObject baseObject, Vector3 pt1, Vector3 pt2, 
			Vector3 pt3, Vector3 pt4, LineProperties lineProps, FillProperties fillProps, V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertRect(baseObject, pt1, pt2, pt3, pt4, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

		public void InsertRectNoClip (BaseObject baseObject, Vector3 pt1, Vector3 pt2,
			Vector3 pt3, Vector3 pt4, LineProperties lineProps, FillProperties fillProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{
			// Inserts the rectangle unclipped through the base implementation.
			base.InsertRect(baseObject, pt1, pt2, pt3, pt4, lineProps, fillProps, objectBehaviorFlags, priority);
		}

		public void InsertRectNoClip (BaseObject baseObject, Vector3 pt1, Vector3 pt2,
			Vector3 pt3, Vector3 pt4, LineProperties lineProps, FillProperties fillProps, V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			base.InsertRect(baseObject, pt1, pt2, pt3, pt4, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
		}

        /// <summary>
        /// Polygons are passed to the base without clipping. In this class only points, line
        /// segments, infinite lines, rectangles, solids and meshes are clipped.
        /// </summary>
        public override void InsertPoly3Ex(BaseObject baseObject, Poly3Ex poly, LineProperties lineProps, FillProperties fillProps,
                                  V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            base.InsertPoly3Ex(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, priority);
        }

        public override void InsertPoly3Ex(BaseObject baseObject, Poly3Ex poly, LineProperties lineProps, FillProperties fillProps,
                                  V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoly3Ex(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

		/// <summary>
		/// Same effect as the override above, and used by InsertSolid for faces it has already cut.
		/// </summary>
		public void InsertPoly3ExNoClip (BaseObject baseObject, Poly3Ex poly, LineProperties lineProps, FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{
			base.InsertPoly3Ex (baseObject, poly, lineProps, fillProps, objectBehaviorFlags, priority);
		}

		public void InsertPoly3ExNoClip (BaseObject baseObject, Poly3Ex poly, LineProperties lineProps, FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			base.InsertPoly3Ex (baseObject, poly, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
		}

        public override void InsertPoly3(BaseObject baseObject, Poly3 poly, LineProperties lineProps, FillProperties fillProps,
                                  V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            base.InsertPoly3(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, priority);
        }

        public override void InsertPoly3(BaseObject baseObject, Poly3 poly, LineProperties lineProps, FillProperties fillProps,
                               V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoly3(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

		/// <summary>
		/// Calls the base directly, with no clipping.
		/// </summary>
		public void InsertPoly3NoClip (BaseObject baseObject, Poly3 poly, LineProperties lineProps, FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{
			base.InsertPoly3 (baseObject, poly, lineProps, fillProps, objectBehaviorFlags, priority);
		}

		public void InsertPoly3NoClip (BaseObject baseObject, Poly3 poly, LineProperties lineProps, FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			base.InsertPoly3 (baseObject, poly, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
		}

        public override void InsertPoly2Ex(BaseObject baseObject, CyMath.Geo2D.Poly2Ex poly, LineProperties lineProps, FillProperties fillProps,
                                  V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            base.InsertPoly2Ex(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, priority);
        }

        public override void InsertPoly2Ex(BaseObject baseObject, CyMath.Geo2D.Poly2Ex poly, LineProperties lineProps, FillProperties fillProps,
                                  V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoly2Ex(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

		/// <summary>
		/// Calls the base directly, with no clipping.
		/// </summary>
		public void InsertPoly2ExNoClip (BaseObject baseObject, CyMath.Geo2D.Poly2Ex poly, LineProperties lineProps, FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{
			base.InsertPoly2Ex(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, priority);
		}

		public void InsertPoly2ExNoClip (BaseObject baseObject, CyMath.Geo2D.Poly2Ex poly, LineProperties lineProps, FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			base.InsertPoly2Ex(baseObject, poly, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
		}

		/// <summary>
		/// Uses the base object's DrawingPriority.
		/// </summary>
		public virtual void InsertSolid (BaseObject baseObject, Solid solid, LineProperties unClippedLineProps, FillProperties clippedFillProps, V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			this.InsertSolid (baseObject, solid, unClippedLineProps, clippedFillProps, objectBehaviorFlags, baseObject.DrawingPriority);
		}

		/// <summary>
		/// Rejects a solid that has no vertex on the inside of some plane, then cuts a copy with
		/// SplitSolid, leaving the caller's solid unchanged. The cut-face fill is
		/// clipDefaultFillProps, unless applyClipFillPropsGenerally is false and clippedFillProps
		/// is given; then a copy of clippedFillProps is used. Without hidden-line removal the faces
		/// are inserted at once; with it they are stored for RecalculateContent.
		/// </summary>
		public virtual void InsertSolid (BaseObject baseObject, Solid solid, LineProperties unClippedLineProps, FillProperties clippedFillProps, V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{

				CyMath.Plane[] clippingPlanes = this.GetClippingPlanes ();
				if (!InsideClippingPlanes (solid, clippingPlanes))
				return;

			bool clipped = false;
			Solid currSolid = new Solid( solid );
			FillProperties currFillProps = this.clipDefaultFillProps;
			if( !this.applyClipFillPropsGenerally )
			{
				if( clippedFillProps != null )
					currFillProps = new FillProperties( clippedFillProps );
			}

			// SplitSolid replaces currSolid and sets clipped once any plane produced a non-empty
			// right part.
			SplitSolid ( clippingPlanes, ref clipped, ref currSolid );

			if (!this.HiddenLineRemoval)
			{
				Poly3ExList leftPolys = new Poly3ExList();
				Poly3ExList rightPolys = new Poly3ExList();

				// Only after a cut are faces sorted by the ClipFlagPoly marker: unmarked faces get
				// the uncut styles and marked faces get the clip styles. An uncut solid has all
				// its faces drawn with the uncut styles.
				if (clipped)
				{
				  rightPolys.AddRange( currSolid.GetFacesPolysMaterialSpecific( ClipFlagPoly, false ));
				  leftPolys.AddRange( currSolid.GetFacesPolysMaterialSpecific( ClipFlagPoly, true ));
				}
				else
				  rightPolys.AddRange (currSolid.FacesPolys ());

				foreach (Poly3Ex poly in rightPolys)
					this.InsertPoly3ExNoClip (baseObject, poly, unClippedLineProps != null ? unClippedLineProps : this.noClipLineProps, this.noClipFillProps, objectBehaviorFlags, priority);
				foreach (Poly3Ex clPoly in leftPolys)
					this.InsertPoly3ExNoClip (baseObject, clPoly, clipLineProps, currFillProps, objectBehaviorFlags, priority);

			}
			else
			{
			  // Each call adds a new SolidInfo to the base object's list. Earlier entries are
			  // kept, because only RemoveBaseObject clears them.
			  TriangledObjectList triangledObjectList = null;
			  if (! this.baseTriangledObjectInfo.ContainsKey(baseObject))
			  {
				triangledObjectList = new TriangledObjectList();
				this.baseTriangledObjectInfo.Add(baseObject, triangledObjectList);
			  }
			  else
			  {
				triangledObjectList = this.baseTriangledObjectInfo[baseObject];
				}
			  // SolidInfo transforms currSolid itself into view coordinates; currSolid is the copy
			  // made above.
			  SolidInfo solidInfo = new SolidInfo( currSolid, this.matrixWC_ViewManC );
			  solidInfo.lineProps = (unClippedLineProps != null) ? unClippedLineProps : this.noClipLineProps;
			  solidInfo.fillProps = this.noClipFillProps;
			  solidInfo.clippedLineProps = this.clipLineProps;
			  solidInfo.clippedFillProps = currFillProps;
			  solidInfo.objectBehaviorFlags = objectBehaviorFlags;
			  triangledObjectList.Add( solidInfo );
			  this.hiddenLineContentChanged = true;
			  // While the view is disabled only the dirty flag is set, and Enable recalculates
			  // later.
			  if (this.viewManagerEnabled)
				this.RecalculateContent ();
			}
		}

		/// <summary>
		/// Cuts a solid without drawing it. isInside reports the same test InsertSolid uses. When
		/// it is false, or no plane cut the solid, the input object itself is returned; otherwise a
		/// new solid is returned.
		/// </summary>
		public Solid ClippSolid ( Solid theSolid, out bool isInside )
		{
			isInside = false;
			CyMath.Plane[] clippingPlanes = this.GetClippingPlanes ();
			isInside = InsideClippingPlanes( theSolid, clippingPlanes );
			if( !isInside )
				return theSolid;

			bool clipped = false;
			Solid currSolid = new Solid( theSolid );

			SplitSolid ( clippingPlanes, ref clipped, ref currSolid );

			if( ! clipped )
				return theSolid;

			return currSolid;
		}

		/// <summary>
		/// Splits by each non-null plane in turn and keeps the right part. After a split with a
		/// non-empty right part, the previous solid and the left part are disposed, so currSolid
		/// must be a solid the caller no longer needs; InsertSolid and ClippSolid pass a copy.
		/// </summary>
		private static void SplitSolid (CyMath.Plane [] clippingPlanes, ref bool clipped, ref Solid currSolid)
		{
			foreach (CyMath.Plane plane in clippingPlanes)
			{
				if (plane == null) continue;
				// Split works on a copy, so currSolid stays valid when a plane's result is
				// discarded.
				Solid tempSolid = new Solid (currSolid);
				Solid leftSolid = new Solid ();
				Solid rightSolid = new Solid ();
				tempSolid.Split (plane, leftSolid, rightSolid, ClipFlagPoly);
				if (rightSolid.IsEmpty)
					continue;
				currSolid.Dispose (); // destroy old solid
				leftSolid.Dispose ();
				currSolid = rightSolid;
				clipped = true;
			}
		}

		/// <summary>
		/// Returns false if, for some non-null plane, no face vertex lies on its positive side or
		/// on the plane. It also returns false when the array holds no non-null plane, because the
		/// result only becomes true inside the loop; the BBox3 overload returns true in that case.
		/// A null array throws when it is enumerated.
		/// </summary>
		private static bool InsideClippingPlanes (Solid theSolid, CyMath.Plane[] clippingPlanes)
		{
			bool theyAreInside = false;
			Poly3ExList poly3dExes = new Poly3ExList ();
			poly3dExes.AddRange (theSolid.FacesPolys ());
			foreach (CyMath.Plane plane in clippingPlanes)
			{
				if (plane == null)
					continue;
				theyAreInside = false;
				foreach (Poly3Ex poly3Ex in poly3dExes)
				{
					if (poly3Ex == null)
						continue;
					foreach (Poly3 poly3 in poly3Ex.Contours)
					{
						if (poly3 == null)
							continue;
						foreach (Vector3 point3 in poly3.Points)
						{
							if (point3 == null)
								continue;
							PlaneSide side = plane.GetPlaneSide (point3);
							if (side != PlaneSide.Positive && side != CyMath.Util.PlaneSide.Coplanar)
								continue;
							theyAreInside = true;
							break;
						}
						if (theyAreInside)
							break;
					}
					if (theyAreInside)
						break;
				}
				if (!theyAreInside)
				{
					return false;
				}
			}
			return theyAreInside;
		}

		public virtual void InsertMeshObject (BaseObject baseObject, ISceneNode meshObject, LineProperties lineProps,
			FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags)
		{
			// Uses the base object's DrawingPriority.
			this.InsertMeshObject (baseObject, meshObject, lineProps,
				fillProps,
				objectBehaviorFlags, baseObject.DrawingPriority);
		}

		/// <summary>
		/// Queues the insert while the view is frozen or disabled, except while the queue itself is
		/// being replayed. Otherwise meshes with empty world bounds, or whose bounding box lies
		/// fully outside one plane, are skipped. Meshes are culled as a whole, never cut. Without
		/// hidden-line removal the mesh is inserted as a V2DMeshObject; with it, its triangles are
		/// stored like a solid's.
		/// </summary>
		public virtual void InsertMeshObject (BaseObject baseObject, ISceneNode meshObject, LineProperties lineProps, FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
		{
			if (baseObject == null || meshObject == null)
				return;
			if( ! this.delayedInserts.IsExecuting )
			{
				if( this.IsFrozen || !this.ViewManagerEnabled )
				{
					// A later insert for the same base object replaces this queued one.
					this.delayedInserts.AddOrReplace (new DelayedMeshInsert (baseObject, meshObject, lineProps, fillProps, objectBehaviorFlags, priority));
					return;
				}
			}

			IBounds bounds = meshObject.WorldBounds; 

			if (bounds.Empty)
				return;

			CyMath.Geo3D.BBox3 curBBox = new CyMath.Geo3D.BBox3 (bounds.BoxMin, bounds.BoxMax);
			if (!InsideClippingPlanes (curBBox))
				return;
			// Missing line properties fall back to a new default LineProperties.
			if (lineProps == null)
				lineProps = new LineProperties ();
			if (!this.HiddenLineRemoval) // No Hidden Line Removal
			{
				V2DMeshObject curMesh = new V2DMeshObject( meshObject, meshObject.GetWorldPosition (), 
					this.matrixWC_ViewManC, lineProps, objectBehaviorFlags, this.RepresentationFlags );
				this.InsertV2DObject( baseObject, curMesh );
			}
			else
			{
				// in this case we have to adjust the dispaly stack
					TriangledObjectList triangledObjectList = null;
				if (!this.baseTriangledObjectInfo.ContainsKey (baseObject))
				{
					triangledObjectList = new TriangledObjectList ();
					this.baseTriangledObjectInfo.Add (baseObject, triangledObjectList);
				}
				else
				{
					triangledObjectList = this.baseTriangledObjectInfo [baseObject];
				}
				ViewManSection.MeshInfo meshInfo = new Brivelin.CyCore.ViewManSection.MeshInfo (
					meshObject, this.matrixWC_ViewManC, this.RepresentationFlags);
				meshInfo.lineProps = lineProps;
				meshInfo.fillProps = fillProps;
				// Meshes have no cut faces, so the clipped properties repeat the uncut ones.
				meshInfo.clippedLineProps = lineProps;
				meshInfo.clippedFillProps = fillProps;
				meshInfo.objectBehaviorFlags = objectBehaviorFlags;
				triangledObjectList.Add (meshInfo);
				this.hiddenLineContentChanged = true;
				if (this.viewManagerEnabled)
					this.RecalculateContent ();
			}
		}
		#endregion
		#region Hidden Line Removal
		/// <summary>
		/// Does nothing while frozen, without hidden-line removal, or when no stored triangles
		/// changed since the last run. Otherwise it removes every V2D object tagged with a
		/// TriangleInfo from the base objects that have stored triangles. It then feeds all stored
		/// triangles to a new HiddenLine and inserts the computed lines as polygons. All base
		/// objects are processed in one pass, so faces of one object can hide lines of another.
		/// </summary>
		protected void RecalculateContent ()
		{
			if( this.IsFrozen )
				return;
			if (!this.HiddenLineRemoval)
				return;
			if (!this.hiddenLineContentChanged)
				return;
			// The flag is cleared before computing, so an exception during the computation leaves
			// it cleared.
			this.hiddenLineContentChanged = false;
			HiddenLine hiddenLine = new HiddenLine (eUnitOfMeasurement.mm);
			foreach (BaseObject currBaseObject in this.baseTriangledObjectInfo.Keys)
			{
			  if( currBaseObject == null )
					continue;
			  V2DObjectList currList = baseObjV2dObjListDict[currBaseObject];
			  if( currList != null )
			  {
				// Iterates backwards so that RemoveAt does not skip entries.
				for( int i = currList.Count - 1; i >= 0; --i )
				{
				  V2DObject currObject = currList[i];
				  if( currObject == null ) continue;
				  // Only objects produced by an earlier run carry a TriangleInfo tag, so all other
				  // drawing of the base object is kept.
				  if( (currObject.Tag as TriangleInfo) != null )
				  {
					currList.RemoveAt( i );
					// When updates are being accumulated, the removed object's area is recorded
					// for repainting.
					if (this.accumulateUpdates)
					{
					  V2DBoundingBox boundBox = currObject.GetDrawingRect( this, null );
					  int a = this.invalidationRects.Add( boundBox );
					}
				  }
				}
			  }

			  TriangledObjectList tObjList = this.baseTriangledObjectInfo[currBaseObject];
			  if (tObjList != null)
			  {
				foreach (TriangledObject currTObj in tObjList)
				{
				  if (currTObj.faceTris != null)
				  {
					foreach (Triangle3 tri in currTObj.faceTris)
					{
					  TriangleInfo tInfo = new TriangleInfo();
					  tInfo.baseObject = currBaseObject;
					  tInfo.triangledObject = currTObj;
					  tInfo.clipped = false;
					  tInfo.poly = tri.Tag as Poly3Ex;
					  // Edge visibility is the negation of the TriangleNeighbours flags for edges
					  // 0, 1 and 2, passed in p1-p2, p2-p3, p3-p1 order.
					  bool ab = !TriangleNeighbours.TriangleGetFlag(tri, 0);
					  bool bc = !TriangleNeighbours.TriangleGetFlag(tri, 1);
					  bool ca = !TriangleNeighbours.TriangleGetFlag(tri, 2);
					  // The TriangleInfo travels with the triangle and comes back as HiddenTag on
					  // each computed line.
					  bool add = hiddenLine.AddTriangle (tri.p1, tri.p2, tri.p3, ab, bc, ca, false, tInfo);
					}
				  }

				  if (currTObj.clippedFaceTris != null)
				  {
					foreach (Triangle3 tri in currTObj.clippedFaceTris)
					{
					  TriangleInfo tInfo = new TriangleInfo();
					  tInfo.baseObject = currBaseObject;
					  tInfo.triangledObject = currTObj;
					  // Triangles of cut faces are marked so their lines get the clipped
					  // properties.
					  tInfo.clipped = true;
					  tInfo.poly = tri.Tag as Poly3Ex;
					  bool ab = !TriangleNeighbours.TriangleGetFlag(tri, 0);
					  bool bc = !TriangleNeighbours.TriangleGetFlag(tri, 1);
					  bool ca = !TriangleNeighbours.TriangleGetFlag(tri, 2);
					  bool add = hiddenLine.AddTriangle (tri.p1, tri.p2, tri.p3, ab, bc, ca, false, tInfo);
					}
				  }
				}
			  }
			}
                
			Poly2List poly2List = hiddenLine.Compute ();
			if (poly2List != null)
			{
				// group the computed lines by their base object
				Dictionary<BaseObject, List<KeyValuePair<hPolyLine, TriangleInfo>>> linesByBaseObject = new Dictionary<BaseObject, List<KeyValuePair<hPolyLine, TriangleInfo>>> ();
				foreach (hPolyLine poly2 in poly2List)
				{
					// Lines without a TriangleInfo tag cannot be assigned to a base object and are
					// dropped.
					if (poly2 == null)
						continue;
					TriangleInfo tInfo = poly2.HiddenTag as TriangleInfo;
					if (tInfo == null)
						continue;
					List<KeyValuePair<hPolyLine, TriangleInfo>> lines = null;
					if (linesByBaseObject.ContainsKey (tInfo.baseObject))
					{
						lines = linesByBaseObject [tInfo.baseObject];
					}
					else
					{
						lines = new List<KeyValuePair<hPolyLine, TriangleInfo>> ();
						linesByBaseObject.Add (tInfo.baseObject, lines);
					}
					lines.Add (new KeyValuePair<hPolyLine, TriangleInfo> (poly2, tInfo));
				}

				foreach (BaseObject currBaseObject in linesByBaseObject.Keys)
				{
					List<KeyValuePair<hPolyLine, TriangleInfo>> lines = linesByBaseObject [currBaseObject];
					if (lines == null)
						continue;

					// unclipped faces
					foreach (KeyValuePair<hPolyLine, TriangleInfo> linePair in lines)
					{
						hPolyLine poly2 = linePair.Key;
						TriangleInfo tInfo = linePair.Value;
						// Each visible uncut line becomes its own V2DPolygon with the object's
						// uncut styles and the base object's drawing priority. The tag lets the
						// next run remove it.
						if (poly2 == null || tInfo == null || tInfo.clipped)
							continue;
						if (poly2.Points != null)
						{
							if (poly2.Points.Count > 0)
							{
								Poly2Ex poly2Ex = new Poly2Ex ();
								int i = poly2Ex.Contours.Add (poly2);
								V2DPolygon poly2D = new V2DPolygon (poly2Ex, tInfo.triangledObject.fillProps, tInfo.triangledObject.lineProps, tInfo.triangledObject.objectBehaviorFlags, tInfo.baseObject.DrawingPriority);
								poly2D.Tag = tInfo;
								this.InsertV2DObject( tInfo.baseObject, poly2D );
							}
						}
					}

					// clipped faces
					Dictionary<Poly3Ex, TriangleInfo> poly3List = new Dictionary<Poly3Ex, TriangleInfo>();
					// Clipped lines are handled per source face. Lines of solid cut faces register
					// their face once in poly3List, and that whole face is drawn afterwards; lines
					// without a source face are drawn one by one.
					foreach (KeyValuePair<hPolyLine, TriangleInfo> linePair in lines)
					{
						TriangleInfo tInfo = linePair.Value;
						if (tInfo == null)
							continue;
						if (!tInfo.clipped)
							continue;
						if (tInfo.poly == null)
						{
							hPolyLine poly2 = linePair.Key;
							if (poly2 != null && poly2.Points != null)
							{
								if (poly2.Points.Count > 0)
								{
									Poly2Ex poly = new Poly2Ex ();
									int i = poly.Contours.Add (poly2);
									V2DPolygon poly2D = new V2DPolygon (poly, tInfo.triangledObject.clippedFillProps, tInfo.triangledObject.clippedLineProps, tInfo.triangledObject.objectBehaviorFlags, tInfo.baseObject.DrawingPriority);
									poly2D.Tag = tInfo;
									this.InsertV2DObject (tInfo.baseObject, poly2D);
								}
							}
						}
						else if (!poly3List.ContainsKey (tInfo.poly))
						{
							// Applies the same facing test as SolidInfo.FindTris before a face is
							// registered.
							CyMath.Plane plane = tInfo.poly.GetPolygonPlane ();
							if (plane == null)
								continue;
							if (tInfo.poly.ContourCount == 1)
							{
								if (plane.Normal.z <= 0.0)
									continue;
							}
							else
							{
								if (plane.Normal.z >= 0.0)
									continue;
							}
							// The dictionary key removes duplicates: a face hit by many lines is
							// added once, with the first TriangleInfo seen.
							poly3List.Add (tInfo.poly, tInfo);
						}
					}

					// Each cut face is drawn as one polygon built from its view-space 3D points,
					// not from the hidden-line output, so the polygon covers the whole face.
					foreach (KeyValuePair<Poly3Ex, TriangleInfo> p3PlinePair in poly3List)
					{
						Poly3Ex p3Poly = p3PlinePair.Key;
						TriangleInfo p3TInfo = p3PlinePair.Value;

						Poly2Ex poly = new Poly2Ex ();
						// A single contour is the outline. With several contours, the last one is
						// the outline and all earlier ones are holes. Example: contours [h1, h2,
						// outer] give outline outer with holes h1 and h2.
						if (p3Poly.ContourCount == 1)
						{
							Poly2 poly2 = new Poly2 ();
							foreach (Vector3 vec3 in p3Poly.Contours[0].Points)
							{
								int i = poly2.Points.Add (new Vector2 (vec3));
							}
							poly.AddContour (poly2);
						}
						else
						{
							Poly2 poly2 = new Poly2 ();
							foreach (Vector3 vec3 in p3Poly.Contours[p3Poly.ContourCount - 1].Points)
							{
								int i = poly2.Points.Add (new Vector2 (vec3));
							}
							poly.AddContour (poly2);
							for (int j = 0; j < p3Poly.ContourCount - 1; j++)
							{
								poly2 = new Poly2 ();
								foreach (Vector3 vec3 in p3Poly.Contours[j].Points)
								{
									int i = poly2.Points.Add (new Vector2 (vec3));
								}
								poly.AddHole (poly2);
							}
						}
						if (poly == null) continue;
						if (poly.Contours == null) continue;
						if (poly.Contours.Count <= 0) continue;
						// Faces whose first contour has no point list are skipped.
						if (poly.Contours [0].Points == null) continue;

						V2DPolygon poly2D = new V2DPolygon (poly, p3TInfo.triangledObject.clippedFillProps, p3TInfo.triangledObject.clippedLineProps, p3TInfo.triangledObject.objectBehaviorFlags, p3TInfo.baseObject.DrawingPriority);
						poly2D.Tag = p3TInfo;
						this.InsertV2DObject( p3TInfo.baseObject, poly2D );
					}
				}
			}
		}
	#endregion
		}
}
