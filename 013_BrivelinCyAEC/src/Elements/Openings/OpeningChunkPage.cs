/*
 * Lets the user edit a single polygon outline for an opening and stores it as an opening chunk.
 * ReadChunk loads the first contour into openingPoly, and the list box shows that polygon's
 * points. The Add, Edit, Remove and hull handlers change openingPoly and then run the same steps:
 * refresh the list, copy the polygon into outlines, rebuild the preview if one is shown, and
 * update the buttons. WriteChunk copies the polygon into outlines again before saving. Preview
 * objects are added to the owner dialog's preview scene, and the old node is removed before a new
 * one is added.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Data;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Geometry;
using Brivelin.CyCatalog;
using Brivelin.CyCatalog.ChunkData;
using Brivelin.CyGUI;
using Brivelin.CyAEC.Collections;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;

namespace Brivelin.CyAEC.Elements.Openings
{
  /// <summary>
  /// Chunk editor page for the opening chunk
  /// </summary>
  public class OpeningChunkPage : ChunkDataPage
  {
    /// <summary>
    /// Null when the designer constructor is used. OnFromBoundingBox checks for null, but both
    /// preview methods use it directly.
    /// </summary>
    private ChunkEditDialog ownerDialog;
    /// <summary>
    /// The contour list that is read from and written to the chunk. UpdateOutlinesData only
    /// rewrites contour 0, so any other contours pass through unchanged.
    /// </summary>
    private BaseOpeningContourList outlines;
    /// <summary>
    /// Stays null until a chunk with at least one contour is read or a hull is accepted. Add, Edit
    /// and Remove do nothing while it is null.
    /// </summary>
    private Poly2 openingPoly;
    /// <summary>
    /// The preview solid currently in the scene, or null. The edit handlers treat a non-null value
    /// as "preview is switched on" when they rebuild the preview.
    /// </summary>
    private ISceneNode openingSceneNild2;
    private ISceneNode guideSceneNode;
    /// <summary>
    /// Holds one material, which UpdatePreviewObject uses to visualize the opening solid.
    /// </summary>
    private MaterialList materials = new MaterialList(1);
    private System.Windows.Forms.ListBox lbPoints;
    private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbAdjustOnWalls;
    private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbShowGuide;
    private Infragistics.Win.Misc.UltraButton btAdd;
    private Infragistics.Win.Misc.UltraButton btRemove;
    private Infragistics.Win.Misc.UltraButton btEdit;
    private Infragistics.Win.Misc.UltraButton btFromAdjacentObjectBBox;
    private System.Windows.Forms.Label label1;

    /// <summary>
    /// Designer constructor, DO NOT USE!
    /// </summary>
    public OpeningChunkPage() : this(null)
    {
    }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="parentDialog">owner dialog</param>
    public OpeningChunkPage(ChunkEditDialog parentDialog) :
      base(BrivelinChunkIDs.CYG_CHUNK_ID_OPENING, ResourceHelper.GetString("OPENING_HEADER_CP"))
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
      ownerDialog = parentDialog;

      // Creates the only preview material: salmon with transparency 0.4.
      IMaterial material = SceneManager.CreateBaseMaterial();
      material.BaseColor.CopyValuesFrom(Color.Salmon);
      material.Transparency = 0.4;
      int materialIndex = materials.Add(material);
    }

    #region event handlers

    // event handler for check events
    private void OnCheck(object sender, System.EventArgs e)
    {
      // The adjust-on-walls box turns the opening solid preview on or off. The cast skips any
      // sender that is not a check editor.
      UltraCheckEditor cb = sender as UltraCheckEditor;
      if (cb != null)
      {
        UpdatePreviewObject(cb.Checked);
      }
    }

    // event handler for check events
    private void OnOutlineCheck(object sender, System.EventArgs e)
    {
      UltraCheckEditor cb = sender as UltraCheckEditor;
      if (cb != null)
      {
        UpdateOutlinePreviewObject(cb.Checked);
      }
    }

    // event handler for selection changes
    private void OnSelect(object sender, EventArgs e)
    {
      UpdateButtons();
    }

    // event handler for double clicks in the point list
    private void OnDoubleClick(object sender, EventArgs e)
    {
      OnEdit(sender, e);
    }

    // show dialog to add information
    private void OnAdd(object sender, EventArgs e)
    {
      if (openingPoly == null)
        return;

      // The new point starts at the default value, and the same object p is handed to the dialog
      // and then inserted.
      Vector2 p = new Vector2();
      EditPointDialog dlg = new EditPointDialog(p);
      dlg.Title = ResourceHelper.GetString("EDIT_OPENING_GENERATOR_PAGE_TITLE");
      if (dlg.ShowDialog(this) == DialogResult.OK)
      {
        // With a selection, the point goes in before the selected one. For example, selecting
        // index 1 in a four-point polygon puts the new point at index 1 and shifts the rest up.
        // With no selection (-1), it is appended.
        int itemIndex = lbPoints.SelectedIndex;
        if (itemIndex >= 0 && itemIndex < openingPoly.PointCount)
        {
          openingPoly.Points.Insert(itemIndex, p);
        }
        else
        {
          openingPoly.Points.Add(p);
        }

        UpdatePointList();
        UpdateOutlinesData();
        UpdatePreviewObject(openingSceneNild2 != null);
        UpdateButtons();
      }
    }

    // show dialog to edit information
    private void OnEdit(object sender, EventArgs e)
    {
      if (openingPoly == null)
        return;

      int itemIndex = lbPoints.SelectedIndex;
      if (itemIndex >= 0 && itemIndex < openingPoly.PointCount)
      {
        // The dialog receives the polygon's own point. Nothing is written back here; the page only
        // refreshes after OK.
        EditPointDialog dlg = new EditPointDialog(openingPoly[itemIndex]);
        dlg.Title = ResourceHelper.GetString("EDIT_OPENING_GENERATOR_PAGE_TITLE"); ;
        if (dlg.ShowDialog(this) == DialogResult.OK)
        {
          UpdatePointList();
          UpdateOutlinesData();
          UpdatePreviewObject(openingSceneNild2 != null);
          UpdateButtons();
        }
      }
    }

    // remove the selected point
    private void OnRemove(object sender, EventArgs e)
    {
      if (openingPoly == null)
        return;

      int itemIndex = lbPoints.SelectedIndex;
      if (itemIndex >= 0 && itemIndex < openingPoly.PointCount)
      {
        // This can leave fewer than three points. If no points remain, UpdateOutlinesData skips
        // its work, so outlines keeps the contour from before.
        openingPoly.Points.RemoveAt(itemIndex);
        UpdatePointList();
        UpdateOutlinesData();
        UpdatePreviewObject(openingSceneNild2 != null);
        UpdateButtons();
      }
    }

    /// <summary>
    /// Replaces the polygon with the convex hull of every vertex under the owner's object node,
    /// projected onto the XZ plane.
    /// </summary>
    private void OnFromBoundingBox(object sender, EventArgs e)
    {
      if (ownerDialog == null || ownerDialog.ObjectNode == null)
        return;

      Vector2List points = new Vector2List();
      FillPoints(ownerDialog.ObjectNode, points);
      if (points.Count < 1)
        return;

      Poly2 p = Poly2.ConvexHull(points);
      p.RemoveUnnecessaryPoints();

      // The hull is used only if it is closed and has more than two points. Otherwise the current
      // polygon and list stay as they are.
      if (p.PointCount > 2 && p.Closed == true)
      {
        openingPoly = p;
        UpdatePointList();
        UpdateOutlinesData();
        UpdatePreviewObject(openingSceneNild2 != null);
        UpdateButtons();
      }
    }

    #endregion event handlers

    #region overrides

    /// <summary>
    /// Initialize the pages controls with values
    /// </summary>
    public override void Initialize()
    {
      UpdatePointList();
      UpdateButtons();
    }

    /// <summary>
    /// Read a chunk
    /// </summary>
    /// <param name="fileChunk">Chunk data</param>
    public override void ReadChunk(FileChunk fileChunk)
    {
      // A null result still clears outlines. openingPoly then keeps whatever it held before.
      outlines = BaseOpening.ReadOpeningChunk(fileChunk);
      if (outlines == null)
        return;
      
      if (outlines.Count > 0)
      {
        // Only the first contour becomes editable.
        openingPoly = outlines[0].GetPolygon();
      }
    }

    /// <summary>
    /// Write a chunk
    /// </summary>
    /// <returns>Writen chunk</returns>
    public override FileChunk WriteChunk()
    {
      // Syncs first, so edits made since the last handler are included in the written chunk.
      UpdateOutlinesData();
      return BaseOpening.WriteOpeningChunk(outlines);
    }

    #endregion overrides

    #region private utility methods

    // update point list box
    private void UpdatePointList()
    {
      // The list is rebuilt from scratch so list indices match polygon indices, which the handlers
      // rely on through SelectedIndex.
      lbPoints.Items.Clear();
      if (openingPoly == null)
        return;

      foreach (Vector2 v in openingPoly.Points)
      {
        // Each coordinate is shown with three decimals. For example, the point (1.5, -2) puts
        // "1.500" and "-2.000" into the resource format.
        int i = lbPoints.Items.Add(string.Format(ResourceHelper.GetString("EDIT_OPENING_GENERATOR_POINT_FORMAT"), v.x.ToString("F3"), v.y.ToString("F3")));
      }
    }

    // update outlines because something has changed
    private void UpdateOutlinesData()
    {
      // An empty or null polygon leaves outlines untouched. Otherwise the list and its first
      // contour are created if they are missing.
      if (openingPoly != null && openingPoly.PointCount > 0)
      {
        if (outlines == null)
          outlines = new BaseOpeningContourList(1);
        if (outlines.Count == 0)
        {
          int result = outlines.Add(new BaseOpeningContour());
        }

        // we define only one contour
        outlines[0].Clear();
        // The contour is cleared, its origin is set to the polygon's first point, and then the
        // whole polygon is added.
        outlines[0].Origin.CopyValuesFrom(openingPoly[0]);
        bool result2 = outlines[0].AddPoly(openingPoly);
      }
    }

    // update buttons
    private void UpdateButtons()
    {
      // Edit and Remove need a selected point.
      if (lbPoints.SelectedIndex >= 0)
      {
        btEdit.Enabled = true;
        btRemove.Enabled = true;
      }
      else
      {
        btEdit.Enabled = false;
        btRemove.Enabled = false;
      }
    }

    // preview object with object and materials
    private void UpdatePreviewObject(bool visible)
    {
      // The previous node is removed first so that repeated calls never leave more than one
      // preview solid in the scene.
      if (openingSceneNild2 != null)
      {
        ownerDialog.PreviewControl.Scene.RemoveObject(openingSceneNild2);
        openingSceneNild2 = null;
      }

      if (visible && outlines != null && outlines.Count > 0)
      {
        // Builds a wall-type hole from the outlines along negative Y and turns its solid into a
        // scene node using the salmon material.
        BaseHole bh = new BaseHole(null, null, outlines, null, Vector3.negativeUnitY, null, HoleType.Wall, true);
        bh.ConstructSolidGeometry();
        openingSceneNild2 = bh.OpeningSolid.VisualizationObject(materials);
        ownerDialog.PreviewControl.Scene.AddObject((ISceneNode)openingSceneNild2);
      }

      ownerDialog.PreviewControl.Refresh();
    }

    // preview guiding object
    private void UpdateOutlinePreviewObject(bool visible)
    {
      if (guideSceneNode != null)
      {
        ownerDialog.PreviewControl.Scene.RemoveObject(guideSceneNode);
        guideSceneNode = null;
      }

      if (visible)
      {
        // Builds a green plane with transparency 0.8, spanning -2 to 2 in x and z at y = 0. The
        // last two vertex arguments are texture coordinates from 0 to 1.
        IGeometryNode cubeGeometry2 = SceneManager.CreateGeometryNode();
        cubeGeometry2.Material.BaseColor.CopyValuesFrom(Color.Green);
        cubeGeometry2.Material.Transparency = 0.8;

        cubeGeometry2.AddVertex(-2, 0, -2, 0, -1, 0, 0, 0);
        cubeGeometry2.AddVertex(-2, 0, 2, 0, -1, 0, 0, 1);
        cubeGeometry2.AddVertex(2, 0, 2, 0, -1, 0, 1, 1);
        cubeGeometry2.AddVertex(2, 0, -2, 0, -1, 0, 1, 0);
        cubeGeometry2.AddFace();

        // The second face reuses the corners in reverse order with a +Y normal, so the plane is
        // seen from both sides.
        cubeGeometry2.AddVertex(-2, 0, -2, 0, 1, 0, 0, 0);
        cubeGeometry2.AddVertex(2, 0, -2, 0, 1, 0, 1, 0);
        cubeGeometry2.AddVertex(2, 0, 2, 0, 1, 0, 1, 1);
        cubeGeometry2.AddVertex(-2, 0, 2, 0, 1, 0, 0, 1);
        cubeGeometry2.AddFace();

        guideSceneNode = cubeGeometry2;
        ownerDialog.PreviewControl.Scene.AddObject(guideSceneNode);
      }

      ownerDialog.PreviewControl.Refresh();
    }

    // recursive function for preparation of outline points from bounding boxes
    private void FillPoints(ISceneNode node, Vector2List points)
    {
      // Walks the node tree depth-first and collects the vertices of every display list, not just
      // bounding-box corners.
      if (points == null)
        return;

      IDisplayList displayList = node.DisplayList;
      if (displayList != null)
      {
        Matrix4 m = node.WorldTransform.Matrix;
        Vector3 v = new Vector3();
        VertexArray vertices = displayList.Vertices;
        for (int i = 0; i < displayList.VertexCount; i++)
        {
          Vertex vertex = vertices.GetItem(i);
          v.SetValues(vertex.x, vertex.y, vertex.z);
          // The vertex is moved into world space with the node's matrix, and y is then dropped.
          // For example, world (1, 5, 3) becomes (1, 3).
          v.Transform(m);
          points.Add(new Vector2(v.x, v.z));
        }
      }

      for (int i = 0; i < node.ChildCount; i++)
      {
        FillPoints(node.GetChild(i), points);
      }
    }

    #endregion private utility methods

    #region Windows Form Designer generated code
    /// <summary>
    /// Sets up the controls from resources and wires their events: the list's double click goes to
    /// OnEdit, selection changes go to OnSelect, the two check boxes go to the preview toggles, and
    /// the four buttons go to their handlers.
    /// </summary>
    private void InitializeComponent()
    {
                System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(OpeningChunkPage));
                this.label1 = new System.Windows.Forms.Label();
                this.lbPoints = new System.Windows.Forms.ListBox();
                this.cbAdjustOnWalls = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
                this.cbShowGuide = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
                this.btAdd = new Infragistics.Win.Misc.UltraButton();
                this.btEdit = new Infragistics.Win.Misc.UltraButton();
                this.btRemove = new Infragistics.Win.Misc.UltraButton();
                this.btFromAdjacentObjectBBox = new Infragistics.Win.Misc.UltraButton();
                this.SuspendLayout();
                // 
                // label1
                // 
                this.label1.AccessibleDescription = resources.GetString("label1.AccessibleDescription");
                this.label1.AccessibleName = resources.GetString("label1.AccessibleName");
                this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("label1.Anchor")));
                this.label1.AutoSize = ((bool)(resources.GetObject("label1.AutoSize")));
                this.label1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("label1.Dock")));
                this.label1.Enabled = ((bool)(resources.GetObject("label1.Enabled")));
                this.label1.Font = ((System.Drawing.Font)(resources.GetObject("label1.Font")));
                this.label1.Image = ((System.Drawing.Image)(resources.GetObject("label1.Image")));
                this.label1.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label1.ImageAlign")));
                this.label1.ImageIndex = ((int)(resources.GetObject("label1.ImageIndex")));
                this.label1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("label1.ImeMode")));
                this.label1.Location = ((System.Drawing.Point)(resources.GetObject("label1.Location")));
                this.label1.Name = "label1";
                this.label1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("label1.RightToLeft")));
                this.label1.Size = ((System.Drawing.Size)(resources.GetObject("label1.Size")));
                this.label1.TabIndex = ((int)(resources.GetObject("label1.TabIndex")));
                this.label1.Text = resources.GetString("label1.Text");
                this.label1.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label1.TextAlign")));
                this.label1.Visible = ((bool)(resources.GetObject("label1.Visible")));
                // 
                // lbPoints
                // 
                this.lbPoints.AccessibleDescription = resources.GetString("lbPoints.AccessibleDescription");
                this.lbPoints.AccessibleName = resources.GetString("lbPoints.AccessibleName");
                this.lbPoints.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("lbPoints.Anchor")));
                this.lbPoints.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("lbPoints.BackgroundImage")));
                this.lbPoints.ColumnWidth = ((int)(resources.GetObject("lbPoints.ColumnWidth")));
                this.lbPoints.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("lbPoints.Dock")));
                this.lbPoints.Enabled = ((bool)(resources.GetObject("lbPoints.Enabled")));
                this.lbPoints.Font = ((System.Drawing.Font)(resources.GetObject("lbPoints.Font")));
                this.lbPoints.HorizontalExtent = ((int)(resources.GetObject("lbPoints.HorizontalExtent")));
                this.lbPoints.HorizontalScrollbar = ((bool)(resources.GetObject("lbPoints.HorizontalScrollbar")));
                this.lbPoints.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("lbPoints.ImeMode")));
                this.lbPoints.IntegralHeight = ((bool)(resources.GetObject("lbPoints.IntegralHeight")));
                this.lbPoints.ItemHeight = ((int)(resources.GetObject("lbPoints.ItemHeight")));
                this.lbPoints.Location = ((System.Drawing.Point)(resources.GetObject("lbPoints.Location")));
                this.lbPoints.Name = "lbPoints";
                this.lbPoints.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("lbPoints.RightToLeft")));
                this.lbPoints.ScrollAlwaysVisible = ((bool)(resources.GetObject("lbPoints.ScrollAlwaysVisible")));
                this.lbPoints.Size = ((System.Drawing.Size)(resources.GetObject("lbPoints.Size")));
                this.lbPoints.TabIndex = ((int)(resources.GetObject("lbPoints.TabIndex")));
                this.lbPoints.Visible = ((bool)(resources.GetObject("lbPoints.Visible")));
                this.lbPoints.DoubleClick += new System.EventHandler(this.OnDoubleClick);
                this.lbPoints.SelectedIndexChanged += new System.EventHandler(this.OnSelect);
                // 
                // cbAdjustOnWalls
                // 
                this.cbAdjustOnWalls.AccessibleDescription = resources.GetString("cbAdjustOnWalls.AccessibleDescription");
                this.cbAdjustOnWalls.AccessibleName = resources.GetString("cbAdjustOnWalls.AccessibleName");
                this.cbAdjustOnWalls.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("cbAdjustOnWalls.Anchor")));
                this.cbAdjustOnWalls.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("cbAdjustOnWalls.BackgroundImage")));
                this.cbAdjustOnWalls.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("cbAdjustOnWalls.Dock")));
                this.cbAdjustOnWalls.Enabled = ((bool)(resources.GetObject("cbAdjustOnWalls.Enabled")));
                this.cbAdjustOnWalls.Font = ((System.Drawing.Font)(resources.GetObject("cbAdjustOnWalls.Font")));
                this.cbAdjustOnWalls.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("cbAdjustOnWalls.ImeMode")));
                this.cbAdjustOnWalls.Location = ((System.Drawing.Point)(resources.GetObject("cbAdjustOnWalls.Location")));
                this.cbAdjustOnWalls.Name = "cbAdjustOnWalls";
                this.cbAdjustOnWalls.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("cbAdjustOnWalls.RightToLeft")));
                this.cbAdjustOnWalls.Size = ((System.Drawing.Size)(resources.GetObject("cbAdjustOnWalls.Size")));
                this.cbAdjustOnWalls.TabIndex = ((int)(resources.GetObject("cbAdjustOnWalls.TabIndex")));
                this.cbAdjustOnWalls.Text = resources.GetString("cbAdjustOnWalls.Text");
                this.cbAdjustOnWalls.Visible = ((bool)(resources.GetObject("cbAdjustOnWalls.Visible")));
                this.cbAdjustOnWalls.CheckedChanged += new System.EventHandler(this.OnCheck);
                // 
                // cbShowGuide
                // 
                this.cbShowGuide.AccessibleDescription = resources.GetString("cbShowGuide.AccessibleDescription");
                this.cbShowGuide.AccessibleName = resources.GetString("cbShowGuide.AccessibleName");
                this.cbShowGuide.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("cbShowGuide.Anchor")));
                this.cbShowGuide.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("cbShowGuide.BackgroundImage")));
                this.cbShowGuide.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("cbShowGuide.Dock")));
                this.cbShowGuide.Enabled = ((bool)(resources.GetObject("cbShowGuide.Enabled")));
                this.cbShowGuide.Font = ((System.Drawing.Font)(resources.GetObject("cbShowGuide.Font")));
                this.cbShowGuide.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("cbShowGuide.ImeMode")));
                this.cbShowGuide.Location = ((System.Drawing.Point)(resources.GetObject("cbShowGuide.Location")));
                this.cbShowGuide.Name = "cbShowGuide";
                this.cbShowGuide.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("cbShowGuide.RightToLeft")));
                this.cbShowGuide.Size = ((System.Drawing.Size)(resources.GetObject("cbShowGuide.Size")));
                this.cbShowGuide.TabIndex = ((int)(resources.GetObject("cbShowGuide.TabIndex")));
                this.cbShowGuide.Text = resources.GetString("cbShowGuide.Text");
                this.cbShowGuide.Visible = ((bool)(resources.GetObject("cbShowGuide.Visible")));
                this.cbShowGuide.CheckedChanged += new System.EventHandler(this.OnOutlineCheck);
                // 
                // btAdd
                // 
                this.btAdd.AccessibleDescription = resources.GetString("btAdd.AccessibleDescription");
                this.btAdd.AccessibleName = resources.GetString("btAdd.AccessibleName");
                this.btAdd.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btAdd.Anchor")));
                this.btAdd.AutoSize = ((bool)(resources.GetObject("btAdd.AutoSize")));
                this.btAdd.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btAdd.BackgroundImage")));
                this.btAdd.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btAdd.Dock")));
                this.btAdd.Enabled = ((bool)(resources.GetObject("btAdd.Enabled")));
                this.btAdd.Font = ((System.Drawing.Font)(resources.GetObject("btAdd.Font")));
                this.btAdd.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btAdd.ImeMode")));
                this.btAdd.Location = ((System.Drawing.Point)(resources.GetObject("btAdd.Location")));
                this.btAdd.Name = "btAdd";
                this.btAdd.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btAdd.RightToLeft")));
                this.btAdd.Size = ((System.Drawing.Size)(resources.GetObject("btAdd.Size")));
                this.btAdd.TabIndex = ((int)(resources.GetObject("btAdd.TabIndex")));
                this.btAdd.Text = resources.GetString("btAdd.Text");
                this.btAdd.Visible = ((bool)(resources.GetObject("btAdd.Visible")));
                this.btAdd.Click += new System.EventHandler(this.OnAdd);
                // 
                // btEdit
                // 
                this.btEdit.AccessibleDescription = resources.GetString("btEdit.AccessibleDescription");
                this.btEdit.AccessibleName = resources.GetString("btEdit.AccessibleName");
                this.btEdit.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btEdit.Anchor")));
                this.btEdit.AutoSize = ((bool)(resources.GetObject("btEdit.AutoSize")));
                this.btEdit.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btEdit.BackgroundImage")));
                this.btEdit.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btEdit.Dock")));
                this.btEdit.Enabled = ((bool)(resources.GetObject("btEdit.Enabled")));
                this.btEdit.Font = ((System.Drawing.Font)(resources.GetObject("btEdit.Font")));
                this.btEdit.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btEdit.ImeMode")));
                this.btEdit.Location = ((System.Drawing.Point)(resources.GetObject("btEdit.Location")));
                this.btEdit.Name = "btEdit";
                this.btEdit.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btEdit.RightToLeft")));
                this.btEdit.Size = ((System.Drawing.Size)(resources.GetObject("btEdit.Size")));
                this.btEdit.TabIndex = ((int)(resources.GetObject("btEdit.TabIndex")));
                this.btEdit.Text = resources.GetString("btEdit.Text");
                this.btEdit.Visible = ((bool)(resources.GetObject("btEdit.Visible")));
                this.btEdit.Click += new System.EventHandler(this.OnEdit);
                // 
                // btRemove
                // 
                this.btRemove.AccessibleDescription = resources.GetString("btRemove.AccessibleDescription");
                this.btRemove.AccessibleName = resources.GetString("btRemove.AccessibleName");
                this.btRemove.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btRemove.Anchor")));
                this.btRemove.AutoSize = ((bool)(resources.GetObject("btRemove.AutoSize")));
                this.btRemove.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btRemove.BackgroundImage")));
                this.btRemove.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btRemove.Dock")));
                this.btRemove.Enabled = ((bool)(resources.GetObject("btRemove.Enabled")));
                this.btRemove.Font = ((System.Drawing.Font)(resources.GetObject("btRemove.Font")));
                this.btRemove.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btRemove.ImeMode")));
                this.btRemove.Location = ((System.Drawing.Point)(resources.GetObject("btRemove.Location")));
                this.btRemove.Name = "btRemove";
                this.btRemove.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btRemove.RightToLeft")));
                this.btRemove.Size = ((System.Drawing.Size)(resources.GetObject("btRemove.Size")));
                this.btRemove.TabIndex = ((int)(resources.GetObject("btRemove.TabIndex")));
                this.btRemove.Text = resources.GetString("btRemove.Text");
                this.btRemove.Visible = ((bool)(resources.GetObject("btRemove.Visible")));
                this.btRemove.Click += new System.EventHandler(this.OnRemove);
                // 
                // btFromAdjacentObjectBBox
                // 
                this.btFromAdjacentObjectBBox.AccessibleDescription = resources.GetString("btFromAdjacentObjectBBox.AccessibleDescription");
                this.btFromAdjacentObjectBBox.AccessibleName = resources.GetString("btFromAdjacentObjectBBox.AccessibleName");
                this.btFromAdjacentObjectBBox.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btFromAdjacentObjectBBox.Anchor")));
                this.btFromAdjacentObjectBBox.AutoSize = ((bool)(resources.GetObject("btFromAdjacentObjectBBox.AutoSize")));
                this.btFromAdjacentObjectBBox.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btFromAdjacentObjectBBox.BackgroundImage")));
                this.btFromAdjacentObjectBBox.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btFromAdjacentObjectBBox.Dock")));
                this.btFromAdjacentObjectBBox.Enabled = ((bool)(resources.GetObject("btFromAdjacentObjectBBox.Enabled")));
                this.btFromAdjacentObjectBBox.Font = ((System.Drawing.Font)(resources.GetObject("btFromAdjacentObjectBBox.Font")));
                this.btFromAdjacentObjectBBox.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btFromAdjacentObjectBBox.ImeMode")));
                this.btFromAdjacentObjectBBox.Location = ((System.Drawing.Point)(resources.GetObject("btFromAdjacentObjectBBox.Location")));
                this.btFromAdjacentObjectBBox.Name = "btFromAdjacentObjectBBox";
                this.btFromAdjacentObjectBBox.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btFromAdjacentObjectBBox.RightToLeft")));
                this.btFromAdjacentObjectBBox.Size = ((System.Drawing.Size)(resources.GetObject("btFromAdjacentObjectBBox.Size")));
                this.btFromAdjacentObjectBBox.TabIndex = ((int)(resources.GetObject("btFromAdjacentObjectBBox.TabIndex")));
                this.btFromAdjacentObjectBBox.Text = resources.GetString("btFromAdjacentObjectBBox.Text");
                this.btFromAdjacentObjectBBox.Visible = ((bool)(resources.GetObject("btFromAdjacentObjectBBox.Visible")));
                this.btFromAdjacentObjectBBox.Click += new System.EventHandler(this.OnFromBoundingBox);
                // 
                // OpeningChunkPage
                // 
                this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
                this.AccessibleName = resources.GetString("$this.AccessibleName");
                this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
                this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
                this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
                this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
                this.Controls.Add(this.btFromAdjacentObjectBBox);
                this.Controls.Add(this.btRemove);
                this.Controls.Add(this.btEdit);
                this.Controls.Add(this.btAdd);
                this.Controls.Add(this.cbShowGuide);
                this.Controls.Add(this.cbAdjustOnWalls);
                this.Controls.Add(this.lbPoints);
                this.Controls.Add(this.label1);
                this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
                this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
                this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
                this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
                this.Name = "OpeningChunkPage";
                this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
                this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
                this.ResumeLayout(false);
    }
    #endregion Windows Form Designer generated code
  }
}
