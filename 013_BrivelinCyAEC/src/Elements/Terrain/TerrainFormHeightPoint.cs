/*
 * Defines a terrain shaper made from a single 3D point, together with its properties: the point
 * and the text styling used to label it. In the top view the element draws the point's formatted
 * height as text above a small X-shaped cross at the point. HeightPoints returns that one point as
 * a vertex for the terrain. Props fetches the properties from objectProps each time it is used,
 * and the properties class handles copying, serialization, dialog pages and stored defaults.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.MeltaBex.Public;
using Brivelin.CyNcStruct;

using static Brivelin.CyAEC.Model.BTerrain;

namespace Brivelin.CyAEC.Elements.Terrain {
	#region TerrainFormHeightPoint
	[Serializable]
	public class TerrainFormHeightPoint : BaseTerrainShaper {
		/// <summary>
		/// Clones the passed defaults so this element never shares the defaults instance.
		/// </summary>
		public TerrainFormHeightPoint(Document doc, TerrainFormHeightPointProperties defaultProperties) : base(doc) {
			TerrainFormHeightPointProperties P = (TerrainFormHeightPointProperties)defaultProperties.Clone();
			int LId = this.objectProps.Add(P);
		}

		/// <summary>
		/// Adds the given properties object itself rather than a copy, and passes a null document
		/// to the base.
		/// </summary>
		internal TerrainFormHeightPoint(TerrainFormHeightPointProperties properties):base((Brivelin.CyCore.Document)null) {
			int LId = this.objectProps.Add(properties);
		}

		public TerrainFormHeightPoint(TerrainFormHeightPoint source) : base(source) {
		}

		#region Serialization
		protected TerrainFormHeightPoint(SerializationInfo info, StreamingContext context) : base(info, context) {
		}
		#endregion // Serialization

		/// <summary>
		/// Draws only in the top view and only when GlobalConfig.Units[1] is set. The label is the
		/// point's z value formatted by that unit.
		/// </summary>
		public override void Insert2DRep(ViewMan2D viewMan) {
			if (viewMan is ViewManTopView) {
				TextProperties textProps = this.Props.TextProps;

				Unit heightUnit = GlobalConfig.Units[1];
				if (heightUnit != null) {
					string value = heightUnit.FormatValue(this.Props.Point.z, true);
					// Creates a Graphics from the active view only to measure the text. It is
					// disposed once drawing is done, whether or not measuring succeeded.
					Graphics gr = (CyCore.Application.ActiveView as Form).CreateGraphics();
					double width = 0.0, height = 0.0;
					// If measuring fails, neither the label nor the cross is drawn.
					if (Brivelin.CyCore.V2D.V2DText.GetTextBoxDIN(gr, textProps.Font, value, ref height, ref width)) {
						double scale = viewMan.Scale;
						// The scaled offsets take wdt from the measured height and hgt from the
						// measured width. Example: scale 2, height 3 and width 10 give wdt 6 and
						// hgt 20, so the text base point moves 3 to the left and 25 up.
						double wdt = height * scale;
						double hgt = width * scale;
						Vector3 basePoint = new Vector3(this.Props.Point);
						basePoint.x -= wdt/2.0;
						basePoint.y += hgt * 1.25;
						// The unscaled measured width and height go to InsertText, along with the
						// text style's font, colour and line count.
						viewMan.InsertText(this, basePoint, value, textProps.Font, width, height, 0, textProps.Color, textProps.LineCount, V2DObjectBehaviorFlags.Highlight  | V2DObjectBehaviorFlags.Editable);
						// The cross has half-size q, a quarter of hgt. With hgt 20, q is 5, so the
						// diagonals run from (x-5, y-5) to (x+5, y+5) and from (x+5, y-5) to (x-5,
						// y+5).
						double q = hgt * 0.25;
						basePoint = this.Props.Point;
						LineProperties lProps = new LineProperties(LineProperties.Default);
						// Draws the cross in the text colour so the label and the marker match.
						lProps.LineColor = textProps.Color;
						viewMan.InsertLineSegment(this, new Vector3(basePoint.x - q, basePoint.y - q, basePoint.z), new Vector3(basePoint.x + q, basePoint.y + q, basePoint.z), lProps, V2DObjectBehaviorFlags.Highlight | V2DObjectBehaviorFlags.Editable);
						viewMan.InsertLineSegment(this, new Vector3(basePoint.x + q, basePoint.y - q, basePoint.z), new Vector3(basePoint.x - q, basePoint.y + q, basePoint.z), lProps, V2DObjectBehaviorFlags.Highlight | V2DObjectBehaviorFlags.Editable);
					}
					gr.Dispose();
				}
			}
		}

		public override void Insert3DRep(ViewMan3D viewMan) {

		}

		#region Clone
		/// <summary>
		/// Gives the copy a fresh objectGuid. CloneUndo below skips this step.
		/// </summary>
		public override object Clone() {
			TerrainFormHeightPoint newObj = new TerrainFormHeightPoint(this);
			newObj.objectGuid = Guid.NewGuid();
			return newObj;
		}

		public override object CloneUndo() {
			return new TerrainFormHeightPoint(this);
		}
		#endregion // Clone

		#region Dialog
		/// <summary>
		/// Only the singular name comes from this type's resource string; every other case defers
		/// to the base.
		/// </summary>
		public override string GetTypeName(TypeNameCase nameCase) {
			if (nameCase == TypeNameCase.Singular)
				return ResourceHelper.GetString(A.PP.L(48824));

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
		/// Translates the stored point in place, then calls ConstructSolidGeometry and base.Move.
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry) {
			Props.Point.Translate(translation);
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
		/// Returns exactly one vertex: the point itself, with an upward normal and its own x and y
		/// as texture coordinates.
		/// </summary>
		public override Vertex3List HeightPoints {
			get {
				Vertex3List p = new Vertex3List(1);

				Vertex3 p0 = new Vertex3();
				p0.Position.CopyValuesFrom(this.Props.Point);
				p0.Normal.SetValues(0, 0, 1);
				p0.TextureCoordinate.SetValues(this.Props.Point.x, this.Props.Point.y);
				p.Add(p0);
				
				return p;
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
		public TerrainFormHeightPointProperties Props {
			get {
				return this.objectProps.GetTypedObject(typeof(TerrainFormHeightPointProperties)) as TerrainFormHeightPointProperties;
			}
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
		}
	}
	#endregion

	#region TerrainFormHeightPointProperties
	[Serializable]
	public class TerrainFormHeightPointProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider {
		/// <summary>
		/// Stores a copy of newPoint so later changes to the caller's vector do not move this one.
		/// Text styling starts from TextProperties created for this element type.
		/// </summary>
		public TerrainFormHeightPointProperties(Vector3 newPoint) : base(typeof(TerrainFormHeightPoint), 0) {
			point	= new Vector3(newPoint);
			this.textProps = new TextProperties(typeof(TerrainFormHeightPoint), 0);
		}

		private Vector3 point;

		private TextProperties textProps;

		public TerrainFormHeightPointProperties(TerrainFormHeightPointProperties source) : base(source) {
			if (source == null)
				throw new BaseArgumentNullException(A.PP.L(4575)/*source*/, A.PP.L(49022)/*SceneLinePropertiesProperties.Clone()*/);
			// Copies the point and text properties rather than sharing them with the source.
			this.point					= (Vector3)source.point.Clone();
			this.textProps				= new TextProperties(source.textProps);
		}

		#region Serialization
		/// <summary>
		/// Reads the same two keys that GetObjectData writes, so a key change must be made in both
		/// places.
		/// </summary>
		protected TerrainFormHeightPointProperties(SerializationInfo info, StreamingContext context) : base(info, context) {
			point			= (Vector3)info.GetValue(A.PP.L(48992)/*point*/, typeof(Vector3));
			this.textProps = (TextProperties)info.GetValue(A.PP.L(49003)/*textProps*/, typeof(TextProperties));
		}
		#endregion // Serialization

		#region Data transfer
		/// <summary>
		/// Throws on a null or wrongly typed destination and does nothing when copying onto itself.
		/// The base values are copied first, and the text properties are copied into the
		/// destination's existing instance.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination) {
			if (destination == null)
				throw new BaseArgumentNullException(A.PP.L(4369)/*destination*/);
			if (destination == this)
				return;

			TerrainFormHeightPointProperties destLine = destination as TerrainFormHeightPointProperties;
			if(destLine == null)
				throw new BaseArgumentException(A.PP.L(48875)/*TerrainFormHeightPointProperties expected.*/, A.PP.L(4369)/*destination*/);

			base.CopyValuesTo(destination);
			// The destination receives its own copy of the Vector3, so a later in-place
			// Translate on one does not move the other.
			destLine.point					= (Vector3)this.point.Clone();
			this.textProps.CopyValuesTo(destLine.textProps);
		}

		// Dialog
		public bool AddDialogPages(CyDialogPageArgs args) {
			// Fires the adding and added events with the same args and adds no pages itself. The
			// result is always true.
			AddDialogPagesEventArgs addEventArgs = new AddDialogPagesEventArgs(args);

			this.FireAddingDialogPages(addEventArgs);

			this.FireAddedDialogPages(addEventArgs);

			return true;
		}

		// Config defaults
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs) {
			// With no config category this returns false and leaves the fields unchanged. A
			// missing or null point option replaces the point with a new Vector3 before the text
			// defaults are read.
			bool result = true;
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat != null) {
				// Properties
				CyConfigOption opt = cat.Options[A.PP.L(48992)/*point*/];
				if(opt != null && opt.Value != null) {
					this.point = (Vector3)opt.Value;
				} else {
					this.point = new Vector3();
				}
				// from ObjectProperties
				this.textProps.ReadDefaults(eventArgs);
			} else {
				result = false;
			}
			return result;
		}
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs) {
			// Writes the point and the text defaults, then returns whether the configuration
			// persisted the changes. With no category it returns false.
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat == null)
				return false;

			// Properties
			CyConfigOption opt = cat.Options[A.PP.L(48992)/*point*/, true];
			if (opt != null)
				opt.Value = this.point;

			// from ObjectProperties
			this.textProps.WriteDefaults(eventArgs);

			return cat.Configuration.PersistChanges();
		}
		#endregion // Data transfer

		#region Clone
		public override object Clone() {
			return new TerrainFormHeightPointProperties(this);
		}
		#endregion // Clone

		#region Serialization
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
			info.AddValue(A.PP.L(48992)/*point*/, this.point);
			info.AddValue(A.PP.L(49003)/*textProps*/, this.textProps);
		}
		#endregion // Serialization

		#region Properties
		/// <summary>
		/// The setter stores the given vector itself, whereas the constructor stores a copy.
		/// </summary>
		public Vector3 Point {
			get { return this.point; }
			set { this.point = value; }
		}

		public TextProperties TextProps {
			get { return this.textProps; }
		}
		#endregion
    }
	#endregion
}
