using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Sketches;
using Brivelin.CyGUI.Controls;
using Brivelin.CyNcStruct;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Geometry;

using Brivelin.CyCatalog;
using Brivelin.CyCatalog.ChunkData;

namespace Brivelin.CyAEC.Elements.Openings
{
	/// <summary>	A opening element chunk page. </summary>

	public class OpeningElementChunkPage : ChunkDataPage
	{
		/// <summary>	The dialog. </summary>
		private readonly ChunkEditDialog editDialog;

		// Chunk

		/// <summary>	The contour. </summary>
		private BaseOpeningElementContour elementContour;

		/// <summary>	The polygon. </summary>
		private Poly2 polygon;

		// Mesh

		/// <summary>	The preview hull. </summary>
		private ISceneNode previewHull;

		/// <summary>	The preview. </summary>
		private ISceneNode previewNode;

		/// <summary>	The material list. </summary>
		private readonly MaterialList materialList = new MaterialList(1);

		// Controls

		/// <summary>	The frame contour. </summary>
		private GroupBox contourGroupBox;

		/// <summary>	The frame options. </summary>
		private GroupBox optionsGroupBox;

		/// <summary>	Preview the bounding box. </summary>
		private CheckBox previewBoxCheckBox;

		/// <summary>	Preview the contour. </summary>
		private CheckBox previewContourCheckBox;

		/// <summary>	The preview sketch. </summary>
		private SketchStatic previewSketch;

		/// <summary>	The label height. </summary>
		private Label heightLabel;

		/// <summary>	The element thickness editor. </summary>
		private NumericEditor elementThicknessEditor;

		/// <summary>	The auto calculate button. </summary>
		private Button autoCalculateButton;

		/// <summary>	The point delete button. </summary>
		private Button deletePointButton;

		/// <summary>	The point edit button. </summary>
		private Button editPointButton;

		/// <summary>	The point add button. </summary>
		private Button addPointButton;

		/// <summary>	The point list. </summary>
		private ListBox pointListBox;

		/// <summary>	The label header. </summary>
		private Label pointListHeaderLabel;

		/// <summary>	The label footer. </summary>
		private Label previewFooterLabel;

		/// <summary>	The label depth correction. </summary>
		private Label depthCorrectionLabel;

		/// <summary>	The group thickness. </summary>
		private GroupBox thicknessGroupBox;

		/// <summary>	The frame type. </summary>
		private GroupBox elementTypeGroupBox;

		/// <summary>	The element type combo box. </summary>
		private ComboBox elementTypeComboBox;

		/// <summary>	The round contour button. </summary>
		private Button roundContourButton;

		/// <summary>	The depth correction editor. </summary>
		private NumericEditor depthCorrectionEditor;

		/// <summary>	Default constructor. </summary>

		public OpeningElementChunkPage() : this(null) {}

		/// <summary>	Constructor. </summary>
		///
		/// <param name="parentDialog">	the parent dialog. </param>

		public OpeningElementChunkPage(ChunkEditDialog parentDialog)
			: base(BrivelinChunkIDs.CYG_CHUNK_ID_OPENING_ELEMENT, ResourceHelper.GetString("ElementChunkName"))
		{
			// Controls must exist before the combo box and editors are touched below, so the
			// designer setup has to run first.
			InitializeComponent();

			editDialog = parentDialog;

			elementTypeComboBox.Items.Clear();

			// The combo box index equals the enum's ordinal position, which the type handlers cast
			// back and forth; adding items in any other order would break that mapping.
			foreach (object obj in Enum.GetValues(typeof(BaseOpeningObject.OpeningObjectType)))
			{
				elementTypeComboBox.Items.Add(ResourceHelper.GetString(string.Format("OpeningObjectType_{0}", obj)));
			}

			// One shared semi-transparent material is used for every contour preview built by
			// UpdatePreview.
			IMaterial material = SceneManager.CreateBaseMaterial();

			material.BaseColor.CopyValuesFrom(Color.Salmon);
			material.Transparency = 0.4;

			int index = materialList.Add(material);
		}

		/// <summary>	Event handler. Called by npPrevCon for checked changed events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnPreviewContourCheckedChanged(object sender, EventArgs e)
		{
			var checkBox = sender as CheckBox;

			if (checkBox != null)
				this.UpdatePreview(checkBox.Checked);
		}

		/// <summary>	Event handler. Called by nqPrevBox for checked changed events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnPreviewBoxCheckedChanged(object sender, EventArgs e)
		{
			var checkBox = sender as CheckBox;

			if (checkBox != null)
				this.UpdatePreviewHull(checkBox.Checked);
		}

		/// <summary>	Event handler. Called by nxPolyLB for selected index changed events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnPointListSelectedIndexChanged(object sender, EventArgs e)
		{
			UpdateButtonStates();
		}

		/// <summary>	Event handler. Called by nxPolyLB for double click events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnPointListDoubleClick(object sender, EventArgs e)
		{
			OnEditPointClick(sender, e);
		}

		/// <summary>	Event handler. Called by the point add button for click events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnAddPointClick(object sender, EventArgs e)
		{
			if (polygon == null) 
				return;
			var point = new Vector2();
			var dialog = new EditPointDialog(point) {Title = ResourceHelper.GetString("InsertPointTitle")};

			if (dialog.ShowDialog(this) == DialogResult.OK)
			{
				// A new point goes in before the selected point; with no selection it is appended
				// at the end of the outline.
				int index = pointListBox.SelectedIndex;
				if (index >= 0 && index < polygon.PointCount)
					polygon.Points.Insert(index, point);
				else
					polygon.Points.Add(point);
				FillPointList();
				PolygonToContour();
				// The preview is rebuilt only if one is already shown, so editing a point never
				// turns the preview on by itself.
				UpdatePreview(previewNode != null);
				UpdateButtonStates();
			}
		}

		/// <summary>	Event handler. Called by nuPntEdit for click events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnEditPointClick(object sender, EventArgs e)
		{
			if (polygon == null) 
				return;
			int index = pointListBox.SelectedIndex;
			if (index >= 0 && index < polygon.PointCount)
			{
				// The dialog edits the polygon's own point object, so on OK the polygon already
				// holds the new values and only the list, contour and preview need refreshing.
				var dialog = new EditPointDialog(polygon[index]) { Title = ResourceHelper.GetString("EditPointsTitle") };
				if (dialog.ShowDialog(this) == DialogResult.OK)
				{
					FillPointList();
					PolygonToContour();
					UpdatePreview(previewNode != null);
					UpdateButtonStates();
				}
			}
		}

		/// <summary>	Event handler. Called by nuPntDel for click events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnDeletePointClick(object sender, EventArgs e)
		{
			if (polygon == null) 
				return;
			int index = pointListBox.SelectedIndex;
			if (index >= 0 && index < polygon.PointCount)
			{
				polygon.Points.RemoveAt(index);
				FillPointList();
				PolygonToContour();
				UpdatePreview(previewNode != null);
				UpdateButtonStates();
			}
		}

		/// <summary>	Event handler. Called by the auto calculate button for click events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnAutoCalculateClick(object sender, EventArgs e)
		{
			// Auto calculation needs the 3D model of the object being edited; without a dialog or
			// object node there is nothing to measure.
			if (editDialog == null || editDialog.ObjectNode == null) 
				return;

			// Add all vertex points to a Vector2List
			var pointList = new Vector2List();

			// Vertices are projected onto the X/Z plane, so the outline is the object's silhouette
			// seen along the Y axis.
			CollectVertices(editDialog.ObjectNode, pointList);

			if (pointList.Count < 1) 
				return;

			// The convex hull encloses every projected vertex, so concave outlines come out filled
			// in.
			Poly2 outerPoly = Poly2.ConvexHull(pointList);

			// Remove  points that lie on a line from the npolygon 
			outerPoly.RemoveUnnecessaryPoints();

			// The current outline is kept unless the hull is a closed polygon with at least three
			// points, for example when every vertex lies on one line.
			if (outerPoly.PointCount > 2 && outerPoly.Closed)
			{
				polygon = outerPoly;
				FillPointList();
				PolygonToContour();
				UpdatePreview(previewNode != null);
				UpdateButtonStates();
			}
		}

		/// <summary>	Event handler. Called by nwRoundPoly for click events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnRoundContourClick(object sender, EventArgs e)
		{
			if (polygon == null) 
				return;
			// Round vertices of polygon points
			foreach (var pnt in polygon.Points)
			{
				// Rounding to four decimals snaps hull coordinates to a clean grid, e.g. 0.899999
				// becomes 0.9.
				pnt.x = Util.Round(pnt.x, 4);
				pnt.y = Util.Round(pnt.y, 4);
			}

			FillPointList();
			PolygonToContour();
			UpdatePreview(previewNode != null);
			UpdateButtonStates();
		}

		/// <summary>	Event handler of element thickness change </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnElementThicknessValueChanged(object sender, EventArgs e)
		{
			// Value changes that fire before a chunk is read have no contour to write to and are
			// ignored.
			if (elementContour != null)
				elementContour.ElementThickness = elementThicknessEditor.Value;
		}

		/// <summary>   Event handler of depth correction value change. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnDepthCorrectionValueChanged(object sender, EventArgs e)
		{
			if (elementContour != null)
				elementContour.DepthCorrection = depthCorrectionEditor.Value;
		}

		/// <summary>	Event handler. Called by ndElementType for selected index changed events. </summary>
		///
		/// <param name="sender">	Source of the event. </param>
		/// <param name="e">	 	Event information. </param>

		private void OnElementTypeSelectedIndexChanged(object sender, EventArgs e)
		{
			// The selected index is cast straight to the enum, which relies on the item order set
			// in the constructor.
			if (elementContour != null)
				elementContour.ElementType = (BaseOpeningObject.OpeningObjectType) elementTypeComboBox.SelectedIndex;
		}

		/// <summary>	Initialises this object. </summary>

		public override void Initialize()
		{
			FillPointList();

			if (elementContour != null)
			{
				elementThicknessEditor.Value = elementContour.ElementThickness;
				depthCorrectionEditor.Value = elementContour.DepthCorrection;
				// Setting these controls raises their change handlers, which write the same values
				// back into the contour.
				elementTypeComboBox.SelectedIndex = (int)elementContour.ElementType;
			}

			UpdateButtonStates();
		}

		/// <summary>	Reads a chunk. </summary>
		///
		/// <param name="fileChunk">	the file chunk. </param>

		public override void ReadChunk(FileChunk fileChunk)
		{
			elementContour = BaseOpening.ReadOpeningElementChunk(fileChunk);

			if (elementContour == null) 
				return;

			// The page edits its own polygon; the contour is rebuilt from it on every change and
			// before writing.
			polygon = elementContour.GetPolygon();
		}

		/// <summary>	Writes a chunk. </summary>
		///
		/// <returns>	The chunk. </returns>

		public override FileChunk WriteChunk()
		{
			// The contour is rebuilt first so the written chunk reflects the latest point edits,
			// even when no edit has triggered a rebuild.
			PolygonToContour();
			return BaseOpening.WriteOpeningElementChunk(elementContour);
		}

		/// <summary>	Fills the point list with the polygon data. </summary>

		private void FillPointList()
		{ 
			// Fill the list box with the polygon data.
			pointListBox.Items.Clear();

			if (polygon == null) 
				return;

			foreach (Vector2 pnt in polygon.Points)
			{
				int ix = pointListBox.Items.Add(string.Format("[{0}/{1}]", 
					pnt.x.ToString("0.###"), 
					pnt.y.ToString("0.###")));
			}
		}

		/// <summary>	Converts the polygon to the contour data. </summary>

		private void PolygonToContour()
		{
			// A contour is created on demand so a page that never read a chunk can still write
			// one.
			if (elementContour == null)
				elementContour = new BaseOpeningElementContour();

			// The contour is always rebuilt from scratch; with an empty polygon it stays cleared.
			elementContour.Clear();

			if (polygon != null && polygon.PointCount > 0)
			{
				// The first polygon point becomes the contour origin.
				elementContour.Origin.CopyValuesFrom(polygon[0]);
				bool ok = elementContour.AddPoly(polygon);
			}
		}

		/// <summary>	Determines the button states based on the current selection. </summary>

		private void UpdateButtonStates()
		{
			if (pointListBox.SelectedIndex >= 0)
			{
				editPointButton.Enabled = true;
				deletePointButton.Enabled = true;
			}
			else
			{
				editPointButton.Enabled = false;
				deletePointButton.Enabled = false;
			}
		}

		/// <summary>	Called when the preview is changed. </summary>
		///
		/// <param name="flag">	true to show the preview. </param>

		private void UpdatePreview(bool flag)
		{
			// remove previous preview
			if (previewNode != null)
			{
				// Any old preview node is removed from the scene first so repeated updates never
				// stack nodes.
				editDialog.PreviewControl.Scene.RemoveObject(previewNode);
				previewNode = null;
			}
			if (flag && elementContour != null)
			{
				// recalculate display list and build preview
				var opening = new BaseHole(null, null, elementContour, null,
					Vector3.negativeUnitY, null, HoleType.Wall, true);
				opening.ConstructSolidGeometry();
				previewNode = opening.OpeningSolid.VisualizationObject(materialList);
				editDialog.PreviewControl.Scene.AddObject(previewNode);
			}
			editDialog.PreviewControl.Refresh();
		}

		/// <summary>	Shows or hides the preview plane. </summary>
		///
		/// <param name="flag">	true to show the plane. </param>

		private void UpdatePreviewHull(bool flag)
		{
			if (previewHull != null)
			{
				editDialog.PreviewControl.Scene.RemoveObject(previewHull);
				previewHull = null;
			}

			if (flag)
			{
				// The hull is a 4 x 4 square in the Y = 0 plane, centred on the origin and drawn
				// as two faces with opposite normals so it shows from both sides.
				IGeometryNode geoNode = SceneManager.CreateGeometryNode();
				geoNode.Material.BaseColor.CopyValuesFrom(Color.Green);
				geoNode.Material.Transparency = 0.8;
				geoNode.AddVertex(-2.0, 0.0, -2.0, 0.0, -1.0, 0.0, 0.0, 0.0);
				geoNode.AddVertex(-2.0, 0.0, 2.0, 0.0, -1.0, 0.0, 0.0, 1.0);
				geoNode.AddVertex(2.0, 0.0, 2.0, 0.0, -1.0, 0.0, 1.0, 1.0);
				geoNode.AddVertex(2.0, 0.0, -2.0, 0.0, -1.0, 0.0, 1.0, 0.0);
				geoNode.AddFace();
				geoNode.AddVertex(-2.0, 0.0, -2.0, 0.0, 1.0, 0.0, 0.0, 0.0);
				geoNode.AddVertex(2.0, 0.0, -2.0, 0.0, 1.0, 0.0, 1.0, 0.0);
				geoNode.AddVertex(2.0, 0.0, 2.0, 0.0, 1.0, 0.0, 1.0, 1.0);
				geoNode.AddVertex(-2.0, 0.0, 2.0, 0.0, 1.0, 0.0, 0.0, 1.0);
				geoNode.AddFace();
				previewHull = geoNode;
				editDialog.PreviewControl.Scene.AddObject(previewHull);
			}

			editDialog.PreviewControl.Refresh();
		}

		/// <summary>	Process the scene node in 3D space and store the vertices in xzList. </summary>
		///
		/// <param name="node">  	The node. </param>
		/// <param name="xzList">	The xz list. </param>

		private static void CollectVertices(ISceneNode node, Vector2List xzList)
		{
			if (xzList == null) 
				return;

			// Nodes without a display list add no points, but their children are still visited.
			IDisplayList displayList = node.DisplayList;
			if (displayList != null)
			{
				// Vertices are taken to world space so child transforms are included in the
				// collected outline.
				Matrix4 matrix = node.WorldTransform.Matrix;
				var pnt3D = new Vector3();
				VertexArray vertexArray = displayList.Vertices;
				for (int i = 0; i < displayList.VertexCount; i++)
				{
					Vertex vertex = vertexArray.GetItem(i);
					pnt3D.SetValues(vertex.x, vertex.y, vertex.z);
					pnt3D.Transform(matrix);
					int ix = xzList.Add(new Vector2(pnt3D.x, pnt3D.z));
				}
			}

			for (int i = 0; i < node.ChildCount; i++)
				CollectVertices(node.GetChild(i), xzList);
		}

		#region Code from Windows Forms Designer

		/// <summary>	Initialize component. </summary>

		private void InitializeComponent()
		{
			var resources = new System.ComponentModel.ComponentResourceManager(typeof(OpeningElementChunkPage));
			contourGroupBox = new System.Windows.Forms.GroupBox();
			roundContourButton = new System.Windows.Forms.Button();
			autoCalculateButton = new System.Windows.Forms.Button();
			deletePointButton = new System.Windows.Forms.Button();
			editPointButton = new System.Windows.Forms.Button();
			addPointButton = new System.Windows.Forms.Button();
			pointListBox = new System.Windows.Forms.ListBox();
			pointListHeaderLabel = new System.Windows.Forms.Label();
			thicknessGroupBox = new System.Windows.Forms.GroupBox();
			depthCorrectionEditor = new NumericEditor();
			elementThicknessEditor = new NumericEditor();
			depthCorrectionLabel = new System.Windows.Forms.Label();
			previewFooterLabel = new System.Windows.Forms.Label();
			heightLabel = new System.Windows.Forms.Label();
			previewSketch = new SketchStatic();
			optionsGroupBox = new System.Windows.Forms.GroupBox();
			previewBoxCheckBox = new System.Windows.Forms.CheckBox();
			previewContourCheckBox = new System.Windows.Forms.CheckBox();
			elementTypeGroupBox = new System.Windows.Forms.GroupBox();
			elementTypeComboBox = new System.Windows.Forms.ComboBox();
			contourGroupBox.SuspendLayout();
			thicknessGroupBox.SuspendLayout();
			depthCorrectionEditor.BeginInit();
			elementThicknessEditor.BeginInit();
			((System.ComponentModel.ISupportInitialize)previewSketch).BeginInit();
			optionsGroupBox.SuspendLayout();
			elementTypeGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// Frame:		nFrame
			// 
			contourGroupBox.Controls.Add(this.roundContourButton);
			contourGroupBox.Controls.Add(this.autoCalculateButton);
			contourGroupBox.Controls.Add(this.deletePointButton);
			contourGroupBox.Controls.Add(this.editPointButton);
			contourGroupBox.Controls.Add(this.addPointButton);
			contourGroupBox.Controls.Add(this.pointListBox);
			contourGroupBox.Controls.Add(this.pointListHeaderLabel);
			resources.ApplyResources(contourGroupBox, "nFrame");
			contourGroupBox.Name = "nFrame";
			contourGroupBox.TabStop = false;
			// 
			// RoundButton:	nwRoundPoly
			// 
			resources.ApplyResources(this.roundContourButton, "nwRoundPoly");
			this.roundContourButton.Name = "nwRoundPoly";
			this.roundContourButton.Click += new System.EventHandler(this.OnRoundContourClick);
			// 
			// AutoCalculateButton
			// 
			resources.ApplyResources(this.autoCalculateButton, "nuPntAdd");
			this.autoCalculateButton.Name = "nuPntAdd";
			this.autoCalculateButton.Click += new System.EventHandler(this.OnAutoCalculateClick);
			// 
			// DeleteButton:	nuPntDel
			// 
			resources.ApplyResources(this.deletePointButton, "nuPntDel");
			this.deletePointButton.Name = "nuPntDel";
			this.deletePointButton.Click += new System.EventHandler(this.OnDeletePointClick);
			// 
			// EditButton:	nuPntEdit
			// 
			resources.ApplyResources(this.editPointButton, "nuPntEdit");
			this.editPointButton.Name = "nuPntEdit";
			this.editPointButton.Click += new System.EventHandler(this.OnEditPointClick);
			// 
			// AddButton
			// 
			resources.ApplyResources(this.addPointButton, "nwAutoCalc");
			this.addPointButton.Name = "nwAutoCalc";
			this.addPointButton.Click += new System.EventHandler(this.OnAddPointClick);
			// 
			// VertexListBox:	nxPolyLB
			// 
			resources.ApplyResources(this.pointListBox, "nxPolyLB");
			this.pointListBox.Name = "nxPolyLB";
			this.pointListBox.DoubleClick += new System.EventHandler(this.OnPointListDoubleClick);
			this.pointListBox.SelectedIndexChanged += new System.EventHandler(this.OnPointListSelectedIndexChanged);
			// 
			// VertexListHeaderLabel:	nyPolyLB
			// 
			resources.ApplyResources(this.pointListHeaderLabel, "nyPolyLB");
			this.pointListHeaderLabel.Name = "nyPolyLB";
			// 
			// Frame:		nFrame2
			// 
			resources.ApplyResources(this.thicknessGroupBox, "nFrame2");
			this.thicknessGroupBox.Controls.Add(this.depthCorrectionEditor);
			this.thicknessGroupBox.Controls.Add(this.elementThicknessEditor);
			this.thicknessGroupBox.Controls.Add(this.depthCorrectionLabel);
			this.thicknessGroupBox.Controls.Add(this.previewFooterLabel);
			this.thicknessGroupBox.Controls.Add(this.heightLabel);
			this.thicknessGroupBox.Controls.Add(this.previewSketch);
			this.thicknessGroupBox.Name = "nFrame2";
			this.thicknessGroupBox.TabStop = false;
			// 
			// Element depth correction
			// 
			this.depthCorrectionEditor.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.depthCorrectionEditor, "nelementDepthCorrection");
			this.depthCorrectionEditor.MaxValue = 10d;
			this.depthCorrectionEditor.MinValue = -10d;
			this.depthCorrectionEditor.Name = "nelementDepthCorrection";
			this.depthCorrectionEditor.Value = 1d;
			this.depthCorrectionEditor.ValueType = NumericValueType.Length;
			this.depthCorrectionEditor.ValueChanged += new System.EventHandler(this.OnDepthCorrectionValueChanged);
			// 
			// Element thickness
			// 
			this.elementThicknessEditor.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.elementThicknessEditor, "nElementThickness");
			this.elementThicknessEditor.MaxValue = 10d;
			this.elementThicknessEditor.Name = "nElementThickness";
			this.elementThicknessEditor.Value = 1d;
			this.elementThicknessEditor.ValueType = NumericValueType.Length;
			this.elementThicknessEditor.ValueChanged += new System.EventHandler(this.OnElementThicknessValueChanged);
			//
			// DepthCorrectionLabel:	nlElementDepthCorrection
			// 
			resources.ApplyResources(this.depthCorrectionLabel, "nlElementDepthCorrection");
			this.depthCorrectionLabel.Name = "nlElementDepthCorrection";
			// 
			// FooterLabel:	nzPreview
			// 
			resources.ApplyResources(this.previewFooterLabel, "nzPreview");
			this.previewFooterLabel.Name = "nzPreview";
			// 
			// HeightLabel:	nrHeight
			// 
			resources.ApplyResources(this.heightLabel, "nrHeight");
			this.heightLabel.Name = "nrHeight";
			// 
			// PreviewPictureBox:	nqPreview
			// 
			this.previewSketch.BackColor = System.Drawing.Color.White;
			this.previewSketch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.previewSketch, "nqPreview");
			this.previewSketch.Name = "nqPreview";
			this.previewSketch.TabStop = false;
			// 
			// OptionsFrame:	nOptions
			// 
			resources.ApplyResources(this.optionsGroupBox, "nOptions");
			this.optionsGroupBox.Controls.Add(this.previewBoxCheckBox);
			this.optionsGroupBox.Controls.Add(this.previewContourCheckBox);
			this.optionsGroupBox.Name = "nOptions";
			this.optionsGroupBox.TabStop = false;
			// 
			// BoundingBoxCheckBox:	nqPrevBox
			// 
			resources.ApplyResources(this.previewBoxCheckBox, "nqPrevBox");
			this.previewBoxCheckBox.Name = "nqPrevBox";
			this.previewBoxCheckBox.CheckedChanged += new System.EventHandler(this.OnPreviewBoxCheckedChanged);
			// 
			// ContourCheckBox:	npPrevCon
			// 
			resources.ApplyResources(this.previewContourCheckBox, "npPrevCon");
			this.previewContourCheckBox.Name = "npPrevCon";
			this.previewContourCheckBox.CheckedChanged += new System.EventHandler(this.OnPreviewContourCheckedChanged);
			// 
			// ObjectTypeFrame
			resources.ApplyResources(this.elementTypeGroupBox, "nObjectType");
			this.elementTypeGroupBox.Controls.Add(this.elementTypeComboBox);
			this.elementTypeGroupBox.Name = "nObjectType";
			this.elementTypeGroupBox.TabStop = false;
			// 
			// ComboBox:	ndElementType
			// 
			this.elementTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.elementTypeComboBox, "ndElementType");
			this.elementTypeComboBox.Name = "ndElementType";
			this.elementTypeComboBox.SelectedIndexChanged += new System.EventHandler(this.OnElementTypeSelectedIndexChanged);
			// 
			// OpeningElementChunkPage
			// 
			this.Controls.Add(this.elementTypeGroupBox);
			this.Controls.Add(this.optionsGroupBox);
			this.Controls.Add(this.thicknessGroupBox);
			this.Controls.Add(this.contourGroupBox);
			this.Name = "OpeningElementChunkPage";
			resources.ApplyResources(this, "$this");
			contourGroupBox.ResumeLayout(false);
			contourGroupBox.PerformLayout();
			thicknessGroupBox.ResumeLayout(false);
			thicknessGroupBox.PerformLayout();
			depthCorrectionEditor.EndInit();
			elementThicknessEditor.EndInit();
			((System.ComponentModel.ISupportInitialize)previewSketch).EndInit();
			optionsGroupBox.ResumeLayout(false);
			elementTypeGroupBox.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
