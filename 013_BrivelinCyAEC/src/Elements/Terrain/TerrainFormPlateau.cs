/*
 * Builds a plateau-shaped terrain shaper from its properties: a flat top over Props.Rect with a
 * sloped rim around it, whose horizontal width is Height * tan(Slope). ConstructSolidGeometry
 * samples a height profile from controlPoints into a square vertex grid in heightPoints.
 * GetVisualizationObject turns that grid into a triangulated top mesh and a flat bottom at
 * TerrainTopLevel, and GetClipPoly reports the footprint including the rim. CreateControlPoints
 * must run before ConstructSolidGeometry, and heightPoints must be built before the mesh is
 * requested. OnAppliedData, Move and OnReconstructSolidGeometry all lead to a rebuild, which also
 * disposes the cached scene node.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Terrain
{
    /// <summary>
    /// Terrain object to form a -- plateau
    /// </summary>
    [Serializable()]
    public class TerrainFormPlateau : BaseTerrainShaper
    {
        /// <summary>
        /// Grid of SEG_BASE × SEG_BASE vertices, where SEG_BASE = Segments * 3, stored x-major at
        /// index xx * SEG_BASE + yy. ConstructSolidGeometry rebuilds it, and GetVisualizationObject
        /// and HeightPoints read it.
        /// </summary>
        private Vertex3List heightPoints;
        /// <summary>
        /// Height profile for the rim, filled by CreateControlPoints and sampled through
        /// TerrainMath.LagrangeInterpolate. Its points go from height 0 at x = 0 up to 1.0 at 0.5
        /// and back to 0 at 1.0.
        /// </summary>
        private Vector2[] controlPoints;

        public TerrainFormPlateau(Document doc, TerrainFormPlateauProperties defaultProperties) : base(doc)
        {
            // The defaults are cloned so that later edits to this object's properties leave the
            // passed-in defaults instance unchanged.
            TerrainFormPlateauProperties newProps = (TerrainFormPlateauProperties)defaultProperties.Clone();
            int index = (objectProps.Add(newProps));
            newProps.Materials.CloneOrInstantiateVisuMaterials();
            // Control points have to exist before ConstructSolidGeometry, which samples them for
            // the rim heights.
            CreateControlPoints();
            ConstructSolidGeometry();
        }
        /// <summary>
        /// Adds the given properties object itself rather than a copy, and passes no document.
        /// TerrainFormPlateauProperties creates its dialog preview this way, so the preview reads
        /// the same values the dialog edits.
        /// </summary>
        internal TerrainFormPlateau(TerrainFormPlateauProperties newProps)
            : base((Brivelin.CyCore.Document)null)
        {
            objectProps.Add(newProps);
            newProps.Materials.InstantiateVisuMaterials(true);
            CreateControlPoints();

            ConstructSolidGeometry();
        }

        public TerrainFormPlateau(TerrainFormPlateau source)
            : base(source)
        {
            // This constructor builds only the control points; heightPoints is filled later by
            // ConstructSolidGeometry, for example through OnReconstructSolidGeometry or an applied
            // dialog change.
            CreateControlPoints();
        }

        protected TerrainFormPlateau(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // GetObjectData writes no control points, so they are recreated after deserialization.
            CreateControlPoints();
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // In the top view only the closed outline of Props.Rect is drawn, without the slope
            // rim that GetClipPoly adds. Other views use the base representation.
            if (viewMan is ViewManTopView)
            {
                Poly2 bounds = new Poly2();
                bounds.Closed = true;
                bounds.Points.Add(new Vector2(Props.Rect.leftTop));
                bounds.Points.Add(new Vector2(Props.Rect.rightTop));
                bounds.Points.Add(new Vector2(Props.Rect.RightBottom));
                bounds.Points.Add(new Vector2(Props.Rect.leftBottom));

                viewMan.InsertPoly2(this, bounds, this.Props.LineProps, this.Props.FillProps
                    , V2DObjectBehaviorFlags.Transformable
                    | V2DObjectBehaviorFlags.Updatable
                    | V2DObjectBehaviorFlags.Selectable);
            }
            else
                base.Insert2DRep(viewMan);
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        public override object Clone()
        {
            TerrainFormPlateau clone = new TerrainFormPlateau(this);
            // Unlike CloneUndo, the copy gets a fresh objectGuid, so it does not carry this
            // object's guid.
            clone.objectGuid = Guid.NewGuid();

            return clone;
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // With no dialog event, the geometry and the scene node are rebuilt at once. Preview
            // only updates the existing scene node, Apply rebuilds both, and Cancelled, Init and
            // any other reason change nothing.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                ConstructSolidGeometry();
                visualizationObject = this.CreateVisualizationObject();
            }
            else
            {
                switch (eventArgs.EventArgs.Reason)
                {
                    case DialogChangeReason.Cancelled:
                        {
                            break;
                        }
                    case DialogChangeReason.Preview:
                        {
                            UpdateVisualizationObject();
                            break;
                        }
                    case DialogChangeReason.Init:
                        {
                            break;
                        }
                    case DialogChangeReason.Apply:
                        {
                            ConstructSolidGeometry();
                            visualizationObject = this.CreateVisualizationObject();
                            break;
                        }
                    default:
                        {
                            break;
                        }
                }
            }
        }

        public override object CloneUndo()
        {
            // No new objectGuid is assigned here, unlike Clone.
            return new TerrainFormPlateau(this);
        }

        public override string GetTypeName(TypeNameCase nameCase)
        {
            if (nameCase == TypeNameCase.Lower)
                return ResourceHelper.GetString(A.PP.L(23856));
            return base.GetTypeName(nameCase);
        }

        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            // Sets the dialog title, adds the pages and selects InitializedChanged data event
            // handling. A null args returns null without touching any dialog.
            if (args != null)
            {
                ((Control)args.PageDialog).Text = ResourceHelper.GetString(A.PP.L(23487));

                System.Collections.IList pages = AddDialogPages(args);
                args.PageDialog.DataEventHandling = PageEventHandlingType.InitializedChanged;
                return pages;
            }
            else
                return null;
        }

        /// <summary>
        /// Create the control points for the plateau's height values
        /// Uses Lagrange polynomials
        /// </summary>
        private void CreateControlPoints() 
        {
            // Seven points: x = 0, 0.5 and 1.0 carry heights 0, 1.0 and 0, and x = 0.25 and 0.75
            // carry 0.5. Two further zero-height points lie beyond the 0..1 range that
            // ConstructSolidGeometry samples.
            int num = 7;
            controlPoints = new Vector2[num];
            controlPoints[0] = new Vector2(-0.25, 0);
            controlPoints[1] = new Vector2(0, 0);
            controlPoints[2] = new Vector2(0.25, 0.5);
            controlPoints[3] = new Vector2(0.5, 1.0);
            controlPoints[4] = new Vector2(0.75, 0.5);
            controlPoints[5] = new Vector2(1.0, 0);
            controlPoints[6] = new Vector2(1.25, 0);
        }

        public override ISceneNode GetVisualizationObject()
        {
            TerrainFormPlateauProperties props = this.Props;
            // Returns null unless EditInDialog is set. The group node and its two geometry nodes
            // are created once and reused, and ConstructSolidGeometry disposes them so the next
            // call recreates them.
            if (props == null || !props.EditInDialog)
                return null;

            if (visualizationObject == null)
            {
                visualizationObject = SceneManager.CreateGroupNode();

                int geom = visualizationObject.AddChild(SceneManager.CreateGeometryNode());
                visualizationObject.AddChild(SceneManager.CreateGeometryNode());

                visualizationObject.GetChild(0).Material = SceneManager.LoadMaterial(A.PP.L(47818));
                visualizationObject.GetChild(1).Material = SceneManager.LoadMaterial(A.PP.L(47853));

            }


            IGeometryNode geomNodeTop = visualizationObject.GetChild(0) as IGeometryNode;
            IGeometryNode geomNodeBottom = visualizationObject.GetChild(1) as IGeometryNode;

            // Both children are cleared first so that a repeated call doesn't append a second copy
            // of the mesh.
            geomNodeTop.ClearGeometry();
            geomNodeBottom.ClearGeometry();

            // Must equal the grid size used in ConstructSolidGeometry, because the bottom loop
            // indexes heightPoints with it.
            int SEG_BASE = props.Segments * 3;
            double terrainBase = TerrainTopLevel;

            // Top surface: each triangle of a Delaunay triangulation of the grid points becomes
            // one face. The try/finally disposes the enumerator, as a foreach loop would.
            System.Collections.Generic.IEnumerator<VertexTriangle3> i = TerrainMath.DelauneyTriangulate(heightPoints).GetEnumerator();
            try
            {

                while (i.MoveNext())
                {
                    VertexTriangle3 t = i.Current;
                    geomNodeTop.AddVertex(t.p1);
                    geomNodeTop.AddVertex(t.p2);
                    geomNodeTop.AddVertex(t.p3);

                    geomNodeTop.AddFace();
                }
            }
            finally
            {
                IDisposable disposable = i as IDisposable;
                if (disposable != null)
                    disposable.Dispose();
            }

            // Bottom surface: one quad per grid cell, flattened to terrainBase with the downward
            // normal (0,0,-1) and x, y reused as texture coordinates. With SEG_BASE 33 this makes
            // 32 × 32 = 1024 quads.
            for (int r = 0; r < SEG_BASE - 1; r++)
            {
                for (int s = 0; s < SEG_BASE - 1; s++)
                {
                    Vector3 v2 = heightPoints[r * SEG_BASE + s].Position;
                    Vector3 v1 = heightPoints[(r + 1) * SEG_BASE + s].Position;
                    Vector3 v4 = heightPoints[(r + 1) * SEG_BASE + s + 1].Position;
                    Vector3 v3 = heightPoints[r * SEG_BASE + s + 1].Position;
                    // The corners are added once around the cell boundary: (r,s), (r,s+1),
                    // (r+1,s+1), (r+1,s), where r is the x index.
                    geomNodeBottom.AddVertex(v2.x, v2.y, terrainBase, 0.0, 0.0, -1.0, v2.x, v2.y);
                    geomNodeBottom.AddVertex(v3.x, v3.y, terrainBase, 0.0, 0.0, -1.0, v3.x, v3.y);
                    geomNodeBottom.AddVertex(v4.x, v4.y, terrainBase, 0.0, 0.0, -1.0, v4.x, v4.y);
                    geomNodeBottom.AddVertex(v1.x, v1.y, terrainBase, 0.0, 0.0, -1.0, v1.x, v1.y);
                    geomNodeBottom.AddFace();
                }
            }
            

            return visualizationObject;
        }

        public override void ConstructSolidGeometry()
        {
            // The old solid is cleared and the cached scene node disposed before anything else. If
            // Props is null, the method returns with heightPoints left as it was.
            ClearSolidGeometry();

            if (visualizationObject != null)
                DisposeVisualizationObject(true);

            Solid solid = new Solid();
            if (solid == null) return;

            TerrainFormPlateauProperties props = this.Props;
            if (props == null)
                return;


            double terrainBase = TerrainTopLevel;

            double height = props.Height;

            // Each axis gets Segments samples on the near rim, Segments on the top and Segments on
            // the far rim. The default of 11 gives 33 per axis and 1089 vertices.
            int SEG_BASE = props.Segments * 3;
            int numPoints = 0;
            // Horizontal rim width. For example, Height 1 and the default Slope π/4 give 1 ×
            // tan(π/4) = 1.
            double realSlope = props.Height * Math.Tan(props.Slope);

            double[] x = new double[SEG_BASE];
            double[] y = new double[SEG_BASE];
            double[] h = new double[SEG_BASE];

            // The near rim starts realSlope before the rectangle's left-bottom corner and steps by
            // realSlope / Segments, so its last sample lies one step short of the rectangle edge.
            double xs = props.Rect.leftBottom.x - realSlope;
            double ys = props.Rect.leftBottom.y - realSlope;
            double w = realSlope / props.Segments;
            double s = realSlope / props.Segments;
            for (int i = 0; i < props.Segments; i++)
            {
                // When Segments > 1, t runs from 0 to 1 across the band, so the profile is sampled
                // over 0..0.5, rising from 0 to 1.0. With Segments 11, i = 5 gives t = 0.5,
                // parameter 0.25 and a height factor of 0.5 from control point (0.25, 0.5).
                double t = (double)i / (double)(props.Segments - 1);
                x[numPoints] = xs + i * w;
                y[numPoints] = ys + i * s;
                h[numPoints] = TerrainMath.LagrangeInterpolate(controlPoints, t * 0.5);
                

                numPoints++;
            }

            // Top band: samples start at the rectangle corner and step by Width / Segments in x
            // and Height / Segments in y, all with height factor 1.0. The last sample is one step
            // short of the far edge.
            xs = props.Rect.leftBottom.x;
            ys = props.Rect.leftBottom.y;
            w = props.Rect.Width / props.Segments;
            s = props.Rect.Height / props.Segments;
            for (int i = 0; i < props.Segments; i++)
            {
                x[numPoints] = xs + i * w;
                y[numPoints] = ys + i * s;
                h[numPoints] = 1.0;
                numPoints++;
            }

            // The far rim starts at the opposite rectangle corner and steps outward. Its parameter
            // t*0.5 + 0.5 runs from 0.5 to 1, so heights fall from 1.0 to 0.
            xs = props.Rect.leftBottom.x + props.Rect.Width;
            ys = props.Rect.leftBottom.y + props.Rect.Height;
            w = realSlope / props.Segments;
            s = realSlope / props.Segments;
            for (int i = 0; i < props.Segments; i++)
            {
                double t = (double)i / (double)(props.Segments - 1);
                x[numPoints] = xs + i * w;
                y[numPoints] = ys + i * s;
                h[numPoints] = TerrainMath.LagrangeInterpolate(controlPoints, t * 0.5 + 0.5);
                numPoints++;
            }

            heightPoints = new Vertex3List(SEG_BASE * SEG_BASE);
            

            for (int xx = 0; xx < SEG_BASE; xx++)
            {
                for (int yy = 0; yy < SEG_BASE; yy++)
                {
                    double xV = x[xx];
                    double yV = y[yy];
                    // The two axis factors multiply, so only the top band (1.0 × 1.0) reaches the
                    // full Height above TerrainTopLevel. A point where both axes are at 0.5 gets a
                    // quarter of it.
                    double zV = height * h[xx] * h[yy] + terrainBase;
                    int index = 
                    heightPoints.Add(new Vertex3(xV, yV, zV, xV, yV, 0.0, 0.0, 0.0));
                }
            }

            // Each cell's normal is the cross product of its +x and +y edges, which points upward
            // for an upward-facing surface. It is added to all four corners, so an interior vertex
            // sums up to four cell normals.
            for (int xx = 0; xx < SEG_BASE - 1; xx++)
            {
                for (int yy = 0; yy < SEG_BASE - 1; yy++)
                {
                    Vector3 v1 = heightPoints[xx * SEG_BASE + yy].Position;
                    Vector3 v2 = heightPoints[(xx + 1) * SEG_BASE + yy].Position;
                    Vector3 v3 = heightPoints[xx * SEG_BASE + yy + 1].Position;
                    Vector3 edge1 = v2 - v1;
                    Vector3 edge2 = v3 - v1;
                    Vector3 normal = Vector3.CrossProduct(edge1, edge2);
                    normal.Normalize();
                    heightPoints[xx * SEG_BASE + yy].Normal.Translate(normal);
                    heightPoints[(xx + 1) * SEG_BASE + yy].Normal.Translate(normal);
                    heightPoints[(xx + 1) * SEG_BASE + yy + 1].Normal.Translate(normal);
                    heightPoints[xx * SEG_BASE + yy + 1].Normal.Translate(normal);
                }
            }
            // Border vertices get a straight-up normal, and every accumulated normal is then
            // scaled to unit length.
            for (int xx = 0; xx < SEG_BASE; xx++)
            {
                for (int yy = 0; yy < SEG_BASE; yy++)
                {
                    if (xx == 0 || xx == SEG_BASE - 1 || yy == 0 || yy == SEG_BASE - 1)
                        heightPoints[xx * SEG_BASE + yy].Normal.SetValues(0.0, 0.0, 1.0);
                    heightPoints[xx * SEG_BASE + yy].Normal.Normalize();
                }
            }
        }

        public override void Move(Brivelin.CyMath.Vector3 translation, bool createUndoEntry)
        {
            // Only x and y of the rectangle move. The rectangle is moved before the rebuild so the
            // grid follows it, and the base then handles the rest of the move and the undo entry.
            Props.Rect.Translate(translation.x, translation.y);
            ConstructSolidGeometry();
            base.Move(translation, createUndoEntry);

        }

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
        }

        public override void OnReconstructSolidGeometry()
        {
            // The base runs first, and then the grid and the solid are rebuilt from the current
            // Props.
            base.OnReconstructSolidGeometry();
            ConstructSolidGeometry();
        }


        public override Vertex3List HeightPoints
        {
            get
            {
                // Grid from the last ConstructSolidGeometry run that found Props; it is null
                // before any such run.
                return heightPoints;
            }
        }

        public override CyAEC.Model.BTerrain.TerrainOp CombineMode
        {
            get
            {
                return this.Props.CombineMode;
            }
        }

        public override Poly2 GetClipPoly()
        {
            // Footprint including the rim: Props.Rect grown by realSlope on every side. Points are
            // added in the order left-bottom, left-top, right-top, right-bottom.
            double realSlope = this.Props.Height * Math.Tan(this.Props.Slope);

            Poly2 result = new Poly2();
            result.Points.Add(new Vector2(this.Props.Rect.leftBottom.x - realSlope, this.Props.Rect.leftBottom.y - realSlope));
            result.Points.Add(new Vector2(this.Props.Rect.leftBottom.x - realSlope, this.Props.Rect.leftBottom.y + this.Props.Rect.Height + realSlope));
            result.Points.Add(new Vector2(this.Props.Rect.leftBottom.x + this.Props.Rect.Width + realSlope, this.Props.Rect.leftBottom.y + this.Props.Rect.Height + realSlope));
            result.Points.Add(new Vector2(this.Props.Rect.leftBottom.x + this.Props.Rect.Width + realSlope, this.Props.Rect.leftBottom.y - realSlope));
            return result;
        }


        #region Properties

        public TerrainFormPlateauProperties Props
        {
            // Looked up by type in objectProps on every access; it is null when there is no such
            // entry, which the geometry methods check for.
            get { return this.objectProps.GetTypedObject(typeof(TerrainFormPlateauProperties)) as TerrainFormPlateauProperties; }
        }

        #endregion
        #region Serialisation

        /// <summary>
        /// Populates a System.Runtime.Serialization.SerializationInfo with the data needed
        /// to serialize the target object.
        /// </summary>
        /// <param name="info">The System.Runtime.Serialization.SerializationInfo to populate with data.</param>
        /// <param name="context">The destination (see System.Runtime.Serialization.StreamingContext) for this serialization.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Only base data is written; controlPoints and heightPoints are rebuilt rather than
            // stored.
            base.GetObjectData(info, context);
        }
        #endregion
    }
}
