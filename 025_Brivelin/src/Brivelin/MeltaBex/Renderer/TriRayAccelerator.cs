/*
 * Builds a bounding volume hierarchy over triangles and answers ray queries against it. The
 * queries are a nearest hit with interpolated normal, texture coordinate and material, a shadow
 * query in which transparent triangles attenuate a color instead of blocking, an any-hit test and
 * a single-triangle test. Either Compile overload fills the shared arrays (vertexData,
 * triangleData, triangles) and grows bvhRoot. pack_bvh then partitions the triangles array in
 * place and writes nodes into bvh, and the reordered triangles become SAFE_TRIANGLE records in
 * tris_bvh so each leaf's offset and size index that array directly. Queries need a completed
 * Compile and walk bvh with an explicit stack taken from th_bvh by thread ID.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;
using Brivelin.MeltaBex.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;

namespace Brivelin.MeltaBex.Renderer
{
    public class TriRayAccelerator
    {
        /// <summary>
        /// Bounds of every accepted triangle. It starts as the inverted box from Bbox(int) so the
        /// first grow sets it, and every query clips its ray against it before walking bvh.
        /// </summary>
        Bbox bvhRoot;
        /// <summary>
        /// Counted over all faces in the first pass, then reset and reused as the write index into
        /// triangleData and triangles, so after Compile it holds only the triangles that passed the
        /// degeneracy tests.
        /// </summary>
        int numTriangles;
        int numVertices;
        /// <summary>
        /// Cloned materials, one per accepted display list in visit order; triangleData.matIndex
        /// indexes it. The triangle-list Compile leaves it null.
        /// </summary>
        List<IMaterial> mats;
        /// <summary>
        /// Vertices of all accepted objects laid end to end; each object's block starts at the sum
        /// of the vertex counts of the objects before it.
        /// </summary>
        Acc_Vertex[] vertexData;
        Acc_TriangleIndexed[] triangleData;
        /// <summary>
        /// Build-time triangle bounds and centers, reordered by pack_bvh; id keeps each entry's
        /// slot in triangleData. Dropped once tris_bvh is built.
        /// </summary>
        Acc_Triangle[] triangles;
        /// <summary>
        /// Triangles in BVH leaf order, in the plane-projected form used by the hit tests.
        /// </summary>
        SAFE_TRIANGLE[] tris_bvh;
        /// <summary>
        /// Flat node array; node 0 is the root and the two children of an interior node sit at
        /// index and index + 1.
        /// </summary>
        SAFE_BVH[] bvh;
        /// <summary>
        /// Number of nodes in use; bvhMax is the array capacity, and allocBvhNode grows the array
        /// when the two meet.
        /// </summary>
        int bvhCount;
        int bvhMax;
        /// <summary>
        /// One traversal stack per thread ID, so concurrent queries with different IDs don't
        /// overwrite each other's pending nodes.
        /// </summary>
        TMP_BVH[] th_bvh;
        /// <summary>
        /// Recursion limit for pack_bvh. It also bounds the traversal stack, since each pending
        /// entry is a far child skipped on the current root-to-node path.
        /// </summary>
        const int maxDepth = 32;
        const int voxOrder = 2;
        /// <summary>
        /// Squared-length threshold below which a vertex normal counts as absent and is replaced by
        /// the face normal.
        /// </summary>
        const float vcosphi_min = 5e-5f;

        /// <summary>
        /// Cyclic successor table: getmod[axis + 1] and getmod[axis + 2] give the other two axes
        /// without a modulo, e.g. axis 2 gives 0 and 1, and axis 1 gives 2 and 0.
        /// </summary>
        static readonly int[] getmod = new int[] { 0, 1, 2, 0, 1 };

        /// <summary>
        /// Builds from every display list that has faces, at least three vertices and a visible
        /// scene node. threadCount sets how many traversal stacks exist, so later queries must pass
        /// a threadID below it.
        /// </summary>
        public void Compile(IDisplayListList drawableObjects, int threadCount)
        {
            Clear();

            bvhRoot = new Bbox(0);

            int visibleObjectCount = 0;

            // This first pass only sizes the arrays. Its filter matches the second pass, so vertex
            // offsets computed there stay within vertexData.
            foreach (IDisplayList displayList in drawableObjects)
            {
                if (displayList.FaceCount == 0 || displayList.VertexCount < 3)
                {
                    continue;
                }

                if (displayList.SceneNode.Visible == false)
                {
                    continue;
                }

                numTriangles += displayList.FaceCount;
                numVertices += displayList.VertexCount;
                visibleObjectCount++;
            }

            // Nothing to build; the arrays stay as Clear reset them.
            if (numTriangles == 0) return;

            mats = new List<IMaterial>(visibleObjectCount);
            vertexData = new Acc_Vertex[numVertices];
            triangleData = new Acc_TriangleIndexed[numTriangles];
            triangles = new Acc_Triangle[numTriangles];

            int vi_offset = 0;
            // Reset so it counts only accepted faces from here on. The arrays keep their
            // first-pass length, so trailing slots go unused when faces are skipped.
            numTriangles = 0;
            uint objID = 0;
            
	        // Scratch vectors reused for every face, so no vector is allocated per triangle.
	        Vector3 d21 = new Vector3();
	        Vector3 d31 = new Vector3();
	        Vector3 n = new Vector3();

            foreach (IDisplayList displayList in drawableObjects)
            {
                if (displayList.FaceCount == 0 || displayList.VertexCount < 3)
                {
                    continue;
                }

                if (displayList.SceneNode.Visible == false)
                {
                    continue;
                }

                for (int vi = 0; vi < displayList.VertexCount; vi++)
                {
                    Vertex v = displayList.Vertices.GetItem(vi);
                    
                    // The vertex is put through the node's world transform and texture transform
                    // matrix before it is stored at vi_offset + vi.
                    v.Transform(displayList.SceneNode.WorldTransform, displayList.SceneNode.TextureTransform.Matrix);

                    vertexData[vi_offset + vi] = new Acc_Vertex(ref v);
                }

                for (int i = 0; i < displayList.FaceCount; ++i)
                {            
                    int p1 = 0, p2 = 0, p3 = 0;
                    // GetFace returns indices local to this list; adding vi_offset turns them into
                    // indices into vertexData.
                    displayList.GetFace(i, ref p1, ref p2, ref p3);
                    p1 += vi_offset;
                    p2 += vi_offset;
                    p3 += vi_offset;

                    // Edges from p1 are normalized. An edge whose Normalize result is under 1e-5
                    // marks a collapsed triangle, which is skipped with no record and no bounds
                    // growth.
                    d21.x = vertexData[p2].p[0] - vertexData[p1].p[0];
                    d21.y = vertexData[p2].p[1] - vertexData[p1].p[1];
                    d21.z = vertexData[p2].p[2] - vertexData[p1].p[2];

                    if (d21.Normalize() < 1e-5) continue;

                    d31.x = vertexData[p3].p[0] - vertexData[p1].p[0];
                    d31.y = vertexData[p3].p[1] - vertexData[p1].p[1];
                    d31.z = vertexData[p3].p[2] - vertexData[p1].p[2];

                    if (d31.Normalize() < 1e-5) continue;

                    // Cross product of the two unit edges; a result near zero means the edges are
                    // parallel and the triangle has no area.
                    n.x = d21.y * d31.z - d21.z * d31.y;
                    n.y = d21.z * d31.x - d21.x * d31.z;
                    n.z = d21.x * d31.y - d21.y * d31.x;

                    if (n.Normalize() < 1e-5) continue;

                    // n is then replaced by the list's stored face normal, run through
                    // TransformNormal with the world inverse matrix. The cross product above
                    // served only to reject degenerate faces.
                    n.CopyValuesFrom(displayList.FaceNormals[i]);
                    n.TransformNormal(displayList.SceneNode.WorldTransform.InverseMatrix);

                    // A vertex normal whose squared length is under vcosphi_min is treated as
                    // absent and takes the face normal.
                    if ((vertexData[p1].n[0] * vertexData[p1].n[0] + vertexData[p1].n[1] * vertexData[p1].n[1] + vertexData[p1].n[2] * vertexData[p1].n[2]) < vcosphi_min)
                    {
                        vertexData[p1].n[0] = (float)n.x;
                        vertexData[p1].n[1] = (float)n.y;
                        vertexData[p1].n[2] = (float)n.z;
                    }

                    if ((vertexData[p2].n[0] * vertexData[p2].n[0] + vertexData[p2].n[1] * vertexData[p2].n[1] + vertexData[p2].n[2] * vertexData[p2].n[2]) < vcosphi_min)
                    {
                        vertexData[p2].n[0] = (float)n.x;
                        vertexData[p2].n[1] = (float)n.y;
                        vertexData[p2].n[2] = (float)n.z;
                    }

                    if ((vertexData[p3].n[0] * vertexData[p3].n[0] + vertexData[p3].n[1] * vertexData[p3].n[1] + vertexData[p3].n[2] * vertexData[p3].n[2]) < vcosphi_min)
                    {
                        vertexData[p3].n[0] = (float)n.x;
                        vertexData[p3].n[1] = (float)n.y;
                        vertexData[p3].n[2] = (float)n.z;
                    }


                    // Vertex normals pointing away from the face normal are flipped. E.g. a vertex
                    // normal (0,0,-1) on a face with normal (0,0,1) gives a dot of -1 and becomes
                    // (0,0,1). The change is written into vertexData, so later faces sharing the
                    // vertex see the flipped normal.
                    if ((vertexData[p1].n[0] * n.x + vertexData[p1].n[1] * n.y + vertexData[p1].n[2] * n.z) < 0)
                    {
                        vertexData[p1].n[0] = -vertexData[p1].n[0];
                        vertexData[p1].n[1] = -vertexData[p1].n[1];
                        vertexData[p1].n[2] = -vertexData[p1].n[2];
                    }

                    if ((vertexData[p2].n[0] * n.x + vertexData[p2].n[1] * n.y + vertexData[p2].n[2] * n.z) < 0)
                    {
                        vertexData[p2].n[0] = -vertexData[p2].n[0];
                        vertexData[p2].n[1] = -vertexData[p2].n[1];
                        vertexData[p2].n[2] = -vertexData[p2].n[2];
                    }

                    if ((vertexData[p3].n[0] * n.x + vertexData[p3].n[1] * n.y + vertexData[p3].n[2] * n.z) < 0)
                    {
                        vertexData[p3].n[0] = -vertexData[p3].n[0];
                        vertexData[p3].n[1] = -vertexData[p3].n[1];
                        vertexData[p3].n[2] = -vertexData[p3].n[2];
                    }

                    // mats.Count is the index this list's material receives when it is added after
                    // the face loop, so that Add has to stay after the loop. objID numbers the
                    // accepted display lists.
                    triangleData[numTriangles] = new Acc_TriangleIndexed((uint)p1, (uint)p2, (uint)p3, (uint)mats.Count, n, objID);
                    // The build record's id is its slot in triangleData, which survives the
                    // reordering done by pack_bvh.
                    triangles[numTriangles] = new Acc_Triangle(ref vertexData[p1], ref vertexData[p2], ref vertexData[p3], numTriangles);

                    bvhRoot.grow(ref vertexData[p1], ref vertexData[p2], ref vertexData[p3]);
                    numTriangles++;
                }

                // The material is added even when every face of the list was skipped, keeping
                // exactly one entry per accepted list.
                mats.Add(displayList.Material.Clone(false));
                vi_offset += displayList.VertexCount;
                objID++;
            }

            // Every face may have been rejected as degenerate.
            if (numTriangles == 0) return;

            // Node 0 starts as one leaf (type 3) covering all triangles, and pack_bvh turns it
            // into an interior node if it splits. Capacity starts at the triangle count and grows
            // in allocBvhNode if needed.
            bvhCount = 1;
            bvhMax = numTriangles;
            bvh = new SAFE_BVH[bvhMax];
            bvh[0] = new SAFE_BVH(3); // type = bvh_none
            bvh[0].offset = 0;
            bvh[0].size = numTriangles;

            pack_bvh(0, ref bvhRoot, 0);

            // Leaf ranges refer to positions in the reordered triangles array, so tris_bvh is
            // filled in that same order, and triangles[i].id leads back to triangleData for vertex
            // indices and material. A triangle is flagged transparent when its material's
            // Transparency exceeds 0.01 or its base texture has an alpha channel.
            tris_bvh = new SAFE_TRIANGLE[numTriangles];
            for (int i = 0; i < numTriangles; ++i)
            { // 三角形の並び替え
                tris_bvh[i] = new SAFE_TRIANGLE(ref vertexData[triangleData[triangles[i].id].a],
                    ref vertexData[triangleData[triangles[i].id].b],
                    ref vertexData[triangleData[triangles[i].id].c],
                    (uint)triangles[i].id,
                    ((mats[(int)triangleData[triangles[i].id].matIndex].Transparency > 0.01) ? true : false),
                   mats[(int)triangleData[triangles[i].id].matIndex].BaseTexture != null && mats[(int)triangleData[triangles[i].id].matIndex].BaseTexture.AlphaChannel);
            }
            // The build records are not needed once tris_bvh exists. The bvh array is trimmed to
            // the nodes actually allocated.
            triangles = null;
            Array.Resize(ref bvh, bvhCount);

            bvhMax = bvhCount; // 実際に使用しているBVHツリーの大きさ(バッファサイズ)


            // Each stack has 64 slots; slot 0 is never used because a push increments sp before
            // writing.
            th_bvh = new TMP_BVH[threadCount];

            for (int i = 0; i < threadCount; i++)
            {
                th_bvh[i] = new TMP_BVH(64);
            }
        }

        /// <summary>
        /// Builds from a flat triangle list. Each triangle gets its own three vertex slots, there
        /// are no materials (mats stays null and matIndex is 0), and no triangle is flagged
        /// transparent. Only one traversal stack is made, so queries must use threadID 0.
        /// </summary>
        public void Compile(VertexTriangle3List trias)
        {
            Clear();
            bvhRoot = new Bbox(0);

            numTriangles = trias.Count;
            numVertices = trias.Count * 3;

            if (numTriangles == 0) return;

            vertexData = new Acc_Vertex[numVertices];
            triangleData = new Acc_TriangleIndexed[numTriangles];
            triangles = new Acc_Triangle[numTriangles];

            // Vertex slots are derived from the accepted-triangle count, not from i, so a skipped
            // triangle's slots are overwritten by the next one. E.g. if triangle 1 is degenerate,
            // triangle 2 is written to slots 3 to 5.
            numTriangles = 0;

            Vector3 d21 = new Vector3();
            Vector3 d31 = new Vector3();
            Vector3 n = new Vector3();

            for (int i = 0; i < trias.Count; i++)
            {
                int p1 = numTriangles * 3 + 0;
                int p2 = numTriangles * 3 + 1;
                int p3 = numTriangles * 3 + 2;

                // Vertex3 data is copied as it is, with no transform.
                vertexData[p1] = new Acc_Vertex(trias[i].p1);
                vertexData[p2] = new Acc_Vertex(trias[i].p2);
                vertexData[p3] = new Acc_Vertex(trias[i].p3);
                
                d21.x = vertexData[p2].p[0] - vertexData[p1].p[0];
                d21.y = vertexData[p2].p[1] - vertexData[p1].p[1];
                d21.z = vertexData[p2].p[2] - vertexData[p1].p[2];

                if (d21.Normalize() < 1e-5) continue;

                d31.x = vertexData[p3].p[0] - vertexData[p1].p[0];
                d31.y = vertexData[p3].p[1] - vertexData[p1].p[1];
                d31.z = vertexData[p3].p[2] - vertexData[p1].p[2];

                if (d31.Normalize() < 1e-5) continue;

                // Unlike the display-list overload, this unit cross product of the two edges is
                // kept as the face normal.
                n.x = d21.y * d31.z - d21.z * d31.y;
                n.y = d21.z * d31.x - d21.x * d31.z;
                n.z = d21.x * d31.y - d21.y * d31.x;

                if (n.Normalize() < 1e-5) continue;

                if ((vertexData[p1].n[0] * vertexData[p1].n[0] + vertexData[p1].n[1] * vertexData[p1].n[1] + vertexData[p1].n[2] * vertexData[p1].n[2]) < vcosphi_min)
                {
                    vertexData[p1].n[0] = (float)n.x;
                    vertexData[p1].n[1] = (float)n.y;
                    vertexData[p1].n[2] = (float)n.z;
                }

                if ((vertexData[p2].n[0] * vertexData[p2].n[0] + vertexData[p2].n[1] * vertexData[p2].n[1] + vertexData[p2].n[2] * vertexData[p2].n[2]) < vcosphi_min)
                {
                    vertexData[p2].n[0] = (float)n.x;
                    vertexData[p2].n[1] = (float)n.y;
                    vertexData[p2].n[2] = (float)n.z;
                }

                if ((vertexData[p3].n[0] * vertexData[p3].n[0] + vertexData[p3].n[1] * vertexData[p3].n[1] + vertexData[p3].n[2] * vertexData[p3].n[2]) < vcosphi_min)
                {
                    vertexData[p3].n[0] = (float)n.x;
                    vertexData[p3].n[1] = (float)n.y;
                    vertexData[p3].n[2] = (float)n.z;
                }


                if ((vertexData[p1].n[0] * n.x + vertexData[p1].n[1] * n.y + vertexData[p1].n[2] * n.z) < 0)
                {
                    vertexData[p1].n[0] = -vertexData[p1].n[0];
                    vertexData[p1].n[1] = -vertexData[p1].n[1];
                    vertexData[p1].n[2] = -vertexData[p1].n[2];
                }

                if ((vertexData[p2].n[0] * n.x + vertexData[p2].n[1] * n.y + vertexData[p2].n[2] * n.z) < 0)
                {
                    vertexData[p2].n[0] = -vertexData[p2].n[0];
                    vertexData[p2].n[1] = -vertexData[p2].n[1];
                    vertexData[p2].n[2] = -vertexData[p2].n[2];
                }

                if ((vertexData[p3].n[0] * n.x + vertexData[p3].n[1] * n.y + vertexData[p3].n[2] * n.z) < 0)
                {
                    vertexData[p3].n[0] = -vertexData[p3].n[0];
                    vertexData[p3].n[1] = -vertexData[p3].n[1];
                    vertexData[p3].n[2] = -vertexData[p3].n[2];
                }

                // The id stored here is the triangle's own index, so IntersectionResult.objID then
                // identifies a triangle rather than an object.
                triangleData[numTriangles] = new Acc_TriangleIndexed((uint)p1, (uint)p2, (uint)p3, 0, n, (uint)numTriangles);
                triangles[numTriangles] = new Acc_Triangle(ref vertexData[p1], ref vertexData[p2], ref vertexData[p3], numTriangles);

                bvhRoot.grow(ref vertexData[p1], ref vertexData[p2], ref vertexData[p3]);
                numTriangles++;
            }

            if (numTriangles == 0) return;

            bvhCount = 1;
            bvhMax = numTriangles;
            bvh = new SAFE_BVH[bvhMax];
            bvh[0] = new SAFE_BVH(3); // type = bvh_none
            bvh[0].offset = 0;
            bvh[0].size = numTriangles;

            pack_bvh(0, ref bvhRoot, 0);

            tris_bvh = new SAFE_TRIANGLE[numTriangles];
            for (int i = 0; i < numTriangles; ++i)
            { // 三角形の並び替え
                // The same leaf-order rebuild as the display-list overload, with both transparency
                // flags false.
                tris_bvh[i] = new SAFE_TRIANGLE(ref vertexData[triangleData[triangles[i].id].a],
                                 ref vertexData[triangleData[triangles[i].id].b],
                                    ref vertexData[triangleData[triangles[i].id].c],
                                    (uint)triangles[i].id, false, false);
            }

            triangles = null;
            Array.Resize(ref bvh, bvhCount);

            bvhMax = bvhCount; // 実際に使用しているBVHツリーの大きさ(バッファサイズ)

            // A single stack, so only threadID 0 is valid for queries on this build.
            th_bvh = new TMP_BVH[1];
            th_bvh[0] = new TMP_BVH(64);
        }


        /// <summary>
        /// Finds the nearest triangle hit along r and fills its with the hit's position,
        /// interpolated normal and texture coordinate, face normal, material and id. It returns
        /// false and leaves its untouched when nothing is hit.
        /// </summary>
        public bool Intersection(Ray r, ref IntersectionResult its, int threadID)
        {
            RAY ry = new RAY(r);

            float L, U;
            L = 0;
            U = 1e30f;

            // Clipping against the root box rejects rays that miss the scene and narrows [L, U] to
            // the part of the ray inside it.
            if (bvhRoot.clip(ref ry, ref L, ref U) == false)
            {
                return false;
            }

            float coeff1 = 0;
            float coeff2 = 0;
            // v is the closest hit distance so far. A triangle hit only succeeds when nearer, so
            // after the walk v, coeff1, coeff2 and objID describe the nearest hit.
            float v = 1e10f;

            bool hit = false;
            uint objID = 0;

            // sp is the top of the explicit stack and stk the node being visited; each pending
            // entry holds a node with its own [L, U] interval.
            int sp = 0;
            int[] pn = th_bvh[threadID].n;
            float[] pL = th_bvh[threadID].L;
            float[] pU = th_bvh[threadID].U;
            int stk = 0;

            while (true)
            {
                // Descent through interior nodes: type 0, 1 or 2 is the split axis and 3 is a
                // leaf.
                while (bvh[stk].type != 3)
                {
                    // An empty interval means nothing below can be hit. Control falls to the leaf
                    // check, which fails for an interior node, and then pops.
                    if (U < L) break;
                    // bvh.L[0] is the left child's upper plane and L[1] the right child's lower
                    // plane. For a positive direction (sign 0), dist_l is where the ray leaves the
                    // left child and dist_u where it enters the right. For a non-positive
                    // direction the roles swap and the right child is near.
                    int using_axis = bvh[stk].type;
                    float dist_l = (bvh[stk].L[ry.sign[using_axis]] - ry.origin[using_axis]) * ry.invdir[using_axis];
                    float dist_u = (bvh[stk].L[ry.sign[using_axis] ^ 1] - ry.origin[using_axis]) * ry.invdir[using_axis];
                    // The interval lies in the gap between the children, so neither is visited.
                    if (L > dist_l && U < dist_u)
                    {
                        break;
                    }

                    // The far child starts beyond U, so only the near child is entered, with U cut
                    // to where the ray leaves it.
                    if (U < dist_u)
                    {
                        U = ((U > dist_l) ? dist_l : U);
                        stk = bvh[stk].index + ry.sign[using_axis];
                    }
                    else if (L > dist_l)
                    {
                        // Otherwise, if the ray has passed the near child before L, only the far
                        // child is entered, with L raised to where the ray enters it.
                        L = ((L > dist_u) ? L : dist_u);
                        stk = bvh[stk].index + (ry.sign[using_axis] ^ 1);
                    }
                    else
                    {
                        //新たにスタックに積む
                        ++sp;
                        // Both children overlap the interval. The far child is pushed with the
                        // part of the interval from its entry point on, and the near child is
                        // visited first with U cut at its exit, so nearer triangles are tested
                        // before farther ones.
                        pn[sp] = bvh[stk].index + (ry.sign[using_axis] ^ 1);
                        pL[sp] = ((L >= dist_u) ? L : dist_u);
                        pU[sp] = U;

                        U = (U < dist_l) ? U : dist_l;
                        stk = bvh[stk].index + ry.sign[using_axis];
                    }
                }


                // A leaf tests its size triangles starting at tris_bvh[offset]; the size check
                // covers leaves with no triangles.
                if (bvh[stk].type == 3 && bvh[stk].size > 0)
                {
                    for (int ti = 0; ti < bvh[stk].size; ++ti)
                    {

                        if (tris_bvh[bvh[stk].offset + ti].hit(ref ry, ref coeff1, ref coeff2, ref v, ref objID))
                        {
                            hit = true;
                        }
                    }
                }

                // Pops the next pending far child with the interval saved for it; the walk ends
                // when the stack is empty.
                if (sp > 0)
                {
                    stk = pn[sp];
                    L = pL[sp];
                    U = pU[sp];
                    --sp;
                    continue;
                }

                break;
            }

            if (hit == true)
            {

                // objID came from SAFE_TRIANGLE.id, which is the triangle's slot in triangleData.
                Acc_TriangleIndexed t_res = triangleData[objID];

                // v is a distance along the direction as stored in RAY, which may have been nudged
                // and renormalized.
                its.pos_x = ry.origin[0] + ry.dir[0] * v;
                its.pos_y = ry.origin[1] + ry.dir[1] * v;
                its.pos_z = ry.origin[2] + ry.dir[2] * v;

                uint i1 = t_res.a;
                uint i2 = t_res.b;
                uint i3 = t_res.c;


                // Barycentric interpolation with weights (1 - coeff1 - coeff2, coeff1, coeff2) for
                // vertices a, b and c. E.g. coeff1 = 0.25 and coeff2 = 0.5 give 0.25a + 0.25b +
                // 0.5c.
                its.nrm_x = vertexData[i1].n[0] + (vertexData[i2].n[0] - vertexData[i1].n[0]) * coeff1 + (vertexData[i3].n[0] - vertexData[i1].n[0]) * coeff2;
                its.nrm_y = vertexData[i1].n[1] + (vertexData[i2].n[1] - vertexData[i1].n[1]) * coeff1 + (vertexData[i3].n[1] - vertexData[i1].n[1]) * coeff2;
                its.nrm_z = vertexData[i1].n[2] + (vertexData[i2].n[2] - vertexData[i1].n[2]) * coeff1 + (vertexData[i3].n[2] - vertexData[i1].n[2]) * coeff2;

                // Interpolating between unit normals generally gives a shorter vector, so the
                // result is renormalized.
                float inv = 1.0f / (float)Math.Sqrt(its.nrm_x * its.nrm_x + its.nrm_y * its.nrm_y + its.nrm_z * its.nrm_z);

                its.nrm_x *= inv;
                its.nrm_y *= inv;
                its.nrm_z *= inv;

                // Texture coordinates use the same weights as the normal.
                its.tex_x = vertexData[i1].tex[0] + (vertexData[i2].tex[0] - vertexData[i1].tex[0]) * coeff1 + (vertexData[i3].tex[0] - vertexData[i1].tex[0]) * coeff2;
                its.tex_y = vertexData[i1].tex[1] + (vertexData[i2].tex[1] - vertexData[i1].tex[1]) * coeff1 + (vertexData[i3].tex[1] - vertexData[i1].tex[1]) * coeff2;

                // mats is null after the triangle-list Compile, so the result then carries no
                // material.
                its.mat = mats != null ? mats[(int)t_res.matIndex] : null;
                its.fnrm_x = t_res.nx;
                its.fnrm_y = t_res.ny;
                its.fnrm_z = t_res.nz;
                // This is the display-list counter under the first Compile, or the triangle index
                // under the second.
                its.objID = t_res.id;
            }

            return hit;
        }

        /// <summary>
        /// Shadow query up to maxDist. The first opaque triangle the walk reaches ends it, and its
        /// tris_bvh index is returned for use with IntersectsTriangle. Each transparent triangle
        /// met on the way multiplies shadowR, shadowG and shadowB by its transmittance instead. The
        /// method returns -1 when no opaque triangle is hit, and tempColor serves as scratch space
        /// for texel lookups.
        /// </summary>
        public int Intersects(Ray r, float maxDist, ref double shadowR, ref double shadowG, ref double shadowB, Color4 tempColor, int threadID)
        {
            RAY ry = new RAY(r);

            float L, U;
            L = 0;
            // The interval starts at 1e10 here rather than the 1e30 of Intersection; triangle
            // tests are bounded by maxDist.
            U = 1e10f;

            if (bvhRoot.clip(ref ry, ref L, ref U) == false)
            {
                return -1;
            }

            int sp = 0;
            int[] pn = th_bvh[threadID].n;
            float[] pL = th_bvh[threadID].L;
            float[] pU = th_bvh[threadID].U;
            int stk = 0;

            while (true)
            {
                // Same descent and stack handling as in Intersection.
                while (bvh[stk].type != 3)
                {
                    if (U < L) break;
                    int using_axis = bvh[stk].type;
                    float dist_l = (bvh[stk].L[ry.sign[using_axis]] - ry.origin[using_axis]) * ry.invdir[using_axis];
                    float dist_u = (bvh[stk].L[ry.sign[using_axis] ^ 1] - ry.origin[using_axis]) * ry.invdir[using_axis];
                    if (L > dist_l && U < dist_u)
                    {
                        break;
                    }

                    if (U < dist_u)
                    {
                        U = ((U < dist_l) ? U : dist_l);
                        stk = bvh[stk].index + ry.sign[using_axis];
                    }
                    else if (L > dist_l)
                    {
                        L = ((L > dist_u) ? L : dist_u);
                        stk = bvh[stk].index + (ry.sign[using_axis] ^ 1);
                    }
                    else
                    {
                        //新たにスタックに積む
                        ++sp;
                        pn[sp] = bvh[stk].index + (ry.sign[using_axis] ^ 1);
                        pL[sp] = ((L > dist_u) ? L : dist_u);
                        pU[sp] = U;

                        U = (U < dist_l) ? U : dist_l;
                        stk = bvh[stk].index + ry.sign[using_axis];
                    }
                }


                if (bvh[stk].type == 3 && bvh[stk].size > 0)
                {

                    for (int ti = 0; ti < bvh[stk].size; ++ti)
                    {
                        // Fresh coefficients per triangle, since a transparent hit reads them for
                        // its texture lookup.
                        float coeff1 = 0;
                        float coeff2 = 0;

                        if (tris_bvh[bvh[stk].offset + ti].hit(ref ry, maxDist, ref coeff1, ref coeff2))
                        {

                            // transparent is 0 when the material's Transparency is at most 0.01
                            // and its base texture has no alpha channel; such a triangle blocks
                            // fully.
                            if (tris_bvh[bvh[stk].offset + ti].transparent == 0)
                            {
                                return bvh[stk].offset + ti;
                            }

                            uint triID = tris_bvh[bvh[stk].offset + ti].id;

                            // triID leads back to the triangle's material. This point is reached
                            // only for triangles built by the display-list Compile, since the
                            // triangle-list overload flags none transparent.
                            IMaterial obj_mtl = mats[(int)triangleData[(int)triID].matIndex];

                            double diffuse0 = obj_mtl.BaseColor.r;
                            double diffuse1 = obj_mtl.BaseColor.g;
                            double diffuse2 = obj_mtl.BaseColor.b;
                            double diffuse3 = obj_mtl.BaseColor.a;

                            if (obj_mtl.BaseTexture != null)
                            {
                                double texU, texV;

                                // A reflection-mapped texture is sampled from the ray direction,
                                // mapping each component from -1..1 to 0..1; e.g. a z of 0.6 gives
                                // texU = 0.8.
                                if (obj_mtl.ReflectionMap)
                                {
                                    texU = r.direction.z / 2 + 0.5;
                                    texV = r.direction.x / 2 + 0.5;
                                }
                                else
                                {
                                    // Otherwise the texture coordinate is interpolated from the
                                    // three vertices with the same weights as in Intersection.
                                    uint t_tmp1 = triangleData[(int)triID].a;
                                    uint t_tmp2 = triangleData[(int)triID].b;
                                    uint t_tmp3 = triangleData[(int)triID].c;

                                    texU = vertexData[(int)t_tmp1].tex[0] + (vertexData[(int)t_tmp2].tex[0] - vertexData[(int)t_tmp1].tex[0]) * coeff1 + (vertexData[(int)t_tmp3].tex[0] - vertexData[(int)t_tmp1].tex[0]) * coeff2;
                                    texV = vertexData[(int)t_tmp1].tex[1] + (vertexData[(int)t_tmp2].tex[1] - vertexData[(int)t_tmp1].tex[1]) * coeff1 + (vertexData[(int)t_tmp3].tex[1] - vertexData[(int)t_tmp1].tex[1]) * coeff2;
                                }

                                obj_mtl.BaseTexture.GetTexel(texU, texV, true, tempColor);


                                // With modulation, the base color is blended toward white by 1 -
                                // TextureMix and multiplied by the texel. E.g. base 0.4, mix 0.5
                                // and texel 0.8 give (0.2 + 0.5) * 0.8 = 0.56. In both branches
                                // alpha comes from the texel.
                                if (obj_mtl.TextureModulation)
                                {
                                    diffuse0 = (diffuse0 * (1 * obj_mtl.TextureMix) + (1 - obj_mtl.TextureMix)) * tempColor.r;
                                    diffuse1 = (diffuse1 * (1 * obj_mtl.TextureMix) + (1 - obj_mtl.TextureMix)) * tempColor.g;
                                    diffuse2 = (diffuse2 * (1 * obj_mtl.TextureMix) + (1 - obj_mtl.TextureMix)) * tempColor.b;
                                    diffuse3 = tempColor.a;
                                }
                                else
                                {
                                    diffuse0 = tempColor.r;
                                    diffuse1 = tempColor.g;
                                    diffuse2 = tempColor.b;
                                    diffuse3 = tempColor.a;
                                }
                            }

                            // Transmittance is one minus alpha plus the material's Transparency,
                            // clamped to 0..1, with anything above 0.99 treated as fully clear.
                            double transp = 1 - diffuse3 + obj_mtl.Transparency;

                            if (transp > 0.99)
                            {
                                transp = 1;
                            }
                            else if (transp < 0.0)
                            {
                                transp = 0;
                            }

                            // The color filter moves toward white as transmittance rises. E.g.
                            // alpha 1, Transparency 0.3 and red 0.5 give transp 0.3 and a filter
                            // of 0.3 + 0.5 * 0.7 = 0.65, so shadowR is multiplied by 0.3 * 0.65 =
                            // 0.195.
                            diffuse0 = transp + diffuse0 * (1 - transp);
                            diffuse1 = transp + diffuse1 * (1 - transp);
                            diffuse2 = transp + diffuse2 * (1 - transp);

                            // Because the factors multiply, the result does not depend on the
                            // order in which transparent triangles are met.
                            shadowR = shadowR * transp * diffuse0;
                            shadowG = shadowG * transp * diffuse1;
                            shadowB = shadowB * transp * diffuse2;

                        }
                    }
                }

                if (sp > 0)
                {
                    stk = pn[sp];
                    L = pL[sp];
                    U = pU[sp];
                    --sp;
                    continue;
                }

                break;
            }

            // No opaque blocker was found; any attenuation already applied stays in the shadow
            // values.
            return -1;
        }

        /// <summary>
        /// Any-hit test: returns true at the first triangle the walk hits at a non-negative
        /// distance, opaque or not, without looking for the nearest.
        /// </summary>
        public bool Intersects(Ray r, int threadID)
        {
            RAY ry = new RAY(r);

            float L, U;
            L = 0;
            U = 1e10f;

            if (bvhRoot.clip(ref ry, ref L, ref U) == false)
            {
                return false;
            }

            int sp = 0;
            int[] pn = th_bvh[threadID].n;
            float[] pL = th_bvh[threadID].L;
            float[] pU = th_bvh[threadID].U;
            int stk = 0;

            while (true)
            {
                while (bvh[stk].type != 3)
                {
                    if (U < L) break;
                    int using_axis = bvh[stk].type;
                    float dist_l = (bvh[stk].L[ry.sign[using_axis]] - ry.origin[using_axis]) * ry.invdir[using_axis];
                    float dist_u = (bvh[stk].L[ry.sign[using_axis] ^ 1] - ry.origin[using_axis]) * ry.invdir[using_axis];
                    if (L > dist_l && U < dist_u)
                    {
                        break;
                    }

                    if (U < dist_u)
                    {
                        U = ((U < dist_l) ? U : dist_l);
                        stk = bvh[stk].index + ry.sign[using_axis];
                    }
                    else if (L > dist_l)
                    {
                        L = ((L > dist_u) ? L : dist_u);
                        stk = bvh[stk].index + (ry.sign[using_axis] ^ 1);
                    }
                    else
                    {
                        //新たにスタックに積む
                        ++sp;
                        pn[sp] = bvh[stk].index + (ry.sign[using_axis] ^ 1);
                        pL[sp] = ((L > dist_u) ? L : dist_u);
                        pU[sp] = U;

                        U = (U < dist_l) ? U : dist_l;
                        stk = bvh[stk].index + ry.sign[using_axis];
                    }
                }


                if (bvh[stk].type == 3 && bvh[stk].size > 0)
                {

                    for (int ti = 0; ti < bvh[stk].size; ++ti)
                    {
                        float coeff1 = 0;
                        float coeff2 = 0;

                        // With 1e30 as maxDist, only the k >= 0 check and the triangle's edges
                        // decide the hit.
                        if (tris_bvh[bvh[stk].offset + ti].hit(ref ry, 1e30f, ref coeff1, ref coeff2))
                        {
                            return true;
                        }
                    }
                }

                if (sp > 0)
                {
                    stk = pn[sp];
                    L = pL[sp];
                    U = pU[sp];
                    --sp;
                    continue;
                }

                break;
            }

            return false;
        }

        /// <summary>
        /// Tests the single triangle at position ID in tris_bvh (as returned by the shadow
        /// Intersects) against r up to maxDist, with no BVH walk and no thread stack.
        /// </summary>
        public bool IntersectsTriangle(Ray r, float maxDist, int ID)
        {
            RAY ry = new RAY(r);

            float coeff1, coeff2;
            coeff1 = coeff2 = 0;

            return tris_bvh[ID].hit(ref ry, maxDist, ref coeff1, ref coeff2);
        }

        /// <summary>
        /// Disposes the cloned materials and resets the build arrays and counters; each Compile
        /// overload calls it before building.
        /// </summary>
        public void Clear()
        {
            if (mats != null)
            {
                foreach (IMaterial mat in mats)
                {
                    // These materials are clones made by Compile, so this accelerator disposes
                    // them itself.
                    SceneManager.DisposeMaterial(mat);
                }

                mats.Clear();
            }

            mats = null;
            vertexData = null;
            triangleData = null;
            bvh = null;
            numTriangles = 0;
            numVertices = 0;
            bvhCount = 0;
            bvhMax = 0;
        }

        /// <summary>
        /// Splits a node's triangle range at the middle of the longest axis of box, by each
        /// triangle's center, and recurses into the resulting children. A node stays a leaf when
        /// depth reaches maxDepth or it holds two triangles or fewer.
        /// </summary>
        private void pack_bvh(int node, ref Bbox box, int depth)
        {
            if (depth == maxDepth) return;

            if (bvh[node].size <= 2) return;

            // up picks the split axis and mid gives the center of box along it; the child boxes
            // start as the two halves.
            int axis = box.up();
            float mid = box.mid(axis);

            Bbox leftBox = new Bbox(ref box);
            Bbox rightBox = new Bbox(ref box);
            leftBox.U[axis] = mid;
            rightBox.L[axis] = mid;

            // leftMax starts at the box's low end and rises to the highest upper bound among left
            // triangles. rightMin starts at the high end and falls to the lowest lower bound among
            // right triangles. Triangles can straddle mid, so the two planes can overlap.
            float leftMax = leftBox.L[axis];
            float rightMin = rightBox.U[axis];

            int leftCount = 0;
            int rightCount = 0;
            int i = bvh[node].offset;
            int j = bvh[node].offset + (bvh[node].size - 1);

            // Two-pointer partition: centers below mid collect at the front and the rest at the
            // back, with misplaced pairs swapped. E.g. centers 1, 7, 3, 9 with mid 5 end as 1, 3,
            // 7, 9 with leftCount 2 and rightCount 2.
            while (i <= j)
            {
                while (i <= j && triangles[i].P[axis] < mid)
                {
                    if (triangles[i].U[axis] > leftMax) leftMax = triangles[i].U[axis];
                    leftCount++;
                    i++;
                }

                while (i <= j && triangles[j].P[axis] >= mid)
                {
                    if (triangles[j].L[axis] < rightMin) rightMin = triangles[j].L[axis];
                    j--;
                    rightCount++;
                }

                if (i < j)
                {
                    Acc_Triangle tmp = triangles[i];
                    triangles[i] = triangles[j];
                    triangles[j] = tmp;
                }
            }

            // The left child is allocated before the right so the two are adjacent and the parent
            // needs only one index.
            int child = 0;

            if (leftCount > 0)
            {
                child = allocBvhNode();
                bvh[child].type = 3;
                bvh[child].size = leftCount;
                bvh[child].offset = bvh[node].offset;
            }
            else
            {
                // With no left triangles, leftMax is set 1000 below the box. Traversal then finds
                // the missing left child already passed or out of reach and never visits the slot
                // index points to.
                leftMax = box.L[axis] - 1000;
            }

            // Tightens the left child's box along the split axis to the triangles actually in it.
            if (leftMax < leftBox.U[axis]) leftBox.U[axis] = leftMax;

            if (rightCount > 0)
            {
                int right = allocBvhNode();
                bvh[right].type = 3;
                bvh[right].size = rightCount;
                bvh[right].offset = bvh[node].offset + leftCount;

                // Without a left child, index is set one before the right child so that index + 1
                // still reaches it.
                if (leftCount == 0) child = right - 1;
            }
            else
            {
                // With no right triangles, rightMin is set 1000 past the box for the same reason,
                // and slot index + 1 is never visited.
                rightMin = box.U[axis] + 1000;
            }

            // Tightens the right child's box along the split axis to its triangles.
            if (rightMin > rightBox.L[axis]) rightBox.L[axis] = rightMin;

            // The node becomes interior: its type is the split axis and its two planes are what
            // traversal compares against.
            bvh[node].type = axis;
            bvh[node].index = child;
            bvh[node].L[0] = leftMax;
            bvh[node].L[1] = rightMin;

            // A size above 2 means at least one side is non-empty. If every center falls on one
            // side, the child holds the same triangles in a halved box, and maxDepth stops the
            // repetition.
            if (leftCount != 0) pack_bvh(child, ref leftBox, depth + 1);
            if (rightCount != 0) pack_bvh(child + 1, ref rightBox, depth + 1);
        }

        /// <summary>
        /// Appends a new leaf node and returns its index. When the array is full, capacity grows by
        /// a quarter (at least one), e.g. 8 becomes 10 and 1 becomes 2.
        /// </summary>
        private int allocBvhNode()
        {
            if (bvhCount >= bvhMax)
            {
                bvhMax += Math.Max(bvhMax >> 2, 1);
                Array.Resize(ref bvh, bvhMax);
            }

            bvh[bvhCount] = new SAFE_BVH(3);
            bvhCount++;

            return bvhCount - 1;
        }

        /// <summary>
        /// Single-precision vertex holding a position, normal and texture coordinate. The layout
        /// attributes only affect marshaling; in managed code each field is its own array.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1, Size = 32)]
        struct Acc_Vertex
        {
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
            public float[] p;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
            public float[] n;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
            public float[] tex;

            /// <summary>
            /// Copies a vertex after Compile has transformed it.
            /// </summary>
            public Acc_Vertex(ref Vertex v)
            {
                p = new float[3];
                n = new float[3];
                tex = new float[2];

                p[0] = (float)v.x;
                p[1] = (float)v.y;
                p[2] = (float)v.z;

                n[0] = (float)v.nx;
                n[1] = (float)v.ny;
                n[2] = (float)v.nz;

                tex[0] = (float)v.u;
                tex[1] = (float)v.v;
            }

            public Acc_Vertex(Vertex3 v)
            {
                p = new float[3];
                n = new float[3];
                tex = new float[2];

                p[0] = (float)v.Position.x;
                p[1] = (float)v.Position.y;
                p[2] = (float)v.Position.z;

                n[0] = (float)v.Normal.x;
                n[1] = (float)v.Normal.y;
                n[2] = (float)v.Normal.z;

                tex[0] = (float)v.TextureCoordinate.x;
                tex[1] = (float)v.TextureCoordinate.y;
            }
        };

        /// <summary>
        /// Single-precision ray with per-axis reciprocal direction and sign, used by the slab test
        /// in Bbox.clip and by the BVH walk.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1, Size = 48)]
        struct RAY
        {
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]
            public float[] origin;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]
            public float[] dir;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]
            public float[] invdir;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.I4)]
            public int[] sign;

            public RAY(Ray rin)
            {
                origin = new float[3];
                dir = new float[3];
                invdir = new float[3];
                sign = new int[3];

                origin[0] = (float)rin.origin.x;
                origin[1] = (float)rin.origin.y;
                origin[2] = (float)rin.origin.z;

                dir[0] = (float)rin.direction.x;
                dir[1] = (float)rin.direction.y;
                dir[2] = (float)rin.direction.z;

                // Direction components within 5e-5 of zero are pushed to ±5e-5 so every reciprocal
                // is finite; hit records whether any component changed.
                bool hit = false;

                // Since -0.0f compares equal to 0.0f, an exact zero of either sign takes this
                // first branch and becomes -5e-5. E.g. direction (1, 0, 0) becomes (1, -5e-5,
                // -5e-5) before renormalization.
                if (dir[0] <= -0.0f && dir[0] > -5e-5f)
                {
                    dir[0] = -5e-5f;
                    hit = true;
                }
                else if (dir[0] >= 0.0f && dir[0] < 5e-5f)
                {
                    dir[0] = 5e-5f;
                    hit = true;
                }

                if (dir[1] <= -0.0f && dir[1] > -5e-5f)
                {
                    dir[1] = -5e-5f;
                    hit = true;
                }
                else if (dir[1] >= 0.0f && dir[1] < 5e-5f)
                {
                    dir[1] = 5e-5f;
                    hit = true;
                }


                if (dir[2] <= -0.0f && dir[2] > -5e-5f)
                {
                    dir[2] = -5e-5f;
                    hit = true;
                }
                else if (dir[2] >= 0.0f && dir[2] < 5e-5f)
                {
                    dir[2] = 5e-5f;
                    hit = true;
                }

                // After a change the direction is renormalized so the nudged vector has unit
                // length.
                if (hit)
                {
                    float inv = 1 / (float)Math.Sqrt(dir[0] * dir[0] + dir[1] * dir[1] + dir[2] * dir[2]);

                    dir[0] *= inv;
                    dir[1] *= inv;
                    dir[2] *= inv;
                }

                invdir[0] = 1.0f / dir[0];
                invdir[1] = 1.0f / dir[1];
                invdir[2] = 1.0f / dir[2];

                // sign is 1 for a non-positive component; it selects the near plane of a slab and
                // the near child in the walk.
                sign[0] = ((dir[0] <= 0) ? 1 : 0);
                sign[1] = ((dir[1] <= 0) ? 1 : 0);
                sign[2] = ((dir[2] <= 0) ? 1 : 0);
            }
        };

        /// <summary>
        /// Axis-aligned box with lower corner L and upper corner U.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1, Size = 24)]
        struct Bbox
        {
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]//array用
            public float[] L;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]//array用
            public float[] U;

            public Bbox(ref Acc_Vertex a, ref Acc_Vertex b, ref Acc_Vertex c)
            {
                L = new float[3];
                U = new float[3];
                L[0] = U[0] = a.p[0];
                L[1] = U[1] = a.p[1];
                L[2] = U[2] = a.p[2];

                for (int xi = 0; xi < 3; ++xi)
                {
                    if (b.p[xi] < L[xi]) L[xi] = b.p[xi];
                    if (c.p[xi] < L[xi]) L[xi] = c.p[xi];
                    if (b.p[xi] > U[xi]) U[xi] = b.p[xi];
                    if (c.p[xi] > U[xi]) U[xi] = c.p[xi];
                }
            }

            /// <summary>
            /// The argument is ignored; this builds an inverted empty box so the first grow sets
            /// real bounds.
            /// </summary>
            public Bbox(int v)
            {
                L = new float[3];//array用
                U = new float[3];//array用

                L[0] = L[1] = L[2] = 1e30f;
                U[0] = U[1] = U[2] = -1e30f;
            }

            public Bbox(ref Bbox b)
            {
                L = new float[3];//array用
                U = new float[3];//array用

                L[0] = b.L[0];
                L[1] = b.L[1];
                L[2] = b.L[2];
                U[0] = b.U[0];
                U[1] = b.U[1];
                U[2] = b.U[2];
            }

            /// <summary>
            /// Slab test: intersects the ray's parameter ranges across the three axes and returns
            /// false if they don't overlap or miss the interval [L, U]. On success, L and U are
            /// replaced with the box's entry and exit parameters.
            /// </summary>
            public bool clip(ref RAY r, ref float L, ref float U)
            {
                float mint_x, maxt_x;

                // With a negative direction the upper plane is met first, so the corners swap
                // roles.
                if (r.invdir[0] >= 0)
                {
                    mint_x = (this.L[0] - r.origin[0]) * r.invdir[0];
                    maxt_x = (this.U[0] - r.origin[0]) * r.invdir[0];
                }
                else
                {
                    mint_x = (this.U[0] - r.origin[0]) * r.invdir[0];
                    maxt_x = (this.L[0] - r.origin[0]) * r.invdir[0];
                }

                float mint_y, maxt_y;

                if (r.invdir[1] >= 0)
                {
                    mint_y = (this.L[1] - r.origin[1]) * r.invdir[1];
                    maxt_y = (this.U[1] - r.origin[1]) * r.invdir[1];
                }
                else
                {
                    mint_y = (this.U[1] - r.origin[1]) * r.invdir[1];
                    maxt_y = (this.L[1] - r.origin[1]) * r.invdir[1];
                }

                // When the x and y ranges are disjoint the ray passes beside the box; otherwise
                // only their overlap is kept.
                if ((mint_x > maxt_y) || (mint_y > maxt_x))
                    return false;

                if (mint_y > mint_x)
                    mint_x = mint_y;

                if (maxt_y < maxt_x)
                    maxt_x = maxt_y;

                float mint_z, maxt_z;

                if (r.invdir[2] >= 0)
                {
                    mint_z = (this.L[2] - r.origin[2]) * r.invdir[2];
                    maxt_z = (this.U[2] - r.origin[2]) * r.invdir[2];
                }
                else
                {
                    mint_z = (this.U[2] - r.origin[2]) * r.invdir[2];
                    maxt_z = (this.L[2] - r.origin[2]) * r.invdir[2];
                }

                if ((mint_x > maxt_z) || (mint_z > maxt_x))
                    return false;

                if (mint_z > mint_x)
                    mint_x = mint_z;

                if (maxt_z < maxt_x)
                    maxt_x = maxt_z;

                if ((mint_x < U) && (maxt_x > L))
                {
                    L = mint_x;
                    U = maxt_x;

                    return true;
                }
                else
                    return false;
            }

            /// <summary>
            /// Resets to the same inverted empty box as Bbox(int).
            /// </summary>
            public void clear()
            {
                L[0] = L[1] = L[2] = 1e30f;
                U[0] = U[1] = U[2] = -1e30f;
            }

            /// <summary>
            /// Widens the box to include all three vertex positions.
            /// </summary>
            public void grow(ref Acc_Vertex a, ref Acc_Vertex b, ref Acc_Vertex c)
            {
                for (int xi = 0; xi < 3; ++xi)
                {
                    if (a.p[xi] < L[xi]) L[xi] = a.p[xi];
                    if (b.p[xi] < L[xi]) L[xi] = b.p[xi];
                    if (c.p[xi] < L[xi]) L[xi] = c.p[xi];
                    if (a.p[xi] > U[xi]) U[xi] = a.p[xi];
                    if (b.p[xi] > U[xi]) U[xi] = b.p[xi];
                    if (c.p[xi] > U[xi]) U[xi] = c.p[xi];
                }
            }

            /// <summary>
            /// Returns the axis of largest extent; x wins only when strictly largest. E.g. dx = dy
            /// = 5 and dz = 1 give 1, and equal y and z extents with a smaller x give 2.
            /// </summary>
            public int up()
            {
                float dx = U[0] - L[0];
                float dy = U[1] - L[1];
                float dz = U[2] - L[2];

                if ((dx > dy) && (dx > dz))
                    return 0;
                else if(dy <= dz)
                    return 2;
                else
                    return 1;
            }

            /// <summary>
            /// Center of the box along axis v.
            /// </summary>
            public float mid(int v)
            {
                return (U[v] + L[v]) / 2;
            }
        };

        /// <summary>
        /// Per-triangle record kept after the build: vertex indices into vertexData, material
        /// index, face normal, and the id reported as objID in IntersectionResult.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1, Size = 16)]
        struct Acc_TriangleIndexed
        {
            public uint a, b, c;
            public uint matIndex;
            public float nx, ny, nz;
            public uint id;

            public Acc_TriangleIndexed(uint d1, uint d2, uint d3, uint d4, Vector3 d5, uint d6)
            {
                a = d1;
                b = d2;
                c = d3;
                matIndex = d4;
                nx = (float)d5.x;
                ny = (float)d5.y;
                nz = (float)d5.z;
                id = d6;
            }
        }

        /// <summary>
        /// Build-time triangle: its bounds and the center of those bounds, which pack_bvh
        /// partitions on, plus its slot in triangleData.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1, Size = 40)]
        struct Acc_Triangle
        {
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]
            public float[] L;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]
            public float[] U;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3, ArraySubType = UnmanagedType.R4)]
            public float[] P;
            
            public int id;

            public Acc_Triangle(ref Acc_Vertex a, ref Acc_Vertex b, ref Acc_Vertex c, int id)
            {
                L = new float[3];
                U = new float[3];
                P = new float[3];

                L[0] = U[0] = a.p[0];
                L[1] = U[1] = a.p[1];
                L[2] = U[2] = a.p[2];

                for (int xi = 0; xi < 3; ++xi)
                {
                    if (b.p[xi] < L[xi]) L[xi] = b.p[xi];
                    if (c.p[xi] < L[xi]) L[xi] = c.p[xi];
                    if (b.p[xi] > U[xi]) U[xi] = b.p[xi];
                    if (c.p[xi] > U[xi]) U[xi] = c.p[xi];
                }

                // An axis along which the triangle is flat gets ±5e-5 padding, e.g. a triangle in
                // the plane z = 2 gets z bounds 1.99995 to 2.00005.
                for (int xi = 0; xi < 3; ++xi)
                {
                    if (Math.Abs(U[xi] - L[xi]) < 5e-5f)
                    {
                        L[xi] -= 5e-5f;
                        U[xi] += 5e-5f;
                    }
                }

                // P is the center of the bounds, not the average of the vertices.
                P[0] = (U[0] + L[0]) / 2;
                P[1] = (U[1] + L[1]) / 2;
                P[2] = (U[2] + L[2]) / 2;

                this.id = id;
            }
        };

        /// <summary>
        /// Triangle stored for intersection as a plane solved for its dominant axis plus 2D edge
        /// terms on the other two axes, so a hit test needs one division and no cross products.
        /// </summary>
        struct SAFE_TRIANGLE
        {
            float nu;
            float nv;
            float nd;
            uint axis;
            float bnu;
            float bnv;
            float au;
            public ushort transparent;
            public ushort alphaTexture;
            float cnu;
            float cnv;
            float av;
            public uint id;

            public SAFE_TRIANGLE(ref Acc_Vertex v1, ref Acc_Vertex v2, ref Acc_Vertex v3, uint id, bool isTransparent, bool hasAlphaTexture)
            {
                float[] a = new float[3];
                float[] b = new float[3];
                float[] e = new float[3];
                a[0] = v2.p[0] - v1.p[0];
                a[1] = v2.p[1] - v1.p[1];
                a[2] = v2.p[2] - v1.p[2];
                
                b[0] = v3.p[0] - v1.p[0];
                b[1] = v3.p[1] - v1.p[1];
                b[2] = v3.p[2] - v1.p[2];
                

                // e is b × a, normalized. Its sign does not matter, because the plane terms below
                // are ratios of its components.
                e[0] = b[1] * a[2] - b[2] * a[1];
                e[1] = b[2] * a[0] - b[0] * a[2];
                e[2] = b[0] * a[1] - b[1] * a[0];
                float n = (float)Math.Sqrt((e[0]) * (e[0]) + (e[1]) * (e[1]) + (e[2]) * (e[2]));
                e[0] /= n;
                e[1] /= n;
                e[2] /= n;
                

                // axis is the component of largest magnitude, so dividing by e[axis] is well
                // conditioned; for a unit normal its magnitude is at least 1/√3.
                axis = 2;
                float ex = Math.Abs(e[0]);
                float ey = Math.Abs(e[1]);
                float ez = Math.Abs(e[2]);
                
                if (ex > ey && ex > ez)
                    axis = 0;
                else if (ey > ez)
                    axis = 1;
                
                // u and v are the other two axes in cyclic order. Dividing the plane equation e·x
                // = e·v1 by e[axis] gives x[axis] + nu·x[u] + nv·x[v] = nd.
                int u = getmod[(int)axis + 1];
                int v = getmod[(int)axis + 2];
                float rr = 1.0f / e[(int)axis];
                nu = e[u] * rr;
                nv = e[v] * rr;
                nd = (e[0] * v1.p[0] + e[1] * v1.p[1] + e[2] * v1.p[2]) * rr;
                
                // bnu, bnv, cnu and cnv are Cramer's-rule terms that turn a hit point's (u, v)
                // offset from v1 into the weights of edges a = v2 - v1 and b = v3 - v1. au and av
                // are v1's coordinates on those axes.
                float rrr = 1.0f / (b[u] * a[v] - b[v] * a[u]);
                bnu = b[u] * rrr;
                bnv = -b[v] * rrr;
                cnu = a[v] * rrr;
                cnv = -a[u] * rrr;
                au = v1.p[u];
                av = v1.p[v];

                alphaTexture = hasAlphaTexture ? (ushort)1 : (ushort)0;
                // A texture with alpha also makes the triangle transparent, so shadow rays sample
                // it.
                transparent = (isTransparent | hasAlphaTexture) ? (ushort)1 : (ushort)0;
                this.id = id;
            }

            // triangleオブジェクトの交差判定
            public bool hit(ref RAY ry, ref float coeff1, ref float coeff2, ref float dist, ref uint objID)
            {
                // Substituting origin + k·dir into the projected plane equation gives the hit
                // distance k. A hit is rejected when k is negative or beyond dist, so dist acts as
                // the nearest distance found so far.
                int a = getmod[(int)axis + 1];
                int b = getmod[(int)axis + 2];

                float rr = 1
                     / (ry.dir[(int)axis] + (nu) * ry.dir[a]
                     + (nv) * ry.dir[b]);
                float k = ((nd)
                     - ry.origin[(int)axis] - (nu) * ry.origin[a]
                     - (nv) * ry.origin[b]) * rr;

                if ((k < 0) || (k > dist)) return false;

                float kaa, kbb;

                // kaa and kbb are the hit point's offsets from v1 on the two projected axes.
                kaa = ry.origin[a] + k * ry.dir[a] - au;
                kbb = ry.origin[b] + k * ry.dir[b] - av;

                // df1 is the weight of v2 and df2 the weight of v3; the point is inside when both
                // are non-negative and their sum is at most 1.
                float df1 = kbb * bnu + kaa * bnv;
                if (df1 < 0.0) return false;


                float df2 = kaa * cnu + kbb * cnv;
                if (df2 < 0.0) return false;
                if ((df1 + df2) > 1.0) return false;

                // Only an accepted hit writes the outputs, so a miss leaves the caller's nearest
                // hit intact.
                coeff1 = df1;
                coeff2 = df2;
                dist = k;
                objID = id;

                return true;
            }

            /// <summary>
            /// Bounded variant: tests against maxDist without narrowing it and returns only the
            /// weights.
            /// </summary>
            public bool hit(ref RAY ry, float maxDist, ref float coeff1, ref float coeff2)
            {
                int a = getmod[(int)axis + 1];
                int b = getmod[(int)axis + 2];
                float rr = 1
                     / (ry.dir[(int)axis] + (nu) * ry.dir[a]
                     + (nv) * ry.dir[b]);
                float k = ((nd) - ry.origin[(int)axis] - (nu) * ry.origin[a] - (nv) * ry.origin[b]) * rr;

                if ((k < 0) || (k > maxDist)) return false;

                float kaa, kbb;

                kaa = ry.origin[a] + k * ry.dir[a] - au;
                kbb = ry.origin[b] + k * ry.dir[b] - av;
                
                float df1, df2;

                df1 = kbb * bnu + kaa * bnv;
                if (df1 < 0.0) return false;


                df2 = kaa * cnu + kbb * cnv;
                // df2 may go down to -5e-5 here, so points just past the edge from v1 to v2 still
                // count.
                if (df2 < -5e-5f) return false;
                if ((df1 + df2) > 1.0) return false;

                coeff1 = df1;
                coeff2 = df2;

                return true;
            }
        };

        /// <summary>
        /// BVH node. Type 0, 1 or 2 marks an interior node split on that axis, whose children are
        /// at index and index + 1 and whose L holds the left child's upper plane and the right
        /// child's lower plane. Type 3 marks a leaf covering size triangles from offset in
        /// tris_bvh.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        struct SAFE_BVH
        { // バウンディングボックス + ポインタの構造

            public int type;
            
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2, ArraySubType = UnmanagedType.R4)] // ポインタ排除用
            public float[] L;

            public int index;

            public int offset;
            
            public int size;

            public SAFE_BVH(int ty)
            {
                type = ty;
                L = new float[2]; // ポインター排除用。右辺値はnew
                index = 0;
                offset = 0;
                size = 0;
            }
        };

        /// <summary>
        /// Traversal stack holding a node index and a saved [L, U] interval per pending entry.
        /// </summary>
        struct TMP_BVH
        {
            public int[] n;
            public float[] L;
            public float[] U;

            public TMP_BVH(int size)
            {
                n = new int[size];
                L = new float[size];
                U = new float[size];
            }
        };

        /// <summary>
        /// Output of Intersection, written only when a hit is found.
        /// </summary>
        public struct IntersectionResult
        {
            /// <summary>
            /// Hit point computed from the ray origin and the hit distance along the stored
            /// direction.
            /// </summary>
            public float pos_x;
            public float pos_y;
            public float pos_z;
            public float nrm_x;        // 頂点補間した法線
            public float nrm_y;        // 頂点補間した法線
            public float nrm_z;        // 頂点補間した法線
            public float tex_x;
            public float tex_y;
            public float fnrm_x;    // ポリゴン面の法線
            public float fnrm_y;    // ポリゴン面の法線
            public float fnrm_z;    // ポリゴン面の法線
            public IMaterial mat;
            /// <summary>
            /// Display-list number or triangle index, depending on which Compile built the
            /// structure.
            /// </summary>
            public uint objID;
        };
    }
}
