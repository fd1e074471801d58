/*
 * Draws scene nodes with OpenGL in several modes: a plain front mode, a plain back mode, outer and
 * inner front modes that draw filled surfaces and then dark edge lines over them, and a multi-pass
 * outer back mode. Each node method picks one material. It starts from the display list's material
 * or the default, then lets the selection, transparent or highlight material replace it, in that
 * order of precedence. It then draws the display list, adds the outline, 3D-line and normal
 * overlays, and recurses into the children. In the multi-pass modes each node method branches on
 * the value of UR. RenderOuterFrontSceneGraph and RenderInnerFrontSceneGraph set UR to 1, then 2,
 * then back to 0 around their RenderSceneGraph calls. The edge passes compare face normals with a
 * view vector, or with the vector held in lightDirection, to choose which edges to draw or to
 * extrude into quads.
 */
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Tao.OpenGl;

namespace Brivelin.MeltaBex
{
    partial class PerPixelFragmentCuller : RendererBase
    {
        /// <summary>
        /// Draws one node and then its subtree. A null node draws nothing, and a node whose display
        /// list is missing or has no faces or vertices still gets its overlays and children.
        /// </summary>
        void RenderFrontNode(ISceneNode node)
        {
            if (node == null)
            {
                return;
            }

            IDisplayList displayList = node.DisplayList;

            if (displayList != null)
            {
                if ((displayList.FaceCount > 0) && (displayList.VertexCount > 0))
                {
                    // A display list with no material falls back to SceneManager.DefaultMaterial,
                    // so material is never null when the checks below read it.
                    IMaterial material = displayList.Material;
                    if (material == null)
                    {
                        material = SceneManager.DefaultMaterial;
                    }

                    // The selection material takes over only in SelectionMode.Material. A node
                    // that is both selected and transparent gets the selection material, because
                    // the else-if chain stops at the first match.
                    if (SelectionMethod == SelectionMode.Material && node.IsSelected)
                    {
                        // SelectionMaterial is one object shared through SceneManager, so every
                        // selected node writes its own material's TwoSided value into it just
                        // before using it.
                        SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
                        material = SceneManager.SelectionMaterial;
                    }
                    else if (node.IsTransparent)
                    {
                        material = SceneManager.TransparentMaterial;
                    }
                    else if (node.IsHighlighted)
                    {
                        material = SceneManager.HighlightMaterial;
                    }

                    // A transparent material is handed to RenderTransparentNode instead of being
                    // drawn here, unless im is set. When im is set, the transparent material goes
                    // through the normal ApplyMaterial path instead.
                    if (material.HasTransparency && !im)
                    {
                        RenderTransparentNode(node);
                    }
                    else
                    {
                        // The material is set up before RenderDisplayList, and the third argument
                        // passes the node's texture transform matrix along with it.
                        ApplyMaterial(material, false, node.TextureTransform.Matrix);
                        RenderDisplayList(displayList);

                        // A ghost is a second draw of the same display list, shifted by an offset
                        // that has been carried into the node's local frame.
                        if (node.HasGhost)
                        {
                            // The shift v is GhostOffset taken through the node's inverse world
                            // matrix, after the [3,0], [3,1] and [3,2] entries of that matrix are
                            // set to zero.
                            Matrix4 m = new Matrix4(node.WorldTransform.InverseMatrix);
                            m[3, 1] = m[3, 2] = m[3, 0] = 0;
                            Vector3 v = node.GhostOffset.Transformed(m);
                            // The translation by -v is paired with the translation by +v after the
                            // draw, so the modelview matrix ends up where it started for the next
                            // node.
                            Gl.glTranslated(-v.x, -v.y, -v.z);
                            ApplyMaterial(material, true, node.TextureTransform.Matrix);
                            RenderDisplayList(displayList);
                            Gl.glTranslated(v.x, v.y, v.z);
                        }
                    }
                }
            }

            // Each overlay block turns off lighting, 2D texturing and blending before it draws.
            // Afterwards it sets the colour back to white and turns lighting on again, but
            // texturing and blending are left off.
            if (node.Selected && SelectionMethod == SelectionMode.Outline)
            {
                Gl.glDisable(Gl.GL_LIGHTING);
                Gl.glDisable(Gl.GL_TEXTURE_2D);
                Gl.glDisable(Gl.GL_BLEND);
                RenderOutline(node);
                // The colour is reset to white so that later nodes drawn through the plain path do
                // not pick up the overlay's colour.
                Gl.glColor3d(1.0, 1.0, 1.0);
                Gl.glEnable(Gl.GL_LIGHTING);
                ii = null;
            }

            // This block keeps the same state rule as the outline block above: lighting comes back
            // on, while texturing and blending stay off.
            if (node.HasLines3D)
            {
                Gl.glDisable(Gl.GL_LIGHTING);
                Gl.glDisable(Gl.GL_TEXTURE_2D);
                Gl.glDisable(Gl.GL_BLEND);
                RenderLines3D(node);
                Gl.glColor3d(1.0, 1.0, 1.0);
                Gl.glEnable(Gl.GL_LIGHTING);
                ii = null;
            }

            // Normals are drawn for every node whenever either flag is on, whether or not the node
            // has any faces.
            if (ShowVertexNormals || ShowFaceNormals)
            {
                Gl.glDisable(Gl.GL_LIGHTING);
                Gl.glDisable(Gl.GL_TEXTURE_2D);
                Gl.glDisable(Gl.GL_BLEND);
                RenderNormals(node, ShowVertexNormals, ShowFaceNormals);
                Gl.glColor3d(1.0, 1.0, 1.0);
                Gl.glEnable(Gl.GL_LIGHTING);
                ii = null;
            }

            // The children are visited last, after this node's own geometry and overlays have been
            // drawn.
            RenderChildren(node);
        }

        /// <summary>
        /// Sets flat shading before the graph is walked, so the front mode gives one shade per
        /// face.
        /// </summary>
        void RenderFrontSceneGraph(ISceneGraph sceneGraph)
        {
            Gl.glShadeModel(Gl.GL_FLAT);
            RenderSceneGraph(sceneGraph);
        }

        /// <summary>
        /// Follows the same steps as RenderFrontNode, except that the ghost block sits outside the
        /// else branch. Because of this, the ghost copy is drawn here even when the main draw went
        /// to RenderTransparentNode.
        /// </summary>
        void RenderBackNode(ISceneNode node)
        {
            if (node == null)
            {
                return;
            }

            IDisplayList displayList = node.DisplayList;

            if (displayList != null)
            {
                if ((displayList.FaceCount > 0) && (displayList.VertexCount > 0))
                {
                    IMaterial material = displayList.Material;
                    if (material == null)
                    {
                        material = SceneManager.DefaultMaterial;
                    }

                    if (SelectionMethod == SelectionMode.Material && node.IsSelected)
                    {
                        SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
                        material = SceneManager.SelectionMaterial;
                    }
                    else if (node.IsTransparent)
                    {
                        material = SceneManager.TransparentMaterial;
                    }
                    else if (node.IsHighlighted)
                    {
                        material = SceneManager.HighlightMaterial;
                    }

                    // A transparent material, when im is not set, is passed to
                    // RenderTransparentNode in the same way as in RenderFrontNode.
                    if (material.HasTransparency && !im)
                    {
                        RenderTransparentNode(node);
                    }
                    else
                    {
                        ApplyMaterial(material, false, node.TextureTransform.Matrix);
                        RenderDisplayList(displayList);
                    }

                    // The ghost draw uses the same inverse-matrix offset and the same paired
                    // translations as the ghost draw in RenderFrontNode.
                    if (node.HasGhost)
                    {
                        Matrix4 m = new Matrix4(node.WorldTransform.InverseMatrix);
                        m[3, 1] = m[3, 2] = m[3, 0] = 0;
                        Vector3 v = node.GhostOffset.Transformed(m);
                        Gl.glTranslated(-v.x, -v.y, -v.z);
                        ApplyMaterial(material, true, node.TextureTransform.Matrix);
                        RenderDisplayList(displayList);
                        Gl.glTranslated(v.x, v.y, v.z);
                    }
                }
            }

            if (node.Selected && SelectionMethod == SelectionMode.Outline)
            {
                Gl.glDisable(Gl.GL_LIGHTING);
                Gl.glDisable(Gl.GL_TEXTURE_2D);
                Gl.glDisable(Gl.GL_BLEND);
                RenderOutline(node);
                Gl.glColor3d(1.0, 1.0, 1.0);
                Gl.glEnable(Gl.GL_LIGHTING);
                ii = null;
            }

            if (node.HasLines3D)
            {
                Gl.glDisable(Gl.GL_LIGHTING);
                Gl.glDisable(Gl.GL_TEXTURE_2D);
                Gl.glDisable(Gl.GL_BLEND);
                RenderLines3D(node);
                Gl.glColor3d(1.0, 1.0, 1.0);
                Gl.glEnable(Gl.GL_LIGHTING);
                ii = null;
            }

            if (ShowVertexNormals || ShowFaceNormals)
            {
                Gl.glDisable(Gl.GL_LIGHTING);
                Gl.glDisable(Gl.GL_TEXTURE_2D);
                Gl.glDisable(Gl.GL_BLEND);
                RenderNormals(node, ShowVertexNormals, ShowFaceNormals);
                Gl.glColor3d(1.0, 1.0, 1.0);
                Gl.glEnable(Gl.GL_LIGHTING);
                ii = null;
            }

            RenderChildren(node);
        }

        /// <summary>
        /// Differs from RenderFrontSceneGraph only in turning on smooth (Gouraud) shading before
        /// the walk.
        /// </summary>
        void RenderBackSceneGraph(ISceneGraph sceneGraph)
        {
            Gl.glShadeModel(Gl.GL_SMOOTH);
            RenderSceneGraph(sceneGraph);
        }

        /// <summary>
        /// Draws the display list when UR is 1 and the edge lines when UR is 2;
        /// RenderOuterFrontSceneGraph sets these values in turn. In this mode the surfaces get a
        /// flat colour from glColor3d, because lighting and texturing are turned off by the caller.
        /// </summary>
        void RenderOuterFrontNode(ISceneNode node)
        {
            if (node == null)
            {
                return;
            }

            IDisplayList displayList = node.DisplayList;

            if (displayList != null)
            {
                if ((displayList.FaceCount > 0) && (displayList.VertexCount > 0))
                {
                    // In the fill pass, the only thing that changes the drawn colour is glColor3d.
                    // No ApplyMaterial call is made here.
                    if (UR == 1)
                    {
                        IMaterial material = displayList.Material;
                        if (material == null)
                        {
                            material = SceneManager.DefaultMaterial;
                        }
                        // When the selection material is chosen, its base colour is written as the
                        // current colour. Its TwoSided flag is not copied here, unlike in the
                        // other node methods.
                        if ((SelectionMethod == SelectionMode.Material) && (node.IsSelected))
                        {
                            material = SceneManager.SelectionMaterial;
                            Gl.glColor3d(material.BaseColor.r, material.BaseColor.g,
                                material.BaseColor.b );
                        }
                        else if (node.IsTransparent)
                        {
                            material = SceneManager.TransparentMaterial;
                        }
                        else if (node.IsHighlighted)
                        {
                            material = SceneManager.HighlightMaterial;
                        }
                        else
                        {
                            // A plain node is filled with white. Transparent and highlighted nodes
                            // get no glColor3d call and keep whatever colour is current at that
                            // point.
                            Gl.glColor3d(1.0, 1.0, 1.0);
                        }

                        // A node with a transparent material is not filled in this pass. The
                        // return also skips the overlays and children further down.
                        if (material.HasTransparency)
                        {
                            return;
                        }

                        RenderDisplayList(displayList);
                    }
                    // To paint the contour lines
                    else if (UR == 2)
                    {
                        // v1 and v2 are reused for every edge, with GetVertex writing into them,
                        // so no new vector is created for each edge.
                        Vector3 v1 = new Vector3(), v2 = new Vector3();
                        Vector3 normal1 = null, normal2 = null;

                        // On obtient la matrice de vue :
                        Matrix4 matView = new Matrix4();
                        // glGetDoublev fills matView's backing array with the current modelview
                        // matrix, which OpenGL returns in column-major order.
                        Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, matView.AsArray);
                        // extraire le vecteur Vue :
                        Vector3 viewVector = new Vector3();
                        // The view vector is the negated entries [0,2], [1,2] and [2,2] of that
                        // matrix. Its sign decides which faces count as front-facing in the dot
                        // products below.
                        viewVector.x = -matView[0, 2];
                        viewVector.y = -matView[1, 2];
                        viewVector.z = -matView[2, 2];

                        // Every edge that passes the tests adds two vertices, so each pair of
                        // glVertex3d calls inside this begin/end block makes one line segment.
                        Gl.glBegin(Gl.GL_LINES);

                        for (int i = 0; i < displayList.EdgeCount; i++)
                        {
                            VertexEdge currEdge = displayList.Edges[i];
                            // A negative face index means the edge has only one neighbouring face.
                            // Such border edges are always drawn, and no normal or angle test is
                            // applied to them.
                            if ((currEdge.f1 < 0) || (currEdge.f2 < 0))
                            {
                                displayList.GetVertex(currEdge.v1, v1);
                                displayList.GetVertex(currEdge.v2, v2);
                                Gl.glVertex3d(v1.x, v1.y, v1.z);
                                Gl.glVertex3d(v2.x, v2.y, v2.z);
                            }
                            else
                            {
                                // An edge whose dot value is below 0.01 is skipped before any
                                // facing test. For example, a dot of 0.005 drops the edge, while a
                                // dot of 0.3 goes on to the tests below.
                                const float cos_max = 0.01f;
                                if (currEdge.dot < cos_max)
                                {
                                    continue;
                                }
                                
                                normal1 = displayList.FaceNormals[currEdge.f1];
                                normal2 = displayList.FaceNormals[currEdge.f2];

                                // A face counts as front-facing when its normal has a positive dot
                                // product with the view vector.
                                bool bFrontFacing1 = (Vector3.DotProduct(viewVector, normal1) > 0);
                                bool bFrontFacing2 = (Vector3.DotProduct(viewVector, normal2) > 0);

                                // Edges with both faces front-facing are never drawn. When exactly
                                // one face is front-facing, the edge is drawn. When neither face
                                // is front-facing, the edge is drawn only if dot is at most 0.4;
                                // for example, 0.3 is drawn and 0.8 is not.
                                if (!(bFrontFacing1 && bFrontFacing2))
                                {
                                    const float cos_min = 0.4f;
                                    if (bFrontFacing1 || bFrontFacing2 || currEdge.dot <= cos_min)
                                    {
                                        displayList.GetVertex(currEdge.v1, v1);
                                        displayList.GetVertex(currEdge.v2, v2);
                                        Gl.glVertex3d(v1.x, v1.y, v1.z);
                                        Gl.glVertex3d(v2.x, v2.y, v2.z);
                                    }
                                }
                            }
                        }
                        Gl.glEnd();
                    }
                }
            }

            // The overlays and the child walk happen only in the fill pass. Their colour is then
            // set to black, which is also the colour the following edge pass uses.
            if (UR == 1)
            {
                if (node.Selected && SelectionMethod == SelectionMode.Outline)
                {
                    RenderOutline(node);
                    Gl.glColor3d(0, 0, 0);
                }

                if (node.HasLines3D)
                {
                    RenderLines3D(node);
                    Gl.glColor3d(0, 0, 0);
                }

                if (ShowVertexNormals || ShowFaceNormals)
                {
                    RenderNormals(node, ShowVertexNormals, ShowFaceNormals);
                    Gl.glColor3d(0, 0, 0);
                }

                RenderChildren(node);
            }
        }

        /// <summary>
        /// Runs two full walks of the graph with different GL state. The first walk (UR 1) draws
        /// unlit white fills, and the second (UR 2) draws black, antialiased edge lines over those
        /// fills.
        /// </summary>
        void RenderOuterFrontSceneGraph(ISceneGraph sceneGraph)
        {
            Gl.glDisable(Gl.GL_TEXTURE_2D);
            Gl.glDisable(Gl.GL_LIGHTING);

            Gl.glColor3d(1.0, 1.0, 1.0);
            // Polygon offset on filled polygons pushes their depth values slightly back. This lets
            // lines that lie exactly on those faces pass the depth test in the second walk.
            Gl.glPolygonOffset(1.0f, 1.0f);
            Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL);
            // GL_LESS in the fill pass means that, where two surfaces have equal depth, the first
            // one drawn stays in front.
            Gl.glDepthFunc(Gl.GL_LESS);

            // Tampon initial :
            UR = 1;
            RenderSceneGraph(sceneGraph);

            // Polygon offset is turned off before the lines are drawn. GL_LEQUAL then lets a line
            // whose depth equals the stored depth still be drawn.
            Gl.glDisable(Gl.GL_POLYGON_OFFSET_FILL);
            Gl.glColor3d(0.0, 0.0, 0.0);
            Gl.glDepthFunc(Gl.GL_LEQUAL);
            Gl.glEnable(Gl.GL_LINE_SMOOTH);
            Gl.glEnable(Gl.GL_BLEND);
            // Standard alpha blending is set up so that the smoothed line edges blend into the
            // fills underneath them.
            Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);

            UR = 2;
            RenderSceneGraph(sceneGraph);

            Gl.glDisable(Gl.GL_LINE_SMOOTH);
            Gl.glDisable(Gl.GL_BLEND);

            // UR is reset to 0 so that later calls to the node methods match none of the pass
            // branches.
            UR = 0;
        }

        /// <summary>
        /// Combines the lit material drawing and ghost drawing of RenderFrontNode (UR 1) with the
        /// same edge-line selection as RenderOuterFrontNode (UR 2).
        /// </summary>
        void RenderInnerFrontNode(ISceneNode node)
        {
            if (node == null)
            {
                return;
            }

            IDisplayList displayList = node.DisplayList;
            if (displayList != null)
            {
                if (displayList.FaceCount > 0 && displayList.VertexCount > 0)
                {
                    // Unlike the outer mode, the fill pass here goes through ApplyMaterial with
                    // lighting on, so surfaces keep their material shading under the edge lines.
                    if (UR == 1)
                    {
                        IMaterial material = displayList.Material;
                        if (material == null)
                        {
                            material = SceneManager.DefaultMaterial;
                        }
                        if (SelectionMethod == SelectionMode.Material && node.IsSelected)
                        {
                            SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
                            material = SceneManager.SelectionMaterial;
                        }
                        else if (node.IsTransparent)
                        {
                            material = SceneManager.TransparentMaterial;
                        }
                        else if (node.IsHighlighted)
                        {
                            material = SceneManager.HighlightMaterial;
                        }
                        if (material.HasTransparency && !im)
                        {
                            RenderTransparentNode(node);
                        }
                        else
                        {
                            ApplyMaterial(material, false, node.TextureTransform.Matrix);
                            RenderDisplayList(displayList);

                            if (node.HasGhost)
                            {
                                Matrix4 m = new Matrix4(node.WorldTransform.InverseMatrix);
                                m[3, 1] = m[3, 2] = m[3, 0] = 0;
                                Vector3 v = node.GhostOffset.Transformed(m);
                                Gl.glTranslated(-v.x, -v.y, -v.z);
                                ApplyMaterial(material, true, node.TextureTransform.Matrix);
                                RenderDisplayList(displayList);
                                Gl.glTranslated(v.x, v.y, v.z);
                            }
                        }
                    }
                    else if (UR == 2)
                    {
                        // The edge pass works exactly like the one in RenderOuterFrontNode: border
                        // edges are always drawn, dot below 0.01 is skipped, and the 0.4 limit
                        // applies only when neither face is front-facing.
                        Vector3 v1 = new Vector3(), v2 = new Vector3();
                        Vector3 normal1 = null, normal2 = null;

                        Matrix4 matView = new Matrix4();
                        Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, matView.AsArray);
                        Vector3 viewVector = new Vector3();
                        viewVector.x = -matView[0, 2];
                        viewVector.y = -matView[1, 2];
                        viewVector.z = -matView[2, 2];

                        Gl.glBegin(Gl.GL_LINES);

                        for (int i = 0; i < displayList.EdgeCount; i++)
                        {
                            VertexEdge currEdge = displayList.Edges[i];
                            if ((currEdge.f1 < 0) || (currEdge.f2 < 0))
                            {
                                displayList.GetVertex(currEdge.v1, v1);
                                displayList.GetVertex(currEdge.v2, v2);
                                Gl.glVertex3d(v1.x, v1.y, v1.z);
                                Gl.glVertex3d(v2.x, v2.y, v2.z);
                            }
                            else
                            {
                                const float cos_max = 0.01f;
                                if (currEdge.dot < cos_max)
                                {
                                    continue;
                                }

                                normal1 = displayList.FaceNormals[currEdge.f1];
                                normal2 = displayList.FaceNormals[currEdge.f2];

                                bool bFrontFacing1 = (Vector3.DotProduct(viewVector, normal1) > 0);
                                bool bFrontFacing2 = (Vector3.DotProduct(viewVector, normal2) > 0);

                                if (!(bFrontFacing1 && bFrontFacing2))
                                {
                                    const float cos_min = 0.4f;
                                    if (bFrontFacing1 || bFrontFacing2 || currEdge.dot <= cos_min)
                                    {
                                        displayList.GetVertex(currEdge.v1, v1);
                                        displayList.GetVertex(currEdge.v2, v2);
                                        Gl.glVertex3d(v1.x, v1.y, v1.z);
                                        Gl.glVertex3d(v2.x, v2.y, v2.z);
                                    }
                                }
                            }
                        }
                        Gl.glEnd();
                    }
                }
            }

            // As in the outer mode, the overlays and the recursion into children happen only while
            // UR is 1.
            if (UR == 1)
            {
                if (node.Selected && SelectionMethod == SelectionMode.Outline)
                {
                    RenderOutline(node);
                    Gl.glColor3d(0, 0, 0);
                }

                if (node.HasLines3D)
                {
                    RenderLines3D(node);
                    Gl.glColor3d(0, 0, 0);
                }

                if (ShowVertexNormals || ShowFaceNormals)
                {
                    RenderNormals(node, ShowVertexNormals, ShowFaceNormals);
                    Gl.glColor3d(0, 0, 0);
                }

                RenderChildren(node);
                
            }
        }

        /// <summary>
        /// Draws the backgrounds first, then makes two walks: lit, smooth-shaded, depth-offset
        /// fills with UR set to 1, and then black, smoothed, blended edge lines with UR set to 2.
        /// </summary>
        void RenderInnerFrontSceneGraph(ISceneGraph sceneGraph)
        {
            RenderBackgrounds(sceneGraph);

            Gl.glShadeModel(Gl.GL_SMOOTH);

            // As in RenderOuterFrontSceneGraph, the filled faces are pushed back in depth so that
            // the following line walk can draw the edges on top of them.
            Gl.glPolygonOffset(1.0f, 1.0f);
            Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL);
            Gl.glDepthFunc(Gl.GL_LESS);

            Gl.glColor3d(1.0, 1.0, 1.0);
            Gl.glEnable(Gl.GL_LIGHTING);

            UR = 1;
            RenderSceneGraph(sceneGraph);

            // Lighting and texturing are turned off for the line walk, so the lines come out solid
            // black instead of shaded.
            Gl.glDisable(Gl.GL_LIGHTING);
            Gl.glDisable(Gl.GL_TEXTURE_2D);
            Gl.glDisable(Gl.GL_POLYGON_OFFSET_FILL);
            Gl.glColor3d(0.0, 0.0, 0.0);
            Gl.glDepthFunc(Gl.GL_LEQUAL);
            Gl.glEnable(Gl.GL_LINE_SMOOTH);
            Gl.glEnable(Gl.GL_BLEND);
            Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);

            UR = 2;
            RenderSceneGraph(sceneGraph);

            // Lighting is turned back on after the walk, but GL_TEXTURE_2D is left off.
            Gl.glEnable(Gl.GL_LIGHTING);
            Gl.glDisable(Gl.GL_LINE_SMOOTH);
            Gl.glDisable(Gl.GL_BLEND);

            UR = 0;
        }

        /// <summary>
        /// Branches on UR values 1 through 5. Value 1 draws ambient and emissive fills, 2 and 3
        /// draw extruded edge quads, 4 draws additive lit fills, and 5 draws the overlays and
        /// recurses into children.
        /// </summary>
        void RenderOuterBackNode(ISceneNode node)
        {
            if (node == null)
            {
                return;
            }

            // This branch writes the ambient and emission material properties directly with
            // glMaterialfv instead of calling ApplyMaterial, and then draws the display list.
            if (UR == 1)
            {
                IDisplayList displayList = node.DisplayList;
                if (displayList != null && displayList.FaceCount > 0 && displayList.VertexCount > 0)
                {
                    IMaterial material = displayList.Material;
                    if (material == null)
                    {
                        material = SceneManager.DefaultMaterial;
                    }
                    if (SelectionMethod == SelectionMode.Material && node.IsSelected)
                    {
                        SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
                        material = SceneManager.SelectionMaterial;
                    }
                    else if (node.IsTransparent)
                    {
                        material = SceneManager.TransparentMaterial;
                    }
                    else if (node.IsHighlighted)
                    {
                        material = SceneManager.HighlightMaterial;
                    }
                    // Transparent materials are skipped in each of the drawing branches of this
                    // method.
                    if (material.HasTransparency)
                    {
                        return;
                    }

                    // The ambient colour is the base colour multiplied by DiffuseIntensity, with
                    // alpha fixed at 1. For example, a base colour of (0.8, 0.4, 0.2) with
                    // intensity 0.5 gives an ambient colour of (0.4, 0.2, 0.1, 1).
                    Color4 c = material.BaseColor;
                    float[] diffuse = new float[4];
                    diffuse[0] = (float)(c.r * material.DiffuseIntensity);
                    diffuse[1] = (float)(c.g * material.DiffuseIntensity);
                    diffuse[2] = (float)(c.b * material.DiffuseIntensity);
                    diffuse[3] = 1.0f;
                    Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_AMBIENT, diffuse);

                    float[] emission = new float[4];
                    // Materials without an emissive part get zero emission, so their earlier
                    // emission values do not carry over from a previous draw.
                    if (!material.HasEmissive)
                    {
                        emission[0] = emission[1] = emission[2] = 0.0f;
                    }
                    else
                    {
                    c = material.EmissiveColor;
                    emission[0] = (float)(c.r * material.EmissiveIntensity);
                    emission[1] = (float)(c.g * material.EmissiveIntensity);
                    emission[2] = (float)(c.b * material.EmissiveIntensity);
                    }
                    emission[3] = 1.0f;
                    Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_EMISSION, emission);

                    RenderDisplayList(displayList);
                }
            }

            // UR values 2 and 3 both emit one quad for each chosen edge. Value 3 also drops a
            // one-sided edge whose only face has a positive dot product with lightDirection.
            if (UR == 2 || UR == 3)
            {
                IDisplayList displayList = node.DisplayList;
                if (displayList != null)
                {
                    if ((displayList.FaceCount > 0) && (displayList.VertexCount > 0))
                    {
                        IMaterial material = displayList.Material;
                        if (material == null)
                        {
                            material = SceneManager.DefaultMaterial;
                        }
                        if ((SelectionMethod == SelectionMode.Material) && (node.IsSelected))
                        {
                            SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
                            material = SceneManager.SelectionMaterial;
                        }
                        else if (node.IsTransparent)
                        {
                            material = SceneManager.TransparentMaterial;
                        }
                        else if (node.IsHighlighted)
                        {
                            material = SceneManager.HighlightMaterial;
                        }

                        if (material.HasTransparency)
                        {
                            return;
                        }

                        Vector3 p1 = new Vector3();
                        Vector3 p2 = new Vector3();
                        Vector3 p3 = new Vector3();
                        Vector3 p4 = new Vector3();
                        Vector3 normal1 = new Vector3(), normal2 = new Vector3();

                        // Points are moved with WorldTransform.Matrix, so the normals are moved
                        // with the transpose of its inverse. This keeps them perpendicular to the
                        // faces under scaling.
                        Matrix4 invWorld = node.WorldTransform.InverseMatrix.Transposed();
                        // The vector taken from iy is used both to test the faces and as the
                        // direction in which the quads are extruded.
                        Vector3 lightDirection = iy;

                        Gl.glBegin(Gl.GL_QUADS);

                        for (int j = 0; j < displayList.EdgeCount; j++)
                        {
                            VertexEdge currEdge = displayList.Edges[j];
                            // Edges with both face indices negative are skipped. Edges with one
                            // face or two faces go on to the tests below.
                            if ((currEdge.f1 >= 0) || (currEdge.f2 >= 0))
                            {
                                // For a one-sided edge, the missing normal is set to the opposite
                                // of the one that exists. The two normals then always disagree
                                // about the light, so the edge is kept unless the dot product is
                                // exactly 0.
                                if (currEdge.f1 < 0)
                                {
                                    normal2.CopyValuesFrom(displayList.FaceNormals[currEdge.f2]);
                                    normal2.TransformDirection(invWorld);

                                    if (Vector3.DotProduct(lightDirection, normal2) > 0 && UR == 3)
                                    {
                                        continue;
                                    }

                                    normal1 = normal2.Inverted();
                                }
                                else if (currEdge.f2 < 0)
                                {
                                    normal1.CopyValuesFrom(displayList.FaceNormals[currEdge.f1]);
                                    normal1.TransformDirection(invWorld);

                                    if (Vector3.DotProduct(lightDirection, normal1) > 0 && UR == 3)
                                    {
                                        continue;
                                    }

                                    normal2 = normal1.Inverted();
                                }
                                else
                                {
                                    // A two-sided edge transforms both face normals into world
                                    // space before they are tested.
                                    normal1.CopyValuesFrom(displayList.FaceNormals[currEdge.f1]);
                                    normal2.CopyValuesFrom(displayList.FaceNormals[currEdge.f2]);

                                    normal1.TransformDirection(invWorld);
                                    normal2.TransformDirection(invWorld);
                                }

                                // An edge is kept only when exactly one of its two faces has a
                                // positive dot product with lightDirection. Edges where both faces
                                // are positive, or both are not, are skipped.
                                bool bLit1 = Vector3.DotProduct(lightDirection, normal1) > 0;
                                bool bLit2 = Vector3.DotProduct(lightDirection, normal2) > 0;
                                if (bLit1 && bLit2)
                                {
                                    continue;
                                }
                                if (!bLit1 && !bLit2)
                                {
                                    continue;
                                }

                                // The edge endpoints are moved into world space, so the quad is
                                // built in the same space as lightDirection.
                                displayList.GetVertex(currEdge.v1, p1);
                                displayList.GetVertex(currEdge.v2, p2);
                                p1.Transform(node.WorldTransform.Matrix);
                                p2.Transform(node.WorldTransform.Matrix);
                                p3.CopyValuesFrom(p2);
                                // p3 and p4 are the edge endpoints shifted by lightDirection times
                                // iz. For example, p1 (0,0,0) and p2 (1,0,0), with direction
                                // (0,-1,0) and iz set to 10, give p3 (1,-10,0) and p4 (0,-10,0).
                                p3.Translate(lightDirection.x * iz,
                                    lightDirection.y * iz, lightDirection.z * iz);
                                p4.CopyValuesFrom(p1);
                                p4.Translate(lightDirection.x * iz,
                                    lightDirection.y * iz, lightDirection.z * iz);

                                // The vertices are sent in the order p1, p2, p3, p4, which walks
                                // around the quad's edge so that it forms one non-crossing quad.
                                Gl.glVertex3d(p1.x, p1.y, p1.z);
                                Gl.glVertex3d(p2.x, p2.y, p2.z);
                                Gl.glVertex3d(p3.x, p3.y, p3.z);
                                Gl.glVertex3d(p4.x, p4.y, p4.z);
                            }
                        }
                        Gl.glEnd();
                    }
                }
            }

            if (UR == 4)
            {
                IDisplayList displayList = node.DisplayList;
                if (displayList != null)
                {
                    if (displayList.FaceCount > 0)
                    {
                        if (displayList.VertexCount > 0)
                        {
                            IMaterial material = displayList.Material;
                            if (material == null)
                            {
                                material = SceneManager.DefaultMaterial;
                            }
                            if ((SelectionMethod == SelectionMode.Material) && (node.IsSelected))
                            {
                                SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
                                material = SceneManager.SelectionMaterial;
                            }
                            else if (node.IsTransparent)
                            {
                                material = SceneManager.TransparentMaterial;
                            }
                            else if (node.IsHighlighted)
                            {
                                material = SceneManager.HighlightMaterial;
                            }

                            if (material.HasTransparency)
                            {
                                return;
                            }

                            // The full material is applied here, including the texture transform,
                            // and the display list is then drawn over the depth values already in
                            // the buffer.
                            ApplyMaterial(material, false, node.TextureTransform.Matrix);

                            Gl.glEnable(Gl.GL_BLEND);
                            // GL_ONE, GL_ONE blending adds this draw's colour to the colour
                            // already in the framebuffer.
                            Gl.glBlendFunc(Gl.GL_ONE, Gl.GL_ONE);

                            // Depth writes are turned off, so this draw is tested against the
                            // stored depth but does not change it. Neither this setting nor
                            // blending or culling is restored inside this method.
                            Gl.glDepthMask((byte)Gl.GL_FALSE);

                            // Back-face culling means only front faces add colour in this pass.
                            Gl.glEnable(Gl.GL_CULL_FACE);
                            Gl.glCullFace(Gl.GL_BACK);

                            RenderDisplayList(displayList);
                        }
                    }
                }
            }

            // Overlays and the recursion into children happen only when UR is 5, so the branches
            // for values 1 to 4 work on this node alone.
            if (UR == 5)
            {
                if (node.Selected && (SelectionMethod == SelectionMode.Outline))
                {
                    RenderOutline(node);
                    Gl.glColor3d(0.0, 0.0, 0.0);
                }

                if (node.HasLines3D)
                {
                    RenderLines3D(node);
                    Gl.glColor3d(0.0, 0.0, 0.0);
                }

                if (ShowVertexNormals || ShowFaceNormals)
                {
                    RenderNormals(node, ShowVertexNormals, ShowFaceNormals);
                    Gl.glColor3d(0.0, 0.0, 0.0);
                }

                RenderChildren(node);
            }
        }
    }
}
