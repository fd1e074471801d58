/*
 * Defines a terrain shaper driven by a polyline of 3D control points, plus the properties object
 * that holds those points, a segment count and line styling. The element keeps its settings as a
 * TerrainFormHeightLineProperties entry in objectProps and reads them back through Props each time
 * it needs them. The top-view drawing and HeightPoints both pad the control points with a mirrored
 * point at each end and sample TerrainMath.CatmullRoomInterpolate over every span. The drawing
 * uses a fixed 16 samples per span, while HeightPoints uses Segments. The properties class handles
 * copying, serialization, dialog pages and stored defaults.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.MeltaBex.Public;
using Brivelin.CyNcStruct;

using static Brivelin.CyAEC.Model.BTerrain;

namespace Brivelin.CyAEC.Elements.Terrain {
	#region TerrainFormHeightLine
	[Serializable]
	public class TerrainFormHeightLine : BaseTerrainShaper {
		/// <summary>
		/// Clones the passed defaults so this element never shares the defaults instance, and later
		/// edits to one leave the other unchanged.
		/// </summary>
		public TerrainFormHeightLine(Document doc, TerrainFormHeightLineProperties defaultProperties) : base(doc) {
			TerrainFormHeightLineProperties P = (TerrainFormHeightLineProperties)defaultProperties.Clone();
			int LId = this.objectProps.Add(P);
		}

		/// <summary>
		/// Adds the given properties object itself rather than a copy, and passes a null document
		/// to the base.
		/// </summary>
		internal TerrainFormHeightLine(TerrainFormHeightLineProperties properties):base((Brivelin.CyCore.Document)null) {
			int LId = this.objectProps.Add(properties);
		}

		public TerrainFormHeightLine(TerrainFormHeightLine source) : base(source) {
		}

		#region Serialization
		protected TerrainFormHeightLine(SerializationInfo info, StreamingContext context) : base(info, context) {
		}
		#endregion // Serialization

		/// <summary>
		/// Draws only in the top view and only when there are at least two control points. Other
		/// views, null properties and shorter lists produce nothing.
		/// </summary>
		public override void Insert2DRep(ViewMan2D viewMan) {
			TerrainFormHeightLineProperties P = this.Props;
			if (P == null)
				return;

			if (viewMan is ViewManTopView) {
				Vector3List newPoints = P.Points;
				if (newPoints == null || newPoints.Count < 2)
					return;

				Poly3 w1 = new Poly3();
				Poly3 w2 = new Poly3();
				// Pads the start with the second point mirrored through the first, so the first
				// real span has a neighbour before it. Example: points (0,0), (2,0), (5,1) give a
				// padded start of (-2,0) and, two lines below, a padded end of (8,2).
				w1.Points.Add(newPoints[0] + (newPoints[0] - newPoints[1]));
				w1.Points.AddRange(newPoints);
				w1.Points.Add(newPoints[newPoints.Count - 1] + (newPoints[newPoints.Count - 1] - newPoints[newPoints.Count - 2]));

				int resolution = 16;
				double u;
				double stepU = 1.0 / (double)resolution;
				// With n control points w1 holds n+2, so i runs from 1 to n-1 and covers n-1
				// spans, each using the four neighbours i-1 to i+2. For n = 3 that is 2 spans and
				// 32 samples in w2.
				for(int i = 1; i < w1.PointCount-2; i++) {
					Vector3 p0 = w1.Points[i - 1];
					Vector3 p1 = w1.Points[i];
					Vector3 p2 = w1.Points[i + 1];
					Vector3 p3 = w1.Points[i + 2];

					// Within each span u takes the values 0, 1/16, and so on up to 15/16.
					u = 0.0;
					for (int j = 0; j < resolution; j++) {
						Vector3 v1 = TerrainMath.CatmullRoomInterpolate(p0, p1, p2, p3, u);
						int id = w2.Points.Add(v1);
						u += stepU;
					}
				}

				// Inserts the sampled curve rather than the raw control points, with snap,
				// highlight and edit behaviour and no fill.
				viewMan.InsertPoly3(this, w2, P.LineProps, FillProperties.Empty, V2DObjectBehaviorFlags.Snap | V2DObjectBehaviorFlags.Highlight | V2DObjectBehaviorFlags.Editable);

			}
		}

		public override void Insert3DRep(ViewMan3D viewMan) {
		}

		/// <summary>
		/// The top-view outline is built straight from the control points rather than from the
		/// sampled curve. Other views, or fewer than two points, fall back to the base.
		/// </summary>
		public override Poly2 GetPoly2D(ViewMan2D viewMan) {
			TerrainFormHeightLineProperties P = Props;
			if (viewMan is ViewManTopView) {
				if (P != null && P.Points != null && P.Points.Count > 1) {
					return new Poly2(P.Points, false);
				}
			}
			return base.GetPoly2D(viewMan);
		}

		#region Clone
		/// <summary>
		/// Gives the copy a fresh objectGuid. CloneUndo below skips this step.
		/// </summary>
		public override object Clone() {
			TerrainFormHeightLine newObj = new TerrainFormHeightLine(this);
			newObj.objectGuid = Guid.NewGuid();
			return newObj;
		}

		public override object CloneUndo() {
			return new TerrainFormHeightLine(this);
		}
		#endregion // Clone

		#region Dialog
		/// <summary>
		/// Only the singular name comes from this type's resource string; every other case defers
		/// to the base.
		/// </summary>
		public override string GetTypeName(TypeNameCase nameCase) {
			if (nameCase == TypeNameCase.Singular)
				return ResourceHelper.GetString(A.PP.L(48471));

			return base.GetTypeName(nameCase);
		}

		/// <summary>
		/// Sets the dialog title, adds the pages, and only then sets change-chain and
		/// collection-change handling on the dialog. A null args yields null.
		/// </summary>
		public override IList PreparePageDialog(CyDialogPageArgs args) {
			if (args == null)
				return null;
			args.PageDialog.Text = ResourceHelper.GetString(A.PP.L(23487)/*Attribute*/);
			IList newPages = this.AddDialogPages(args);
			args.PageDialog.DataEventHandling = PageEventHandlingType.HandleChangeChain|PageEventHandlingType.HandleCollectionChanges;
			return newPages;
		}
		#endregion // Dialog

		public override ISceneNode GetVisualizationObject() {
			return this.visualizationObject;
		}

		public override void ConstructSolidGeometry() {
		}

		/// <summary>
		/// Shifts each stored control point by translation before calling ConstructSolidGeometry
		/// and base.Move.
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry) {
			foreach (Vector3 v in Props.Points) {
				v.Translate(translation);
			}
			this.ConstructSolidGeometry();
			base.Move(translation, createUndoEntry);
		}

		public override void OnReconstructReferences() {
			base.OnReconstructReferences();
		}

		public override void OnReconstructSolidGeometry() {
			base.OnReconstructSolidGeometry();
		}

		/// <summary>
		/// Uses the same padding and span walk as Insert2DRep, but takes P.Segments samples per
		/// span and emits one vertex per sample. Null properties or fewer than two points give an
		/// empty list.
		/// </summary>
		public override Vertex3List HeightPoints {
			get {
				Vertex3List vl = new Vertex3List(1);

				TerrainFormHeightLineProperties P = Props;
				if (P == null)
					return vl;

				Vector3List newPoints = P.Points;
				if (newPoints == null || newPoints.Count < 2)
					return vl;

				Poly3 w1 = new Poly3();
				int q = w1.Points.Add(newPoints[0] + (newPoints[0] - newPoints[1]));
				w1.Points.AddRange(newPoints);
				w1.Points.Add(newPoints[newPoints.Count - 1] + (newPoints[newPoints.Count - 1] - newPoints[newPoints.Count - 2]));

				// A Segments value of zero or less adds nothing, because the inner loop never
				// runs. The default of 10 gives 10 samples per span, so 3 control points yield 20
				// vertices.
				int resolution = P.Segments;
				double u;
				double stepU = 1.0 / (double)resolution;
				for (int i = 1; i < w1.PointCount - 2; i++) {
					Vector3 p0 = w1.Points[i - 1];
					Vector3 p1 = w1.Points[i];
					Vector3 p2 = w1.Points[i + 1];
					Vector3 p3 = w1.Points[i + 2];

					u = 0.0;
					for (int j = 0; j < resolution; j++) {
						Vector3 v1 = TerrainMath.CatmullRoomInterpolate(p0, p1, p2, p3, u);
						Vertex3 final = new Vertex3();
						final.Position.CopyValuesFrom(v1);
						// Each vertex gets an upward normal and uses its own x and y as texture
						// coordinates.
						final.Normal.SetValues(0, 0, 1);
						final.TextureCoordinate.SetValues(v1.x, v1.y);
						vl.Add(final);
						u += stepU;
					}
				}
				return vl;
			}
		}

		public override TerrainOp CombineMode {
			get {
				return TerrainOp.Insert;
			}
		}

		/// <summary>
		/// Returns null when objectProps holds no entry of this properties type.
		/// </summary>
		public TerrainFormHeightLineProperties Props {
			get {
				return this.objectProps.GetTypedObject(typeof(TerrainFormHeightLineProperties)) as TerrainFormHeightLineProperties;
			}
		}
	}
	#endregion

	#region TerrainFormHeightLineProperties
	[Serializable]
	public class TerrainFormHeightLineProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider {
		/// <summary>
		/// Clones the point list so it stays independent of the caller's list. Segments starts at
		/// 10 and the line styling copies LineProperties.Default.
		/// </summary>
		public TerrainFormHeightLineProperties(Vector3List newPoints) : base(typeof(TerrainFormHeightLine), 0) {
			points = (Vector3List)newPoints.Clone();
			segments = 10;
			lineProps = new LineProperties(LineProperties.Default);
		}

		private Vector3List points;
		private int segments;
		
		private LineProperties lineProps;

		public TerrainFormHeightLineProperties(TerrainFormHeightLineProperties source) : base(source) {
			if (source == null)
				throw new BaseArgumentNullException(A.PP.L(4575)/*source*/, A.PP.L(48648)/*SceneLinePropertiesProperties.Clone()*/);
			// Copies the points and line properties rather than sharing them with the source.
			this.points = (Vector3List)source.points.Clone();
			this.segments = source.segments;
			this.lineProps = new LineProperties(source.lineProps);
		}

		#region Serialization
		/// <summary>
		/// Reads the same three keys that GetObjectData writes, so a key change must be made in
		/// both places.
		/// </summary>
		protected TerrainFormHeightLineProperties(SerializationInfo info, StreamingContext context) : base(info, context) {
			points = (Vector3List)info.GetValue(A.PP.L(48635)/*points*/, typeof(Vector3List));
			segments = (int)info.GetValue(A.PP.L(46232)/*segments*/, typeof(int));
			lineProps = (LineProperties)info.GetValue(A.PP.L(32272)/*lineProps*/, typeof(LineProperties));
		}
		#endregion // Serialization

		#region Data transfer
		/// <summary>
		/// Throws on a null or wrongly typed destination and does nothing when copying onto itself.
		/// The base values are copied first, then the point list is cloned and the line properties
		/// are copied into the destination's existing instance.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination) {
			if (destination == null)
				throw new BaseArgumentNullException(A.PP.L(4369)/*destination*/);
			if (destination == this)
				return;

			TerrainFormHeightLineProperties destLine = destination as TerrainFormHeightLineProperties;
			if (destLine == null)
				throw new BaseArgumentException(A.PP.L(48520)/*TerrainFormHeightLineProperties expected.*/, A.PP.L(4369)/*destination*/);

			base.CopyValuesTo(destination);
			destLine.points = (Vector3List)points.Clone();
			destLine.segments = segments;
			lineProps.CopyValuesTo(destLine.lineProps);
		}

		// Dialog
		public bool AddDialogPages(CyDialogPageArgs args) {
			// Fires the adding and added events with the same args and adds no pages itself, so
			// listeners supply every page. The result is always true.
			AddDialogPagesEventArgs addEventArgs = new AddDialogPagesEventArgs(args);

			this.FireAddingDialogPages(addEventArgs);

			this.FireAddedDialogPages(addEventArgs);

			return true;
		}

		// Config defaults
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs) {
			// With no config category this returns false and leaves every field unchanged. A
			// missing or null segments option resets segments to 10.
			bool result = true;
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat != null) {
				// Properties
				CyConfigOption opt = cat.Options[A.PP.L(46232)/*segments*/];
				if (opt != null && opt.Value != null) {
					segments = (int)opt.Value;
				} else {
					segments = 10;
				}
				// from ObjectProperties
				this.lineProps.ReadDefaults(eventArgs);
			} else {
				result = false;
			}
			return result;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs) {
			// Writes segments and the line defaults, then returns whether the configuration
			// persisted the changes. With no category it returns false without writing anything.
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat == null)
				return false;

			// Properties
			CyConfigOption opt = cat.Options[A.PP.L(46232)/*segments*/, true];
			if (opt != null)
				opt.Value = segments;

			// from ObjectProperties
			lineProps.WriteDefaults(eventArgs);

			return cat.Configuration.PersistChanges();
		}
		#endregion // Data transfer

		#region Clone
		public override object Clone() {
			return new TerrainFormHeightLineProperties(this);
		}
		#endregion // Clone

		#region Serialization
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
			info.AddValue(A.PP.L(48635)/*points*/, points);
			info.AddValue(A.PP.L(46232)/*segments*/, segments);
			info.AddValue(A.PP.L(32272)/*lineProps*/, lineProps);
		}
		#endregion // Serialization

		#region Properties
		/// <summary>
		/// Returns the live list, so changes made through it, such as those made by Move, alter
		/// these properties directly.
		/// </summary>
		public Vector3List Points {
			get { return points; }
		}

		/// <summary>
		/// No range check is made here, and HeightPoints samples nothing for values below 1.
		/// </summary>
		public int Segments {
			get { return segments; }
			set { segments = value; }
		}

		public LineProperties LineProps {
			get { return lineProps; }
		}
		#endregion
    }
	#endregion
}
