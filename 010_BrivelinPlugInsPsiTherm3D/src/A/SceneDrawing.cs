/*
 * Draws construction elements into a 3D scene graph and inserts their visible surfaces into 2D
 * views. AddSolidLines is the core step: it turns each solid's face contours into closed loops of
 * colored 3D lines. RedrawOutlines, ApplyRepresentationMode, SetTransparency and
 * ReplaceWithOutlines use it to set outline color and material transparency on a scene node's
 * children. They pair child i with element.Solids[i] by position, and they also write to
 * element.VisualizationMaterials[0]. The Create*Node methods build face geometry from mesh
 * surfaces or solids, and each returns an empty geometry node when an exception occurs.
 * ApplyRepresentationMode and SetupFilledMaterial read the active detail from PsiTherm3D, so their
 * results depend on which detail is current when they are called.
 */
namespace A
{
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CySolid;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Collections;
    using Brivelin.MeltaBex;
    using Brivelin.MeltaBex.Collections;
    using Brivelin.MeltaBex.Public;
    using Brivelin.PlugIns.PsiTherm3D;
    using Brivelin.PlugIns.PsiTherm3D.Elements3D;
    using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
    using Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection;
    using Brivelin.PlugIns.PsiTherm3D.Mesh;
    using DortaRo.Elements;
    using System;
    using System.Collections.Generic;
    using System.Drawing;


    /// <summary>
    /// Only the static methods below do any work, and the instance created by the empty constructor
    /// carries no state.
    /// </summary>
    internal class SceneDrawing
    {
        public SceneDrawing()
        {
        }

        #region lines

        /// <summary>
        /// Converts the System.Drawing color to a Color4 and delegates to the Color4 overload, so
        /// both overloads draw the same lines.
        /// </summary>
        internal static void AddSolidLines(ISceneNode parentNode, Solid solid, Color color, float width, bool stayOnTop)
        {
            SceneDrawing.AddSolidLines(parentNode, solid, new Color4(color), width, stayOnTop);
        }

        /// <summary>
        /// Appends one line per contour edge to parentNode.Lines3D and never clears the list, so a
        /// caller that redraws must clear it first.
        /// </summary>
        internal static void AddSolidLines(ISceneNode parentNode, Solid solid, Color4 color, float width, bool stayOnTop)
        {
            // Each face polygon may hold several contours, and every contour is drawn as its own
            // closed loop.
            foreach (Poly3Ex poly in solid.FacesPolys())
            {
                // Faces without any contour are skipped, so they add no lines.
                if (poly.Contours.Count >= 1)
                {

                    foreach (Poly3 contour in poly.Contours)
                    {
                        Vector3 vector = null;
                        for (int j = 0; j < contour.Points.Count; j++)
                        {
                            // Every edge except the last runs to the next point, and the final
                            // index wraps back to point 0 to close the loop. A single-point
                            // contour therefore gives one zero-length line, and an empty contour
                            // gives none.
                            if (j < contour.Points.Count - 1)
                            {
                                vector = contour.Points[j + 1];
                            }
                            else
                            {
                                vector = contour.Points[0];
                            }
                            // A new ColoredLine3 is created for every edge, so lines never share
                            // an instance.
                            ColoredLine3 item = new ColoredLine3();
                            item.Color = color;
                            // The coordinates are copied into the line's own endpoints with
                            // CopyValuesFrom instead of being assigned by reference.
                            item.Line.p1.CopyValuesFrom(contour.Points[j]);
                            item.Line.p2.CopyValuesFrom(vector);
                            item.ParentNode = parentNode;
                            item.Width = width;
                            item.StayOnTop = stayOnTop;
                            // The index returned by Add is not used, and lines are appended in
                            // contour order.
                            int num2 = parentNode.Lines3D.Add(item);
                        }
                    }

                }
            }
        }

        #endregion

        #region linesBSP

        /// <summary>
        /// Rebuilds the outlines and material transparency of every child of sceneNode. Child j is
        /// paired with element.Solids[j]. Any exception is swallowed, so the node may be left with
        /// only some children updated.
        /// </summary>
        internal static void RedrawOutlines(BConstructionalElement element, ISceneNode sceneNode)
        {
            try
            {
                // Only an INcElement flagged as wireframe takes this branch, and every other
                // element goes to the else branch.
                if ((element is INcElement) && (((INcElement)element).IsWireFrame))
                {
                    // The element's first visualization material gets transparency 1, the same
                    // value given to each child's material below.
                    element.VisualizationMaterials[0].Transparency = 1;

                    // The first pass changes only transparency. The second pass below redraws the
                    // lines.
                    for (int j = 0; j < sceneNode.ChildCount; j++)
                    {
                        ISceneNode node2 = sceneNode.GetChild(j);

                        if (!(node2 == null))
                        {
                            node2.Transparent = false;

                            if (node2.Material != null)
                            {
                                node2.Material.Transparency = 1;
                            }
                        }
                    }


                    // Children with a higher index than the last solid keep no lines, because they
                    // are cleared and nothing is added back.
                    for (int j = 0; j < sceneNode.ChildCount; j++)
                    {
                        ISceneNode node2 = sceneNode.GetChild(j);

                        if (!(node2 == null))
                        {
                            // Existing lines are cleared first because SceneDrawing.AddSolidLines only
                            // appends, and a repeated call would otherwise stack duplicate
                            // outlines.
                            node2.Lines3D.Clear();

                            // The index check pairs child j with Solids[j], so having fewer solids
                            // than children does not go out of range.
                            if (j < element.Solids.Count)
                            {
                                // FromArgb with three arguments gives full-alpha pure red, drawn 2
                                // units wide and not kept on top.
                                SceneDrawing.AddSolidLines(node2, element.Solids[j], Color.FromArgb(255, 0, 0), 2f, false);
                            }
                        }
                    }
                }
                else
                {
                    // In the non-wireframe case, the first material and every child material get
                    // transparency 0.
                    element.VisualizationMaterials[0].Transparency = 0;

                    for (int i = 0; i < sceneNode.ChildCount; i++)
                    {
                        ISceneNode node3 = sceneNode.GetChild(i);

                        if (node3 != null)
                        {
                            node3.Transparent = false;

                            if (node3.Material != null)
                            {
                                node3.Material.Transparency = 0;
                            }
                        }
                    }

                    // The outline color depends only on TransparentVisualization: red when it is
                    // set, black otherwise. The width is 2 in both cases.
                    if (element.TransparentVisualization)
                    {
                        for (int i = 0; i < sceneNode.ChildCount; i++)
                        {
                            ISceneNode node4 = sceneNode.GetChild(i);

                            if (!(node4 == null))
                            {
                                node4.Lines3D.Clear();

                                if (i < element.Solids.Count)
                                {
                                    // As in the wireframe branch, lines are cleared and rebuilt
                                    // only for children that have a matching solid.
                                    SceneDrawing.AddSolidLines(node4, element.Solids[i], Color.Red, 2f, false);
                                }
                            }
                        }
                    }
                    else
                    {
                        for (int i = 0; i < sceneNode.ChildCount; i++)
                        {
                            ISceneNode node5 = sceneNode.GetChild(i);

                            if (!(node5 == null))
                            {
                                node5.Lines3D.Clear();

                                if (i < element.Solids.Count)
                                {
                                    // Black outlines are used for elements without transparent
                                    // visualization.
                                    SceneDrawing.AddSolidLines(node5, element.Solids[i], Color.Black, 2f, false);
                                }
                            }
                        }
                    }

                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Returns true only when the element is an INcElement with IsWireFrame set. In that case
        /// it replaces the node's content with red outlines of all solids. Returns false for every
        /// other element and when an exception occurs.
        /// </summary>
        internal static bool TryDrawWireframe(BConstructionalElement element, ISceneNode sceneNode)
        {
            try
            {
                if (element is INcElement)
                {
                    if (((INcElement)element).IsWireFrame)
                    {
                        element.VisualizationMaterials[0].Transparency = 1;

                        ISceneNode node1 = sceneNode;

                        // The children are removed, and the outline lines are then added to
                        // sceneNode itself rather than to a child.
                        node1.RemoveChildren();

                        for (int i = 0; i < element.Solids.Count; i++)
                        {
                            // Every solid is appended to the same node's Lines3D, so all outlines
                            // end up in one list.
                            SceneDrawing.AddSolidLines(node1, element.Solids[i], Color.Red, 2f, false);
                        }

                        // Returning true tells ApplyRepresentationMode that the element was
                        // handled and that it must not apply other settings.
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
        /// Sets the outline and transparency of an element from the detail's representation mode.
        /// Wireframe elements are handled by TryDrawWireframe and return early. If there is no current detail or
        /// it has no properties, nothing changes.
        /// </summary>
        internal static void ApplyRepresentationMode(BConstructionalElement element, SuperElement3DProperties superProps, ISceneNode sceneNode)
        {
            try
            {
                // The wireframe check runs first, and a true result ends the method before the
                // representation mode is read.
                if (SceneDrawing.TryDrawWireframe(element, sceneNode))
                {
                    return;
                }

                // The mode comes from whichever detail is currently active, not from the element's
                // own ParentDetail.
                PsiDetail3DElement detail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();

                if (!(detail3DElement == null))
                {
                    PsiDetail3DProperties detailProps = detail3DElement.DetailProps;

                    if (!(detailProps == null))
                    {
                        // When collision solids are drawn and exist, only
                        // replacementRepresentation is treated differently: it gets 0.8, and every
                        // other mode gets 1.0.
                        if (detailProps.DrawCollisionSolids && detail3DElement.CollisionSolids.Count > 0)
                        {
                            // Each SetTransparency call here passes black as both fill and line
                            // color with line width 1. Lines are only added to children whose line
                            // list is empty.
                            switch (detailProps.RepMode)
                            {
                                case eDrawingElementRepresentationMode.replacementRepresentation:
                                    {
                                        SceneDrawing.SetTransparency(element, sceneNode, Color.Black, 0.8);
                                    }
                                    break;

                                default:
                                    {
                                        SceneDrawing.SetTransparency(element, sceneNode, Color.Black, 1.0);
                                    }
                                    break;
                            }
                        }
                        else
                        {
                            // Without collision solids, the transparency depends on the mode and,
                            // for some modes, on extra detail flags.
                            switch (detailProps.RepMode)
                            {
                                case eDrawingElementRepresentationMode.boundarys:
                                case eDrawingElementRepresentationMode.adiabat:
                                    {
                                        SceneDrawing.SetTransparency(element, sceneNode, Color.Black, 1.0);
                                    }
                                    break;

                                // With only outlines shown, transparency is 0.5 (the two-argument
                                // overload's default), or 0.85 when U-value area elements are
                                // drawn too.
                                case eDrawingElementRepresentationMode.onlyOutline:
                                    {
                                        if (!detailProps.DrawUValueAreaElements)
                                        {
                                            SceneDrawing.SetTransparency(element, sceneNode, Color.Black);
                                        }
                                        else
                                        {
                                            SceneDrawing.SetTransparency(element, sceneNode, Color.Black, 0.85);
                                        }
                                    }
                                    break;

                                // All other modes draw holes at 0.5 with black outlines, and draw
                                // ordinary elements opaque with no outlines.
                                default:
                                    {
                                        if (superProps.IsHole)
                                        {
                                            SceneDrawing.SetTransparency(element, sceneNode, Color.Black);
                                        }
                                        else
                                        {
                                            // Non-hole elements get material transparency 0, and
                                            // their lines are cleared so no outline remains.
                                            for (int i = 0; i < sceneNode.ChildCount; i++)
                                            {
                                                ISceneNode node2 = sceneNode.GetChild(i);

                                                if (!(node2 == null))
                                                {
                                                    node2.Transparent = false;

                                                    if (node2.Material != null)
                                                    {
                                                        node2.Material.Transparency = 0;
                                                    }

                                                    node2.Lines3D.Clear();
                                                }
                                            }
                                        }
                                    }
                                    break;
                            }

                        }
                    }
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Builds a geometry node from the boundary surfaces of a super element's mesh, with each
        /// face shrunk toward its centroid so that neighbouring faces show gaps. Every face goes
        /// into the first geometry node. If there are several materials, the result is a group
        /// holding one node per material, and the nodes after the first stay empty. An exception
        /// gives a new empty geometry node.
        /// </summary>
        internal static ISceneNode CreateMeshFacesNode(ISuperElement3D superElement, IMaterialList materials)
        {
            try
            {
                ISceneNode result = SceneManager.CreateGeometryNode();

                // A null or empty material list is replaced by a new list with one base material,
                // so index 0 exists below.
                if (materials == null || materials.Count <= 0)
                {
                    materials = new MaterialList();

                    int num1 = materials.Add(SceneManager.CreateBaseMaterial());
                }

                // The first material is changed in place: it becomes opaque and one-sided, and
                // every geometry node shares it.
                IMaterial material = materials[0];

                material.Transparency = 0;
                material.TwoSided = false;
                // Each node still gets its own SolidMaterialIndex equal to its position, even
                // though all of them point to the same material.
                IGeometryNode[] geometryNodes = new IGeometryNode[materials.Count];

                for (int i = 0; i < materials.Count; i++)
                {
                    geometryNodes[i] = SceneManager.CreateGeometryNode();
                    geometryNodes[i].Material = material;
                    geometryNodes[i].SolidMaterialIndex = i;
                }

                // Every vertex and face below is written into this first node only.
                IGeometryNode node2 = geometryNodes[0];
                MacroMesh dataMacroMesh = superElement.ParentDetail.DataMacroMesh;

                int num2 = 0;

                foreach (MacroBaseEle ele in superElement.MeshMacroEleList)
                {
                    foreach (MacroSolidSurface surface in ele.GetBoundarySurfaces())
                    {
                        // After 100000 surfaces, the break ends the inner loop at once, for this
                        // element and for each later one. No further faces are added, while the
                        // outer loop still runs over the remaining elements.
                        if (++num2 > 100000)
                        {
                            break;
                        }

                        // Only surfaces whose type has the lowest bit set are drawn, and the
                        // others are skipped.
                        if (!((surface.type & 1) == 0))
                        {
                            Plane plane = surface.GetPlane(dataMacroMesh);

                            if (!(plane == null))
                            {
                                // The inverse plane matrix maps mesh points into the plane's 2D
                                // coordinates, so the face can be shrunk as a flat polygon.
                                Matrix34 matrix1 = plane.CreateInverseMatrix().GetMatrix34();
                                Poly2 poly2 = new Poly2();

                                foreach (int num3 in surface.indexList)
                                {
                                    int num4 = poly2.Points.Add(matrix1.MultPointUV(dataMacroMesh.coords[num3].coord));
                                }

                                // Shrinking is done around the centroid. For example, with
                                // centroid (5,5) the point (15,5) moves to (10,0), is scaled to
                                // (9,0) and moves back to (14,5), which is 10% closer to the
                                // centroid.
                                Vector2 vector1 = poly2.GetCentroid();

                                poly2.Translate(-vector1.x, -vector1.y);
                                poly2.Scale(0.9, 0.9);
                                poly2.Translate(vector1.x, vector1.y);
                                // After inversion the matrix maps plane coordinates back to mesh
                                // space, so each shrunk 2D point becomes a 3D vertex at height 0
                                // in the plane.
                                matrix1.Invert();

                                foreach (Vector2 vector2 in poly2.Points)
                                {
                                    // The 2D plane coordinates also serve as the vertex's texture
                                    // coordinates.
                                    node2.AddVertex(matrix1.MultPoint(vector2.x, vector2.y, 0), vector2);
                                }

                                node2.AddFace();
                            }
                            else
                            {
                                // A surface with no plane is drawn unshrunk from its raw mesh
                                // coordinates, and x and y are used as texture coordinates.
                                foreach (int i in surface.indexList)
                                {
                                    Vector3 vector3 = dataMacroMesh.coords[i].coord;
                                    node2.AddVertex(vector3.x, vector3.y, vector3.z, vector3.x, vector3.y);
                                }

                                node2.AddFace();
                            }
                        }
                    }
                }


                // With one material the filled node is returned directly. Otherwise a group node
                // holds all the geometry nodes in material order.
                if (geometryNodes.Length == 1)
                {
                    result = geometryNodes[0];
                }
                else
                {
                    result = SceneManager.CreateGroupNode();

                    for (int i = 0; i < materials.Count; i++)
                    {
                        if (geometryNodes[i] != null)
                        {
                            result.AddChild(geometryNodes[i]);
                        }
                    }
                }

                return result;
            }
            catch
            {
                // On any exception the caller gets a new empty geometry node instead of a partial
                // one.
                return SceneManager.CreateGeometryNode();
            }

        }
        /// <summary>
        /// Shows an element's mesh on sceneNode, either as black element lines or, when
        /// showPointsOnEdges is set, as faces or bound-face lines with a marker at each
        /// point-on-edge. Returns true whenever the element is an ISuperElement3D with at least one
        /// mesh macro element, even if sceneNode has no usable child. Returns false otherwise.
        /// </summary>
        private static bool DrawMeshLines(BConstructionalElement element, ISceneNode sceneNode, bool showPointsOnEdges, bool boundFaces)
        {
            ISuperElement3D superElement3D2 = element as ISuperElement3D;

            // Elements that are not super elements, or that have no mesh list, leave sceneNode
            // untouched and return false.
            if (superElement3D2 != null && superElement3D2.MeshMacroEleList != null)
            {
                if (superElement3D2.MeshMacroEleList.Count > 0)
                {
                    ISceneNode node3 = null;

                    // Every non-null child is set to transparency 0.8 with its lines cleared. The
                    // first non-null child becomes the node that receives the mesh lines.
                    for (int i = 0; i < sceneNode.ChildCount; i++)
                    {
                        ISceneNode node4 = sceneNode.GetChild(i);

                        if (!(node4 == null))
                        {
                            // Only the first non-null child is kept as the target, and later
                            // children are only reset.
                            if (node3 == null)
                            {
                                node3 = node4;
                            }

                            node4.Transparent = false;

                            if (node4.Material != null)
                            {
                                node4.Material.Transparency = 0.8;
                            }

                            node4.Lines3D.Clear();
                        }
                    }

                    // With no non-null child there is no target, so nothing is drawn, but the
                    // method still returns true below.
                    if (node3 != null)
                    {
                        Color4 color5 = new Color4(Color.Black);
                        Color4 color6 = new Color4(Color.HotPink);
                        Color4 color7 = new Color4(Color.YellowGreen);

                        // Without point markers, each macro element adds its black lines through
                        // GetColorLines, and no faces or markers are drawn.
                        if (!showPointsOnEdges)
                        {
                            foreach (MacroBaseEle current3 in superElement3D2.MeshMacroEleList)
                            {
                                current3.GetColorLines(node3, color5);
                            }
                        }
                        else
                        {
                            // When boundFaces is false, all children are replaced by the
                            // shrunk-face node, and the marker lines below are drawn into that
                            // node.
                            if (!boundFaces)
                            {
                                ISceneNode node5 = SceneDrawing.CreateMeshFacesNode(superElement3D2, element.VisualizationMaterials);

                                // When CreateMeshFacesNode returns a node, it replaces all
                                // children. That new node keeps the opaque material set inside
                                // CreateMeshFacesNode, not the 0.8 applied above.
                                if (node5 != null)
                                {
                                    sceneNode.RemoveChildren();
                                    sceneNode.AddChild(node5);
                                    node3 = node5;
                                }
                            }
                            else
                            {
                                // With boundFaces set, the existing children stay, and the
                                // bound-face lines are drawn in black into the first child.
                                foreach (MacroBaseEle current7 in superElement3D2.MeshMacroEleList)
                                {
                                    current7.GetColorLinesOfBoundFaces(boundFaces, node3, color5);
                                }
                            }

                            // Markers are drawn in both branches, into whichever node is now the
                            // target.
                            List<MeshSuperElement> list2 = superElement3D2.MeshRefList;

                            if (list2 != null)
                            {
                                // Half the size of each marker, so every marker spans 0.004 along
                                // each axis around its point.
                                double num = 0.0020;

                                foreach (MeshSuperElement current5 in list2)
                                {
                                    if (current5.PointOnEdgeList != null)
                                    {
                                        foreach (Vector3 current6 in current5.PointOnEdgeList)
                                        {
                                            // The first two pink lines are diagonals through the
                                            // point. For the point (1,1,1) the first runs from
                                            // (0.998,0.998,0.998) to (1.002,1.002,1.002), and the
                                            // second from (0.998,1.002,0.998) to
                                            // (1.002,0.998,1.002).
                                            ColoredLine3 coloredLine = new ColoredLine3();
                                            coloredLine.Color = color6;
                                            coloredLine.Line.p1 = current6 - new Vector3(num, num, num);
                                            coloredLine.Line.p2 = current6 + new Vector3(num, num, num);
                                            coloredLine.ParentNode = node3;

                                            int num2 = node3.Lines3D.Add(coloredLine);

                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color6;
                                            coloredLine.Line.p1 = current6 - new Vector3(num, -num, num);
                                            coloredLine.Line.p2 = current6 + new Vector3(num, -num, num);
                                            coloredLine.ParentNode = node3;

                                            int num3 = node3.Lines3D.Add(coloredLine);

                                            // The third pink line runs along z only, from z-0.002
                                            // to z+0.002.
                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color6;
                                            coloredLine.Line.p1 = current6 - new Vector3(0.0, 0.0, num);
                                            coloredLine.Line.p2 = current6 + new Vector3(0.0, 0.0, num);
                                            coloredLine.ParentNode = node3;

                                            int num4 = node3.Lines3D.Add(coloredLine);

                                            // The next four yellow-green lines trace a square at
                                            // z-0.002, corner to corner: (-,-), (+,-), (+,+),
                                            // (-,+) and back.
                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(-num, -num, -num);
                                            coloredLine.Line.p2 = current6 + new Vector3(+num, -num, -num);
                                            coloredLine.ParentNode = node3;
                                            node3.Lines3D.Add(coloredLine);


                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(+num, -num, -num);
                                            coloredLine.Line.p2 = current6 + new Vector3(+num, +num, -num);
                                            coloredLine.ParentNode = node3;

                                            int num5 = node3.Lines3D.Add(coloredLine);

                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(+num, +num, -num);
                                            coloredLine.Line.p2 = current6 + new Vector3(-num, +num, -num);
                                            coloredLine.ParentNode = node3;
                                            node3.Lines3D.Add(coloredLine);

                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(-num, +num, -num);
                                            coloredLine.Line.p2 = current6 + new Vector3(-num, -num, -num);
                                            coloredLine.ParentNode = node3;

                                            int num6 = node3.Lines3D.Add(coloredLine);

                                            // These four lines repeat the square at z+0.002. The
                                            // eight lines outline the top and bottom of a small
                                            // box, with no vertical edges.
                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(-num, -num, +num);
                                            coloredLine.Line.p2 = current6 + new Vector3(+num, -num, +num);
                                            coloredLine.ParentNode = node3;

                                            int num7 = node3.Lines3D.Add(coloredLine);

                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(+num, -num, +num);
                                            coloredLine.Line.p2 = current6 + new Vector3(+num, +num, +num);
                                            coloredLine.ParentNode = node3;

                                            int num8 = node3.Lines3D.Add(coloredLine);

                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(+num, +num, +num);
                                            coloredLine.Line.p2 = current6 + new Vector3(-num, +num, +num);
                                            coloredLine.ParentNode = node3;
                                            node3.Lines3D.Add(coloredLine);

                                            coloredLine = new ColoredLine3();
                                            coloredLine.Color = color7;
                                            coloredLine.Line.p1 = current6 + new Vector3(-num, +num, +num);
                                            coloredLine.Line.p2 = current6 + new Vector3(-num, -num, +num);
                                            coloredLine.ParentNode = node3;


                                            int num9 = node3.Lines3D.Add(coloredLine);
                                        }
                                    }
                                }
                            }

                        }
                    }
                    // True means the element had mesh elements to process, whether or not a target
                    // node was found.
                    return true;
                }
            }

            // Reached when the element is not a super element or its mesh list is null or empty.
            return false;
        }


        /// <summary>
        /// Uses the default transparency of 0.5 and the same color for fill and lines.
        /// </summary>
        internal static void SetTransparency(BConstructionalElement element, ISceneNode sceneNode, Color color)
        {
            SceneDrawing.SetTransparency(element, sceneNode, color, 0.5);
        }
        /// <summary>
        /// Passes one color for both fill and lines and a line width of 1.
        /// </summary>
        internal static void SetTransparency(BConstructionalElement element, ISceneNode sceneNode, Color color, double transparency)
        {
            SceneDrawing.SetTransparency(element, sceneNode, color, color, 1f, transparency);
        }
        /// <summary>
        /// Sets the given material transparency on each child and adds outlines only to children
        /// whose line list is empty. Repeated calls therefore change the transparency but never
        /// stack duplicate lines. Child i is paired with element.Solids[i].
        /// </summary>
        internal static void SetTransparency(BConstructionalElement element, ISceneNode sceneNode, Color fillColor, Color lineColor, float width, double transparency)
        {
            // A node with no children gets one empty geometry node, so the loop has at least one
            // child to give the outline lines to.
            if (sceneNode.ChildCount < 1)
            {
                ISceneNode node = SceneManager.CreateGeometryNode();
                int num = sceneNode.AddChild(node);
            }

            // Each child's Transparent flag is set to false, and only the material's transparency
            // value changes.
            for (int i = 0; i < sceneNode.ChildCount; i++)
            {
                ISceneNode node2 = sceneNode.GetChild(i);

                if (node2 != null)
                {
                    node2.Transparent = false;
                    if (node2.Material != null)
                    {
                        node2.Material.Transparency = transparency;
                    }

                    // Existing lines, in any color, are kept as they are. To change outline color
                    // or width, a caller must clear Lines3D first.
                    if (node2.Lines3D.Count < 1)
                    {
                        try
                        {
                            // The try around each child means that an exception from one solid
                            // skips only that child's outlines.
                            if (i < element.Solids.Count)
                            {
                                SceneDrawing.AddSolidLines(node2, element.Solids[i], lineColor, width, false);
                            }
                        }
                        catch
                        {
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Replaces all content of sceneNode with one geometry node holding the outlines of every
        /// solid, in the given color, width and on-top setting.
        /// </summary>
        internal static void ReplaceWithOutlines(BConstructionalElement element, ISceneNode sceneNode, Color color, float width, bool stayOnTop)
        {
            // Old children are dropped first, so the result depends only on element.Solids.
            sceneNode.RemoveChildren();

            ISceneNode node = SceneManager.CreateGeometryNode();

            int num1 = sceneNode.AddChild(node);

            // All solids share the single new node instead of the one-child-per-solid pairing used
            // elsewhere.
            for (int i = 0; i < element.Solids.Count; i++)
            {
                SceneDrawing.AddSolidLines(node, element.Solids[i], color, width, stayOnTop);
            }

        }

        #endregion

        #region drawEmpod

        /// <summary>
        /// Prepares the element's first visualization material for filled drawing and returns
        /// whether the element should be drawn filled. Returns false for holes when hole drawing is
        /// off, and for boundary mode. Returns true when there is no active detail, when the detail
        /// has no properties, or when an exception occurs.
        /// </summary>
        internal static bool SetupFilledMaterial(BConstructionalElement element, SuperElement3DProperties superProps)
        {
            try
            {
                bool flag = true;

                PsiDetail3DElement detail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();

                if (!(detail3DElement == null))
                {
                    PsiDetail3DProperties detailProps = detail3DElement.DetailProps;

                    if (!(detailProps == null))
                    {
                        // The hole check comes first, so a hidden hole returns false before the
                        // material is touched.
                        if (superProps.IsHole)
                        {
                            if (!detail3DElement.DetailProps.DrawHoleElements)
                            {
                                return false;
                            }
                        }

                        eDrawingElementRepresentationMode eDrawingElementRepresentationMode =
                            detailProps.RepMode;

                        // Boundary mode leaves the material unchanged and returns false. Every
                        // other mode sets the fill material.
                        if (eDrawingElementRepresentationMode != eDrawingElementRepresentationMode.boundarys)
                        {
                            FillProperties fillProps = superProps.FillProps;
                            IMaterial material =
                                element.VisualizationMaterials[0];

                            // Ordinary elements use their fill color, and holes are always shown
                            // in blue.
                            if (!superProps.IsHole)
                            {
                                material.BaseColor = new Color4(fillProps.FillColor);
                            }
                            else
                            {
                                material.BaseColor = new Color4(Color.Blue);
                            }

                            // High diffuse, no specular and no texture give a flat, untextured
                            // fill in the chosen color.
                            material.DiffuseIntensity = 0.9;
                            material.SpecularIntensity = 0;
                            material.BaseTexture = null;
                        }
                        else
                        {
                            flag = false;
                        }
                    }
                }

                return flag;
            }
            catch
            {
                // A failure defaults to true, so the element is still drawn.
                return true;
            }
        }
        /// <summary>
        /// Builds a geometry node from the faces of the given macro elements, optionally scaled.
        /// Each face goes into the first geometry node, and each extra material gets its own node
        /// under a group. Each element reads coordinates from its own parent detail's mesh. An
        /// exception gives a new empty geometry node.
        /// </summary>
        internal static ISceneNode CreateElementsNode(IMaterialList materials, BaseList<MacroBaseEle> elements, double scale)
        {
            try
            {
                ISceneNode result = SceneManager.CreateGeometryNode();

                // As in the other builders, a missing or empty material list becomes one base
                // material, so geometryNodes[0] always exists.
                if (materials == null || materials.Count <= 0)
                {
                    materials = new MaterialList();
                    materials.Add(SceneManager.CreateBaseMaterial());
                }

                // Unlike CreateMeshFacesNode, each node here gets its own material from the list
                // rather than the first one shared.
                IGeometryNode[] geometryNodes = new IGeometryNode[materials.Count];

                for (int i = 0; i < materials.Count; i++)
                {
                    geometryNodes[i] = SceneManager.CreateGeometryNode();
                    geometryNodes[i].Material = materials[i];
                    geometryNodes[i].SolidMaterialIndex = i;
                }

                IGeometryNode node1 = geometryNodes[0];

                // A scale within 0.0001 of 1 counts as unscaled, so raw mesh coordinates are used
                // with no matrix work.
                if (Math.Abs(scale - 1.0) < 0.00010)
                {
                    int j = 0;

                    foreach (MacroBaseEle current in elements)
                    {
                        // At most 100000 elements are drawn. The counter is checked before an
                        // element is used, so the 100001st element ends the loop.
                        if (++j > 100000)
                        {
                            break;
                        }

                        // The mesh comes from each element's parent detail, so elements from
                        // different details can be mixed in one list.
                        MacroMesh dataMacroMesh = current.parent.ParentDetail.DataMacroMesh;

                        foreach (MacroSolidSurface current2 in current.GetFaces())
                        {
                            foreach (int current3 in current2.indexList)
                            {
                                Vector3 coord = dataMacroMesh.coords[current3].coord;
                                node1.AddVertex(coord.x, coord.y, coord.z, coord.x, coord.y);
                            }

                            node1.AddFace();
                        }
                    }
                }
                else
                {
                    int num = 0;

                    foreach (MacroBaseEle current4 in elements)
                    {
                        if (++num > 100000)
                        {
                            break;
                        }

                        MacroMesh dataMacroMesh2 = current4.parent.ParentDetail.DataMacroMesh;
                        MacroSolidSurface[] faces = current4.GetFaces();
                        // The centre is computed from the element's own faces, so each element is
                        // scaled about its own point rather than a common one.
                        Vector3 vector = MacroBaseEle.CalcCenter(dataMacroMesh2, faces);
                        // The matrix combines a move by minus the centre, a uniform scale by the
                        // given factor and a move back by the centre.
                        Matrix34 matrix = Matrix34.Translation(-vector.x, -vector.y, -vector.z) *
                                          Matrix34.Scaling(scale, scale, scale) * Matrix34.Translation(vector.x, vector.y, vector.z);

                        foreach (MacroSolidSurface surface in faces)
                        {
                            if (num <= 1000000)
                            {
                                foreach (int num2 in surface.indexList)
                                {
                                    Vector3 coord2 = dataMacroMesh2.coords[num2].coord;
                                    Vector3 vector2 = matrix.MultPoint(coord2);
                                    node1.AddVertex(vector2.x, vector2.y, vector2.z, vector2.x, vector2.y);
                                }

                                node1.AddFace();
                            }
                            else
                            {
                                Poly3 poly = new Poly3();

                                foreach (int num3 in surface.indexList)
                                {
                                    int num4 =
                                        poly.Points.Add(matrix.MultPoint(dataMacroMesh2.coords[num3].coord));
                                }

                                {
                                    Triangle3List triangle3List = Tesselator.Tesselate(poly);

                                    if (triangle3List != null)
                                    {
                                        foreach (Triangle3 triangle in triangle3List)
                                        {
                                            node1.AddVertex(triangle.p1, new Vector2());
                                            node1.AddVertex(triangle.p2, new Vector2());
                                            node1.AddVertex(triangle.p3, new Vector2());
                                            node1.AddFace();
                                        }
                                    }

                                    node1.AddPolygon(poly);
                                }
                            }
                        }
                    }
                }

                // The node assembly is the same as in CreateMeshFacesNode: one material returns
                // the filled node itself, and more give a group of all nodes.
                if (geometryNodes.Length == 1)
                {
                    result = geometryNodes[0];
                }
                else
                {
                    result = SceneManager.CreateGroupNode();

                    for (int i = 0; i < materials.Count; i++)
                    {
                        if (geometryNodes[i] != null)
                        {
                            result.AddChild(geometryNodes[i]);
                        }
                    }

                }

                return result;
            }
            catch
            {
                return SceneManager.CreateGeometryNode();
            }
        }
        /// <summary>
        /// Builds a geometry node whose faces are the face contours of the given solids, optionally
        /// scaled per solid. A null or empty solid list gives an empty geometry node, and so does
        /// an exception.
        /// </summary>
        internal static ISceneNode CreateSolidsNode(IMaterialList materials, BaseList<Solid> solids, double scale)
        {
            try
            {
                ISceneNode result = SceneManager.CreateGeometryNode();

                // With no solids there is nothing to draw, so the fresh empty node is returned
                // before any material is created.
                if (solids == null)
                {
                    return result;
                }

                if (solids.Count < 1)
                {
                    return result;
                }

                if (result == null)
                {
                    result = SceneManager.CreateGeometryNode();
                }

                // The material fallback matches CreateElementsNode: one base material when the
                // list is null or empty.
                if (materials == null || materials.Count <= 0)
                {
                    materials = new MaterialList();

                    int i = materials.Add(SceneManager.CreateBaseMaterial());
                }

                // One geometry node is made per material, each keeping that material and its
                // index, and all faces go into the first.
                IGeometryNode[] geometryNodes = new IGeometryNode[materials.Count];

                for (int j = 0; j < materials.Count; j++)
                {
                    geometryNodes[j] = SceneManager.CreateGeometryNode();
                    geometryNodes[j].Material = materials[j];
                    geometryNodes[j].SolidMaterialIndex = j;
                }

                IGeometryNode node1 = geometryNodes[0];

                // Within 0.0001 of 1 the solids are drawn at their own coordinates. Otherwise each
                // solid is scaled about its centre of mass.
                if (Math.Abs(scale - 1.0) < 0.00010)
                {
                    int k = 0;

                    foreach (Solid current in solids)
                    {
                        if (++k > 100000)
                        {
                            break;
                        }

                        // Every contour of every face becomes one face. The contours are not
                        // combined, so a face with an inner contour gives separate faces for each
                        // loop.
                        foreach (Poly3Ex poly in current.FacesPolys())
                        {
                            foreach (Poly3 contour in poly.Contours)
                            {
                                foreach (Vector3 current2 in contour.Points)
                                {
                                    // The x and y coordinates are also used as texture
                                    // coordinates.
                                    node1.AddVertex(current2.x, current2.y, current2.z,
                                        current2.x, current2.y);
                                }

                                node1.AddFace();
                            }
                        }
                    }
                }
                else
                {
                    int l = 0;

                    foreach (Solid current3 in solids)
                    {
                        if (++l > 100000)
                        {
                            break;
                        }

                        // The scale centre is computed per solid, so solids keep their relative
                        // placement while each one changes size.
                        Vector3 vector = current3.CenterOfMass();
                        Matrix34 matrix =
                            Matrix34.Translation(-vector.x, -vector.y, -vector.z) * Matrix34.Scaling(scale, scale, scale) *
                            Matrix34.Translation(vector.x, vector.y, vector.z);

                        foreach (Poly3Ex poly in current3.FacesPolys())
                        {
                            foreach (Poly3 contour in poly.Contours)
                            {
                                foreach (Vector3 current4 in contour.Points)
                                {
                                    Vector3 vector2 = matrix.MultPoint(current4);
                                    node1.AddVertex(vector2.x, vector2.y, vector2.z, vector2.x, vector2.y);
                                }

                                node1.AddFace();
                            }
                        }
                    }
                }

                // As in the other builders, a single material returns the geometry node directly,
                // and several materials give a group node.
                if (geometryNodes.Length == 1)
                {
                    result = geometryNodes[0];
                }
                else
                {
                    result = SceneManager.CreateGroupNode();

                    for (int num2 = 0; num2 < materials.Count; num2++)
                    {
                        if (geometryNodes[num2] != null)
                        {
                            result.AddChild(geometryNodes[num2]);
                        }
                    }

                }

                return result;
            }
            catch
            {
                return SceneManager.CreateGeometryNode();
            }
        }
        /// <summary>
        /// Returns false and leaves sceneNode unchanged.
        /// </summary>
        internal static bool L(BConstructionalElement element, SuperElement3DProperties superProps, ref ISceneNode sceneNode)
        {
            return false;
        }


        /// <summary>
        /// Finds the 2D plot data for the view shown by viewMan. It returns the data from the first
        /// BView2D whose view's view manager equals viewMan, or null when none matches.
        /// </summary>
        internal static Plot2DElement FindPlot2DElement(ViewMan2D viewMan)
        {
            Plot2DElement result = null;

            // Every object in the document group is scanned in list order, and objects that are
            // not BView2D are skipped.
            foreach (object current in viewMan.ViewManDoc.DocumentGroup.BaseObjectList)
            {
                if (current is BView2D)
                {
                    BView2D bView2D = current as BView2D;

                    // Views without a View object are skipped, and the comparison uses Equals on
                    // the view manager.
                    if (!(bView2D.View == null) && (bView2D.View.ViewMap.ViewMan).Equals(viewMan))
                    {
                        result =
                            Plot2DElement.GetPlotData2DFromFoil(
                                (bView2D.View.ViewMap as ViewMap2D).
                                    ViewFoil);

                        break;
                    }
                }
            }

            // Null means no view in the group belongs to viewMan, and callers then fall back to
            // the detail's own settings.
            return result;
        }

        /// <summary>
        /// Returns true exactly when the super element's properties do not mark it as a hole.
        /// </summary>
        internal static bool IsNotHole(ISuperElement3D superElement, ViewMan2D viewMan)
        {
            if (superElement.SuperProps.IsHole)
            {
                return false;
            }

            return true;
        }

        #endregion

        #region drawViewMan2DEmpod

        /// <summary>
        /// Inserts filled polygons into viewMan for each of the element's visible surfaces that
        /// belong to that view, according to the representation mode. drawNothing is set to true
        /// only when the mode is nothing and at least one visible surface matches the view.
        /// </summary>
        internal static void InsertVisibleSurfaceFills(ISuperElement3D superElement, ViewMan2D viewMan, out bool drawNothing)
        {
            // drawNothing is assigned before anything can fail, so it is false after an early
            // return and can be read after an exception too.
            drawNothing = false;

            try
            {
                LineProperties lineProperties = new LineProperties();
                PsiDetail3DElement detail3DElement = superElement.ParentDetail;

                // Without a parent detail there are no properties to read, so the method returns
                // and drawNothing stays false.
                if (detail3DElement == null)
                {
                    return;
                }
                eDrawingElementRepresentationMode eDrawingElementRepresentationMode = eDrawingElementRepresentationMode.nothing;
                SuperElement3DProperties superProps = superElement.SuperProps;
                PsiDetail3DProperties detailProps = detail3DElement.DetailProps;

                BConstructionalElement bConstructionalElement = superElement as BConstructionalElement;

                // A plot element attached to this view overrides the detail's representation mode,
                // and the detail's mode is used only when no plot element is found.
                Plot2DElement plot2DElement = SceneDrawing.FindPlot2DElement(viewMan);

                if (plot2DElement != null)
                {
                    eDrawingElementRepresentationMode = plot2DElement.Plot2DProps.RepMode;
                }
                else
                {
                    eDrawingElementRepresentationMode = detailProps.RepMode;
                }

                // Only visible surfaces whose view manager has the same Guid as viewMan are
                // handled. Surfaces computed for other views are skipped.
                foreach (VisibleSurface current in superElement.VisibleSurfaces)
                {
                    if (current != null)
                    {
                        Guid viewManGuid = current.ViewMan2D.ViewManGuid;

                        if (viewManGuid.Equals(viewMan.ViewManGuid))
                        {
                            switch (eDrawingElementRepresentationMode)
                            {
                                // In nothing mode no polygon is inserted, and the caller learns
                                // this through drawNothing.
                                case eDrawingElementRepresentationMode.nothing:
                                    {
                                        drawNothing = true;
                                    }
                                    break;

                                // In outline-only mode no fill is inserted for the surface, and
                                // drawNothing stays unchanged.
                                case eDrawingElementRepresentationMode.onlyOutline:
                                    {
                                    }
                                    break;

                                // replacementRepresentation and every other mode insert the
                                // surface's contours filled with the element's fill properties.
                                case eDrawingElementRepresentationMode.replacementRepresentation:
                                default:
                                    {
                                        FillProperties fillProps = superProps.FillProps;

                                        // The line properties come from a fresh default
                                        // LineProperties. The flags make the inserted polygon
                                        // visible, deletable, visibility-controllable and flagged
                                        // as critical for regeneration.
                                        viewMan.InsertPoly3Ex(bConstructionalElement, current.Conturs, lineProperties,
                                                        fillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.CanBeDeleted |
                                                                   V2DObjectBehaviorFlags.IsRegenerationCritical |
                                                                   V2DObjectBehaviorFlags.CanBeVisibilityControlled);
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }

        #endregion
    }
}
