namespace Brivelin.CyAEC.Elements.Terrain
{
	// CyCore...
	using Brivelin.CyCore;
	using Brivelin.CyCore.V2D;
	using Brivelin.MeltaBex.Public;
	
	// CyUtil...
	using Brivelin.PrilaZo.Configuration;
	
	// CyGUI...
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;

	// .NET usings
	using System;
	using System.Text;
	using System.Windows.Forms;
	using System.Drawing.Design;
	using System.Collections;
	using System.Collections.Generic;
	using System.Diagnostics.Contracts;
	using System.Runtime.Serialization;
	
	// CyMath...
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyMath.Collections;
	using ResourceHelper = Brivelin.CyAEC.ResourceHelper;
	
	// CyAEC...
    using static Brivelin.CyAEC.Model.BTerrain;

	/// <summary>
	/// Terrain shaper that forms an embankment along a line.
	/// </summary>
	[Serializable()]
	public class TerrainFormBank : BaseTerrainShaper
	{
        private Vertex3List heightPoints;
        private Vector2[] controlPoints;

        #region Constructors and Destructor

        public TerrainFormBank(Document doc, TerrainFormBankProperties defaultProperties) : base(doc)
        {
            // Clone the default properties and get an ID for the object...
            TerrainFormBankProperties TerrainFormBankProperties = (TerrainFormBankProperties)defaultProperties.Clone();
            int typeID = objectProps.Add(TerrainFormBankProperties);

            // Create the visual materials...
            TerrainFormBankProperties.Materials.CloneOrInstantiateVisuMaterials();

            // Set up the shape of the embankment
            initEmbankmentSpline();
            // Construct the solid geometry of the object...
            ConstructSolidGeometry();
        }

        internal TerrainFormBank(TerrainFormBankProperties properties) : base((Brivelin.CyCore.Document)null)
        {
            // Get an ID for the object...
            int typeID = objectProps.Add(properties);

            // Create the visual materials...
            properties.Materials.InstantiateVisuMaterials(true);

            // Set up the shape of the embankment
            initEmbankmentSpline();
            // Construct the solid geometry of the object...
            ConstructSolidGeometry();
        }

		// Called by the clone methods to make duplicates of this object.  Provided a protected copy constructor so that
		// any derived object types would just call there base class.
		public TerrainFormBank(TerrainFormBank source) : base(source)
		{
            // Set up the shape of the embankment
            initEmbankmentSpline();
			
		}

		/// <summary>
		/// Only the fixed profile is restored here; heightPoints stays null until
		/// ConstructSolidGeometry runs, and Insert2DRep, GetClipPoly and GetVisualizationObject all
		/// enumerate it.
		/// </summary>
		protected TerrainFormBank(SerializationInfo info, StreamingContext context) : base(info, context)
		{
            // Set up the shape of the embankment
            initEmbankmentSpline();
		}

		#endregion

		#region Public methods available to clients of this object...

		// Insert an object into a 2D viewmanager as a simple representation...
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// ignore anything besides the top view (for now)...
			if (viewMan is ViewManTopView)
			{
                // Get the convex hull...
                Vector2List pts = new Vector2List();
                // The plan outline is the convex hull of every grid point projected onto XY, the
                // same shape GetClipPoly returns.
                foreach (Vertex3 p in heightPoints)
                {
                    pts.Add(new Vector2(p.Position.x, p.Position.y));
                }
                viewMan.InsertPoly2(this, Poly2.ConvexHull(pts), Props.LineProps, Props.FillProps, V2DObjectBehaviorFlags.StandardAecElement);
			}
			else base.Insert2DRep(viewMan);
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
			// ignore, we have a visual representation provided by our
			// GetVisualizationObject() method...
		}

		/// <summary>
		/// A full duplicate gets a new object ID, while CloneUndo keeps the old one so undo and
		/// redo can match the copy to the original.
		/// </summary>
		public override object Clone()
		{
			TerrainFormBank df = new TerrainFormBank(this);
			// ******** NOTE: ******** When cloning, also assign a unique
			// object ID, since we are duplicating an object...
			df.objectGuid = Guid.NewGuid();
			return df;
		}

		public override object CloneUndo()
		{
			TerrainFormBank df = new TerrainFormBank(this);
			// !!!!!!!!!! NOTE: !!!!!!!!!! When cloning for the undo manager,
			// make sure not to assign a new object ID, that will defeat undo/redo
			// functionality!!!
			return df;
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData (eventArgs);

			// A button press rebuilds the grid and the scene node, a plain value change only
			// refreshes the existing node, and a call without dialog arguments always does the
			// full rebuild.
			if (eventArgs != null && eventArgs.EventArgs != null)
				switch (eventArgs.EventArgs.Reason)
				{
					case DialogChangeReason.ButtonClicked: {
						ConstructSolidGeometry();
						visualizationObject = CreateVisualizationObject();

						break; }
					case DialogChangeReason.ValueChanged: {
						UpdateVisualizationObject();

						break; }
					case DialogChangeReason.UnknownChanged: break;
					case DialogChangeReason.PageAdded: break;
				}
			else
			{
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject();
			}
		}

		/// <summary>
		/// The line is shifted before the rebuild because ConstructSolidGeometry places every grid
		/// point from Props.Line.p1; base.Move then updates 3D geometry and the undo entry.
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
            // Move snap points...
			Props.Line.Translate(new Vector2(translation.x, translation.y));

			// Update local geometry...
			ConstructSolidGeometry();

			// Now call parent method to update 3D geometry and to generate undo...
			base.Move(translation, createUndoEntry);
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			if (nameCase == TypeNameCase.Insert)
				return ResourceHelper.GetString("Brivelin.CyAEC.UI.ToolInterface.TerrainFormBankInfo");
			else return base.GetTypeName (nameCase);
		}

		// Utility method for preparing dialog pages that apply to this class
		// of object (additional pages may also be added)...
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
            if (args == null)
                return null;

			args.PageDialog.Text = ResourceHelper.GetString("Brivelin.CyAEC.UI.ToolInterface.TerrainFormBankDialogText");

			// Add dialog tabs specific to TerrainFormBank objects...
			IList pages = AddDialogPages(args);

			// need to set this post AddDialogPages...
			args.PageDialog.DataEventHandling = PageEventHandlingType.Multiple;

			return pages;
		}

        #endregion
        #region Internal methods for initialization

        /// <summary>
        /// Initialize the control points of the embankment...
        /// </summary>
        private void initEmbankmentSpline()
        {
            // Profile of the embankment
            int cpts = 7;

            // Seven control points give the embankment profile: flat at 0 outside x 0..1, rising
            // to a single peak of 1.0 at x 0.5 and falling back symmetrically. Parameters 0..0.5
            // cover the rising half, 0.5..1 the falling half.
            controlPoints = new Vector2[cpts];

            controlPoints[0] = new Vector2(-0.25, 0.0);
            controlPoints[1] = new Vector2(0.0, 0.0);
            controlPoints[2] = new Vector2(0.25, 0.5);
            controlPoints[3] = new Vector2(0.5, 1.0);
            controlPoints[4] = new Vector2(0.75, 0.5);
            controlPoints[5] = new Vector2(1.0, 0.0);
            controlPoints[6] = new Vector2(1.25, 0.0);
        }

        #endregion

        #region Internal implementation methods

        public override Brivelin.MeltaBex.Public.ISceneNode GetVisualizationObject()
        {
            TerrainFormBankProperties props = Props;

            // No scene node is produced unless the object is edited in the dialog.
            if (props == null || props.EditInDialog == false)
            {
                return null;
            }

            if (visualizationObject == null)
            {
                visualizationObject = SceneManager.CreateGroupNode();

                // Child 0 holds the shaded embankment mesh and child 1 the flat footprint; both
                // are looked up by index below, so the insertion order matters.
                int nGeomMesh = visualizationObject.AddChild(SceneManager.CreateGeometryNode());
                int nGeomEnv = visualizationObject.AddChild(SceneManager.CreateGeometryNode());

                visualizationObject.GetChild(0).Material = SceneManager.LoadMaterial("BLUE_METAL");
                visualizationObject.GetChild(1).Material = SceneManager.LoadMaterial("Terrain_Border");
            }

            IGeometryNode visuMesh = visualizationObject.GetChild(0) as IGeometryNode;
            IGeometryNode visuEnv = visualizationObject.GetChild(1) as IGeometryNode;

            if (visuMesh != null)
            {
                visuMesh.ClearGeometry();
            }

            if (visuEnv != null)
            {
                visuEnv.ClearGeometry();
            }

            // This must match the grid size used in ConstructSolidGeometry, where heightPoints
            // holds segs * segs points stored row by row at i * segs + j.
            int segs = props.Segments * 3;
            double Z = TerrainTopLevel;

            // add points to the visual representation...
            foreach (CyMath.Geo3D.VertexTriangle3 t in TerrainMath.DelauneyTriangulate(heightPoints))
            {
                if (visuMesh != null)
                {
                    visuMesh.AddVertex(t.p1);
                    visuMesh.AddVertex(t.p2);
                    visuMesh.AddVertex(t.p3);

                    visuMesh.AddFace();
                }
            }

            for (int i = 0; i < (segs - 1); i++)
            {
                for (int j = 0; j < (segs - 1); j++)
                {
                    Vector3 p0 = heightPoints[i * segs + j].Position;
                    Vector3 p1 = heightPoints[(i + 1) * segs + j].Position;
                    Vector3 p2 = heightPoints[(i + 1) * segs + j + 1].Position;
                    Vector3 p3 = heightPoints[i * segs + j + 1].Position;

                    if (visuEnv != null)
                    {
                        // The footprint quads are drawn flat at terrain top level Z with a
                        // downward normal, using XY as texture coordinates.
                        visuEnv.AddVertex(p0.x, p0.y, Z, 0, 0, -1, p0.x, p0.y);
                        visuEnv.AddVertex(p3.x, p3.y, Z, 0, 0, -1, p3.x, p3.y);
                        visuEnv.AddVertex(p2.x, p2.y, Z, 0, 0, -1, p2.x, p2.y);
                        visuEnv.AddVertex(p1.x, p1.y, Z, 0, 0, -1, p1.x, p1.y);

                        visuEnv.AddFace();
                    }
                }
            }

            return visualizationObject;
        }

        /// <summary>
        /// Any cached scene node is dropped first so the next GetVisualizationObject call builds it
        /// from the new points.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            ClearSolidGeometry();

            if (visualizationObject != null)
            {
                DisposeVisualizationObject(true);
            }

            // If there are no properties, do nothing! ...
            TerrainFormBankProperties data = Props;

            if (data == null)
            {
                return;
            }

            double Z = TerrainTopLevel;

            double height     = data.Height;
            int segs          = data.Segments * 3;
            int itCount       = 0;
            // Horizontal run of each ramp, from height and slope in radians. Height 1.0 and 60
            // degrees give about 1.732, so with 13 segments each ramp step is about 0.133.
            double pathLength = data.Height * Math.Tan(data.Slope);
            double catZ       = data.Line.Length;

            // The longitudinal axis has three bands of Segments samples each: the rising ramp
            // before the line start, the flat crest along the line and the falling ramp past its
            // end. With Segments 13 that is 39 samples per axis and 1521 grid points.
            double[] catX     = new double[segs];
            double[] catY     = new double[segs];
            double catStart   = -pathLength;
            double catStep    = pathLength / data.Segments;

            double pathPos, catDist, catDistSqr, pp;

            // build the positions along the path and perpendicular to
            // the path with shifting
            for (int i = 0; i < data.Segments; ++i)
            {
                // calculate the distance (0.0 - 1.0)
                // to be used as the parameter for the lagrange polynomials...
                pathPos = (double)i / (data.Segments - 1);
                catX[itCount] = catStart + i * catStep;
                catY[itCount] = TerrainMath.LagrangeInterpolate(controlPoints, pathPos * 0.5);

                itCount++;
            }

            catStart = 0.0;
            catStep = catZ / data.Segments;

            for (int i = 0; i < data.Segments; ++i)
            {
                catX[itCount] = catStart + i * catStep;
                // Along the line itself the crest keeps its full height factor of 1.0.
                catY[itCount] = 1.0;

                itCount++;
            }

            catStart = catZ;
            catStep = pathLength / data.Segments;

            for (int i = 0; i < data.Segments; ++i)
            {
                double poss = (double)i / (data.Segments - 1);

                catX[itCount] = catStart + i * catStep;
                catY[itCount] = TerrainMath.LagrangeInterpolate(controlPoints, 0.5 + poss * 0.5);

                itCount++;
            }

            double[] pathX = new double[segs];
            double[] pathY = new double[segs];
            catDist = -pathLength;
            // Across the line the grid runs from -pathLength towards +pathLength in segs equal
            // steps, so the last sample sits one step short of +pathLength, and the full 0..1
            // profile gives the cross-section.
            catDistSqr = (2 * pathLength / segs);
            for (int i = 0; i <segs; i++)
            {
                pp = (double)i / (double)(segs - 1);

                pathX[i] = catDist + i * catDistSqr;
                pathY[i] = TerrainMath.LagrangeInterpolate(controlPoints, pp);
            }

            heightPoints = new Vertex3List(segs * segs);
            double heading  = data.Line.Angle;
            Vector2 worldPt = new Vector2();
            for (int i = 0; i < segs; ++i)
            {
                for (int j = 0; j < segs; ++j)
                {
                    worldPt.x = catX[i];
                    worldPt.y = pathX[j];

                    worldPt.Rotate(heading);

                    worldPt.Translate(data.Line.p1);

                    // Point height is the product of the longitudinal and cross profiles scaled by
                    // Height, raised onto the terrain top level, so it falls to Z wherever either
                    // profile is zero.
                    double hVal = (height * catY[i] * pathY[j]) + Z;

                    // Points are placed in the line's local frame, x along and y across it, then
                    // rotated by the line angle and moved to its start point.
                    int addres = heightPoints.Add(new Vertex3(worldPt.x, worldPt.y, hVal, worldPt.x, worldPt.y, 0, 0, 0));
                    // move the point by the object's current world transform matrix...
                    heightPoints[i*segs+j].Position.Transform(transformation.Matrix);
                }
            }

            // now build normals...
            for (int i = 0; i < (segs - 1); i++)
            {
                for (int j = 0; j < (segs - 1); j++)
                {
                    Vector3 center = heightPoints[i*segs+j].Position;
                    Vector3 top    = heightPoints[(i+1)*segs+j].Position;
                    Vector3 left   = heightPoints[i*segs+j+1].Position;

                    Vector3 edge1 = top - center;
                    Vector3 edge2 = left - center;

                    // Each cell's face normal is added to all four of its corners, so interior
                    // normals end up as sums that are normalised in the next loop.
                    Vector3 norm  = Vector3.CrossProduct(edge1, edge2);
                    double hk = norm.Normalize();

                    heightPoints[i*segs+j].Normal.Translate(norm);
                    heightPoints[(i+1)*segs+j].Normal.Translate(norm);
                    heightPoints[(i+1)*segs+j+1].Normal.Translate(norm);
                    heightPoints[i*segs+j+1].Normal.Translate(norm);
                }
            }

            // Now lazyily set the normals to be straight up on the edges...
            for (int i = 0; i < segs; ++i)
            {
                for (int j = 0; j < segs; ++j)
                {
                    // Border points get a straight-up normal so the embankment edge shades like
                    // flat ground.
                    if (i == 0 || i == segs-1 ||
                        j == 0 || j == segs-1)
                    {
                        heightPoints[i*segs+j].Normal.SetValues(0, 0, 1);
                    }

                    double hj = heightPoints[i*segs+j].Normal.Normalize();
                }
            }
        }

        /// <summary>
        /// Override of the event that fires when references have been constructed to other objects
        /// or when there is a change to an object being referenced...
        /// </summary>
        public override void OnReconstructReferences()
        {
            // Do the normal processing...
            base.OnReconstructReferences();
        }

        public override void OnReconstructSolidGeometry()
        {
            // Construct the solid 3D shape...
            base.OnReconstructSolidGeometry();
            ConstructSolidGeometry();
        }

        public override Vertex3List HeightPoints
        {
            get { return heightPoints; }
        }

        public override TerrainOp CombineMode
        {
            get { return this.Props.CombineMode; }
        }

        /// <summary>
        /// The clip area is the convex hull of all grid points; it needs heightPoints to be built.
        /// </summary>
        public override Poly2 GetClipPoly()
        {
            Vector2List clipPts = new Vector2List();

            foreach (Vertex3 v3 in heightPoints)
            {
                clipPts.Add(new Vector2(v3.Position.x, v3.Position.y));
            }

            return Poly2.ConvexHull(clipPts);
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Props is null until properties of this type have been registered with objectProps.
        /// </summary>
        public TerrainFormBankProperties Props
        {
            get { return (objectProps.GetTypedObject(typeof(TerrainFormBankProperties)) as TerrainFormBankProperties); }
        }

		#endregion 

		#region ISerializable interface implementation
		[System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter=true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
		}
		#endregion
	}
}
