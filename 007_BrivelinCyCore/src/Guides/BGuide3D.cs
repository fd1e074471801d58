/*
 * Represents a guide as a 3D line between two points, either a bounded segment or an endless line,
 * with an optional reference plane. Insert3DRep builds a scene group for the line once and reuses
 * it on later calls. Move and the IsSelected setter update the lines already in that group in
 * place rather than rebuilding it. An ObjectChanged notification or Dispose releases the group, so
 * the next 3D insertion rebuilds it from the current fields. Insert2DRep picks a clipped or
 * unclipped insert, and an infinite-line or segment insert, from the view manager's kind and the
 * endless flag.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;

using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Guides {
	[Serializable]
	public class BGuide3D : BaseObject {
		public enum EnterMode {
			AxisX,
			AxisY,
			AxisZ,
			TwoPoints,
			TwoPointsEndless,
			AutoEdge,
			ParallelEdgePlane,
			ParallelEdgePlaneDistance,
			TwoPointsEndlessPlane,
			OrthogonalPlane,
			VerticalPlane,
			HorizontalPlane
		}

		/// <summary>
		/// Null until Insert3DRep first runs, and again after an ObjectChanged update or disposal;
		/// null means the next 3D insertion builds a new group.
		/// </summary>
		private ISceneNode visuContainer;

		/// <summary>
		/// The fields are readonly, but the vectors they hold are mutable: Move translates them in
		/// place, and P1/P2 expose the same instances.
		/// </summary>
		private readonly Vector3 p1;
		private readonly Vector3 p2;
		private readonly bool endless;

		// if defined, this plane is used to build a drawing plane for the guides' view;
		private Plane referencePlane;

		/// <summary>
		/// Makes repeated Dispose calls release the scene group at most once.
		/// </summary>
		private bool disposed;

		/// <summary>
		/// Stores clones of the points and of the plane rather than the caller's instances; a null
		/// plane stays null.
		/// </summary>
		public BGuide3D(Document doc, ViewMap3D viewMap, Vector3 pt1, Vector3 pt2, bool endless,
				Plane referencePlane)
			: base(doc) {

			this.p1 = (Vector3) pt1.Clone();
			this.p2 = (Vector3) pt2.Clone();
			this.endless = endless;
			this.referencePlane = referencePlane == null ? null : (Plane) referencePlane.Clone();
		}

		/// <summary>
		/// Used by Clone and CloneUndo; copies the geometry the same way the main constructor does,
		/// while the base constructor handles the shared state.
		/// </summary>
		public BGuide3D(BGuide3D source)
			: base(source) {

			this.p1 = (Vector3) source.p1.Clone();
			this.p2 = (Vector3) source.p2.Clone();
			this.endless = source.endless;
			this.referencePlane = source.referencePlane == null ? null : (Plane) source.referencePlane.Clone();
		}

		#region Serialization
		/// <summary>
		/// Scans the entries linearly and returns false when the name is absent, for example
		/// "referencePlane", which GetObjectData writes only when a plane is set.
		/// </summary>
		private static bool ContainsName(SerializationInfo info, string name)
		{
			foreach (SerializationEntry entry in info)
				if (entry.Name == name)
					return true;
			return false;
		}
		#endregion Serialization

		#region IDisposable Members

		/// <summary>
		/// The group is released only on an explicit dispose. LockDispose is cleared first to undo
		/// the lock set in Insert3DRep. The finally block runs base disposal even if the release
		/// throws.
		/// </summary>
		protected override void Dispose(bool disposing) {
			try {
				if(!this.disposed) {
					if(disposing && this.visuContainer != null) {
						this.visuContainer.LockDispose = false;
						SceneManager.DisposeSceneNode(this.visuContainer);
						this.visuContainer = null;
					}
					this.disposed = true;
				}
			} finally {
				base.Dispose(disposing);
			}
		}

		#endregion IDisposable Members

		#region ICloneable Members

		/// <summary>
		/// Unlike CloneUndo, gives the copy a new Guid so it is a separate object.
		/// </summary>
		public override object Clone() {
			return new BGuide3D(this) { objectGuid = Guid.NewGuid() };
		}

		#endregion ICloneable Members

		#region ISerializable Members

		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);

			// write out data
			info.AddValue("point1", this.p1);
			info.AddValue("point2", this.p2);
			info.AddValue("endless", this.endless);
			// The key is absent for guides without a plane, so readers have to test for it before
			// reading it.
			if (this.referencePlane != null)
				info.AddValue("referencePlane", this.referencePlane);
		}

		#endregion ISerializable Members

		#region IModifiable Members

		/// <summary>
		/// Only the Delete bit counts; a mask such as Delete combined with other flags still
		/// returns true.
		/// </summary>
		public override bool IsMutableBy(Modifications modification) {
			return (modification & (
				Modifications.Delete
			)) != 0;
		}

		/// <summary>
		/// Discarding the cached group is enough on ObjectChanged, because Insert3DRep rebuilds it
		/// from the fields. Other descriptions are ignored.
		/// </summary>
		public override void UpdateModified(BaseObjectEventArgs eventArgs) {
			BaseObjectEventDescription desc = eventArgs.Description;

			switch(desc) {
				case BaseObjectEventDescription.ObjectChanged:
					if(this.visuContainer != null) {
						this.visuContainer.LockDispose = false;
						SceneManager.DisposeSceneNode(this.visuContainer);
						this.visuContainer = null;
					}
					break;
			}
		}

		#endregion IModifiable Members

		#region IMovable Members

		public override void Move(Vector3 translation, bool createUndoEntry) {
			// The undo entry is added before the points change.
			if(createUndoEntry)
				this.Document.DocUndoManager.AddElement(this);

			this.p1.Translate(translation);
			this.p2.Translate(translation);

			// Translates the cached lines by the same vector so the 3D view stays aligned without
			// a rebuild.
			if(this.visuContainer != null) {
				using(IColoredLine3Enumerator cle = this.visuContainer.Lines3D.GetEnumerator()) {
					while(cle.MoveNext()) {
						ColoredLine3 cl = cle.Current;
						cl.Line.p1.Translate(translation);
						cl.Line.p2.Translate(translation);
					}
				}
			}
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry) {
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry) {
		}

		public override void Mirror(Plane plane, bool createUndoEntry) {
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry) {
		}

		#endregion IMovable Members

		#region I2DInsertable Members

		public override void Insert2DRep(ViewMan2D viewMan) {
			// Section views skip this filter. Other views show the guide only when its
			// view-specific flag matches what the view prefers.
			if(!(viewMan is ViewManSection)) {
				if((viewMan.PrefersViewSpecific && !this.IsViewSpecific) ||
						(!viewMan.PrefersViewSpecific && this.IsViewSpecific)) {
					return;
				}
			}

			if(!Application.Settings.Common.ShowGuides) return;

			// Points that coincide would give no direction, so the guide is not inserted.
			if(Util.NearZero(this.p1.GetDistanceTo(this.p2))) return;

			if(this.Endless) {
				// Section views take the NoClip variants; other views take the plain inserts.
				if(viewMan is ViewManSection) {
					( (ViewManSection) viewMan).InsertInfiniteLineNoClip(this, this.p1, this.p2,
						Props.LineProps, V2DObjectBehaviorFlags.Visible |
						V2DObjectBehaviorFlags.Selectable |
						V2DObjectBehaviorFlags.Snapable |
						V2DObjectBehaviorFlags.Infinite);
				} else {
					viewMan.InsertInfiniteLine(this, this.p1, this.p2,
						Props.LineProps, V2DObjectBehaviorFlags.Visible |
						V2DObjectBehaviorFlags.Selectable |
						V2DObjectBehaviorFlags.Snapable |
						V2DObjectBehaviorFlags.Infinite);
				}
			} else {
				if(viewMan is ViewManSection) {
					((ViewManSection) viewMan).InsertLineSegmentNoClip(this, this.p1, this.p2,
						Props.LineProps, V2DObjectBehaviorFlags.Visible |
						V2DObjectBehaviorFlags.Selectable |
						V2DObjectBehaviorFlags.Snapable);
				} else {
					viewMan.InsertLineSegment(this, this.p1, this.p2,
						Props.LineProps, V2DObjectBehaviorFlags.Visible |
						V2DObjectBehaviorFlags.Selectable |
						V2DObjectBehaviorFlags.Snapable);
				}
			}
		}

		public override Poly2 GetPoly2D(ViewMan2D viewMan) {
			return base.GetPoly2D(viewMan);
		}
		#endregion I2DInsertable Members

		#region I3DInsertable Members

		public override void Insert3DRep(ViewMan3D viewMan) {
			if(!Application.Settings.Common.ShowGuides) return;

			if(this.visuContainer == null) {
				this.visuContainer = SceneManager.CreateGroupNode();
				this.visuContainer.GUID = this.ObjectGuid;
				this.visuContainer.LockDispose = true;		// we are adding to the scene tree
															// so we have to remember we did
															// not add a reference initially

				ColoredLine3 cl3 = new ColoredLine3();
				// Without properties the line keeps ColoredLine3's default color.
				if(this.Props != null)
					cl3.Color = new MeltaBex.Color4(this.Props.LineProps.LineColor);

				cl3.Line.p1.CopyValuesFrom(this.p1);
				cl3.Line.p2.CopyValuesFrom(this.p2);

				cl3.Endless = this.endless;
				cl3.Selected = this.IsSelected;
				// The line receives the same plane instance as the guide, not a clone.
				cl3.ReferencePlane = this.referencePlane;

				cl3.ParentNode = this.visuContainer;		// updates the parent with reference counting
				this.visuContainer.Lines3D.Add(cl3);
			}
			// Runs on every call, whether or not the group was just built.
			viewMan.InsertVisualizationObject(this, this.visuContainer);
		}

		#endregion I3DInsertable Members

		public override bool IsSelected {
			get {
				return base.IsSelected;
			}

			set {
				base.IsSelected = value;

				// Keeps the highlight of the cached lines in step without rebuilding the group.
				if(this.visuContainer != null) {
					using(IColoredLine3Enumerator cle = this.visuContainer.Lines3D.GetEnumerator()) {
						while(cle.MoveNext())
							cle.Current.Selected = value;
					}
				}
			}
		}

		public override object CloneUndo() {
			return new BGuide3D(this);
		}
		#region Attributes

		public Vector3 P1 {
			get { return this.p1; }
		}

		public Vector3 P2 {
			get { return this.p2; }
		}

		public bool Endless {
			get { return this.endless; }
		}

		public Plane ReferencePlane {
			get {
				return this.referencePlane;
			}
			// The cached 3D line keeps the previous plane until the group is rebuilt.
			set {
				this.referencePlane = value;
			}
		}

		[Brivelin.PrilaZo.Attributes.AssignableProperty(typeof(ResourceHelper), "strCommonProps")]
		public GuideProperties Props {
			// Returns null when the stored object is not a GuideProperties.
			get { return this.objectProps.GetTypedObject(typeof(GuideProperties)) as GuideProperties; }
		}
		#endregion Attributes
	}
}
