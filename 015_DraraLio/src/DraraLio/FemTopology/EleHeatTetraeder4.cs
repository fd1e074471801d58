/*
 * Linear four-node tetrahedral element for heat conduction. AssembleStiffness reads the node
 * coordinates and integrates with the four-point tetrahedral rule, calling TetraTransform and
 * GetMaterialMatrix from the base class at each point. It then adds the 4×4 conductivity matrix
 * into the structure's global stiffness matrix by node number, since each node carries one
 * unknown. AdjustNodeOrder can reorder the nodes from their coordinates beforehand.
 * ComputeJacobians fills matrices that are shared by all instances.
 */
using System;
using System.Runtime.Serialization;
using DraraLio.FemMath;
namespace DraraLio.FemTopology
{
    /// <summary>
    /// Tetraeder 4 节点(线性)单元
    /// </summary>
    [Serializable()]
    class EleHeatTetraeder4 : FemEleBase, ISerializable, ICloneable
    {
        /// <summary>
        /// 雅可比矩阵
        /// </summary>
        private static readonly FemMatrix[] jaccob = new FemMatrix[4] { new FemMatrix(3, 3), new FemMatrix(3, 3), new FemMatrix(3, 3), new FemMatrix(3, 3) };

        /// <summary>
        /// 构造函数
        /// </summary>
        public EleHeatTetraeder4()
            : base(new int[] { -1, -1, -1, -1 })
        { }
                
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="n1">节点1</param>
        /// <param name="n2">节点2</param>
        /// <param name="n3">节点3</param>
        /// <param name="n4">节点4</param>
        /// <param name="material">材料序号</param>
        public EleHeatTetraeder4(int n1, int n2, int n3, int n4, int material)
            : base(new int[] { n1, n2, n3, n4 })
        {
            // Material index used to look up rho, Cp and conductivities in the structure's
            // material table. The parameterless constructor leaves it at the base default of −1
            // and sets all four nodes to −1.
            this.matInd = material;
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="m">母体</param>
        public EleHeatTetraeder4(EleHeatTetraeder4 m)
            : base(m)
        {
        }

        /// <summary>
        /// 序列化构造函数
        /// </summary>
        /// <param name="info">序列化Info对象</param>
        /// <param name="context">序列化Context对象</param>
        protected EleHeatTetraeder4(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }


        #region 克隆
        /// <summary>
        /// 克隆
        /// </summary>
        /// <returns>克隆结果</returns>
        public object Clone()
        {
            // Copies the node numbers and material index through the base copy constructor, so the
            // clone owns its own node array.
            return new EleHeatTetraeder4(this);
        }

        #endregion


        #region ISerializable 接口实现
        /// <summary>
        /// 实现 ISerializable 接口的GetObjectData方法
        /// 以将对象序列化为 SerializationInfo 对象
        /// </summary>
        /// <param name="info">序列化Info对象</param>
        /// <param name="context">序列化Context对象</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        #region 公共方法


        /// <summary>
        /// 计算雅克比矩阵
        /// </summary>
        /// <param name="fem">膜型结构</param>
        /// <returns>雅克比矩阵</returns>
        internal override FemMatrix[] ComputeJacobians(FemBaseStructure fem)
        {
            // The four matrices are static, so every element and every call writes the same
            // storage. A caller must use the returned array before the next call on any
            // tetrahedron.
            FemMatrix T0 = jaccob[0], T1 = jaccob[1], T2 = jaccob[2], T3 = jaccob[3];
            // this[1] is the 1-based node position, and the values read are the raw coordinates of
            // nodes 1 to 4 in turn, not differences between nodes.
            int ind = this[1];
            double x21 = fem.m_coords[ind, 1];
            double y21 = fem.m_coords[ind, 2];
            double z21 = fem.m_coords[ind, 3];

            ind = this[2];
            double x32 = fem.m_coords[ind, 1];
            double y32 = fem.m_coords[ind, 2];
            double z32 = fem.m_coords[ind, 3];

            ind = this[3];
            double x43 = fem.m_coords[ind, 1];
            double y43 = fem.m_coords[ind, 2];
            double z43 = fem.m_coords[ind, 3];

            ind = this[4];
            double x14 = fem.m_coords[ind, 1];
            double y14 = fem.m_coords[ind, 2];
            double z14 = fem.m_coords[ind, 3];
            
            // Each matrix takes three of the four nodes as rows, with x, y, z as columns: T0 uses
            // nodes 1, 2, 3; T1 uses 1, 3, 4; T2 uses 1, 4, 2; T3 uses 2, 4, 3.
            T0[1, 1] = x21;
            T0[1, 2] = y21;
            T0[1, 3] = z21;
            T0[2, 1] = x32;
            T0[2, 2] = y32;
            T0[2, 3] = z32;
            T0[3, 1] = x43;
            T0[3, 2] = y43;
            T0[3, 3] = z43;

            T1[1, 1] = x21;
            T1[1, 2] = y21;
            T1[1, 3] = z21;
            T1[2, 1] = x43;
            T1[2, 2] = y43;
            T1[2, 3] = z43;
            T1[3, 1] = x14;
            T1[3, 2] = y14;
            T1[3, 3] = z14;

            T2[1, 1] = x21;
            T2[1, 2] = y21;
            T2[1, 3] = z21;
            T2[2, 1] = x14;
            T2[2, 2] = y14;
            T2[2, 3] = z14;
            T2[3, 1] = x32;
            T2[3, 2] = y32;
            T2[3, 3] = z32;

            T3[1, 1] = x32;
            T3[1, 2] = y32;
            T3[1, 3] = z32;
            T3[2, 1] = x14;
            T3[2, 2] = y14;
            T3[2, 3] = z14;
            T3[3, 1] = x43;
            T3[3, 2] = y43;
            T3[3, 3] = z43;

            return jaccob;
        }

        /// <summary>
        /// 调整单元节点顺序(以符合右手准则)
        /// </summary>
        /// <param name="coords">节点坐标表</param>
        public void AdjustNodeOrder(FemCoordinateTable coords)
        {
            // nodes is 0-based, so nodes[0] is the same node as this[1].
            int tmpInd = this.nodes[0];
            FemVector p1 = new FemVector(coords[tmpInd, 1], coords[tmpInd, 2], coords[tmpInd, 3]);
            tmpInd = this.nodes[1];
            FemVector p2 = new FemVector(coords[tmpInd, 1], coords[tmpInd, 2], coords[tmpInd, 3]);
            tmpInd = this.nodes[2];
            FemVector p3 = new FemVector(coords[tmpInd, 1], coords[tmpInd, 2], coords[tmpInd, 3]);
            tmpInd = this.nodes[3];
            FemVector p4 = new FemVector(coords[tmpInd, 1], coords[tmpInd, 2], coords[tmpInd, 3]);
            // v3 = (p2 − p1) × (p3 − p1) is the normal of the face through the first three nodes.
            // Its direction follows the right-hand rule on the order 1 → 2 → 3.
            FemVector v1 = FemVector.Subtract(p2, p1);
            FemVector v2 = FemVector.Subtract(p3, p1);
            FemVector v3 = FemVector.CrossProduct(v1, v2);
            double dist = FemVector.GetDistancePlanePoint(p1, v3, p4);
            // A value below −1e-7 puts node 4 on the negative side of that face. Swapping nodes 2
            // and 3 reverses the normal, so node 4 then lies on its positive side. Positive
            // values, and values within 1e-7 of zero (a nearly flat element), leave the order
            // unchanged.
            if (dist < -1e-7)
            {
                int ind = this.nodes[1];
                this.nodes[1] = this.nodes[2];
                this.nodes[2] = ind;
            }
        }

        /// <summary>
        /// 导出 Model 格式
        /// </summary>
        /// <param name="count">计数</param>
        /// <returns>Model 字符串</returns>
        internal override string ToModelString(int count)
        {
            // Passes the counter, the material index and the four node numbers, in that order, to
            // a format text looked up by number.
            return string.Format(A.GI.L(8563), count, matInd, this.nodes[0], this.nodes[1], this.nodes[2], this.nodes[3]);
        }

        /// <summary>
        /// 计算单元刚度矩阵
        /// </summary>
        /// <param name="fem">热传导问题</param>
        internal override void AssembleStiffness(FemBaseStructure fem)
        {
            // em is the number of nodes per element and dm the number of unknowns per node. With
            // dm = 1, local row and column indices equal the node positions 1 to 4.
            int em = 4;
            int dm = 1;
            double detJac = 0.0;
            double delT = 0.0;
            double sigma = 0.0;
            // cart receives the output of TetraTransform: rows 1–3 hold shape-function derivatives
            // in x, y, z, row 4 the shape values, and column 5 the bubble term. It therefore needs
            // at least five columns.
            FemMatrix cart = new FemMatrix(4, 8);
            FemMatrix elemT = new FemMatrix(3, 3);
            // nodeValues is not written in this method, so the gradient and the point value
            // derived from it come from its initial contents.
            FemMatrix nodeValues = new FemMatrix(4, 8, 0.0);
            FemVector flux = new FemVector(3), body = new FemVector(3), stress = new FemVector(3);
            FemVector vecT = new FemVector(em);
            FemMatrix local = new FemMatrix(4, 4);
            FemMatrix coords = null;
            GetNodeCoordinates(fem, ref coords);
            FemMatrix cm = null;
            int num = 0;
            // Rule type 2 gives four points, and every one of their weights is 1/24.
            FemEleBase.GetTetraIntegrationPoints(2, ref num, ref cm);
            for (int i = 1; i <= num; i++)
            {
                FemEleBase.TetraTransform(coords, cm.GetRowVector(i), ref detJac, ref cart);
                // Multiplying by the point weight turns detJac into the integration factor. With
                // four weights of 1/24 the factors sum to 1/6 of detJac. Row 5, column 1 is used
                // for every point, which matches because all type-2 weights are equal.
                detJac = detJac * cm[5, 1];
                // Arguments map to base parameters as follows: coords → H, nodeValues → stress,
                // flux → xji, cart → du, body → eps, stress → stres, elemT → c. elemT receives the
                // conductivity matrix and body the gradient.
                GetMaterialMatrix(fem, coords, nodeValues, flux, cart, body, stress, elemT, 3, 1, 4);

                double value = 0.0;
                for (int j = 1; j <= em; j++)
                {
                    value = value + cart[4, j] * nodeValues[j, 4];
                }

                double temp = fem.m_materials.getRho(matInd);
                double factor = fem.m_materials.getCp(matInd);
                int row = 1;
                for (int j = 1; j <= em; j++)
                {
                    // dinxa, dintxa and dintha are the x, y, z components of elemT · ∇N_j, each
                    // scaled by the integration factor.
                    double dinxa = (elemT[1, 1] * cart[1, j] + elemT[1, 2] * cart[2, j] + elemT[1, 3] * cart[3, j]) * detJac;
                    double dintxa = (elemT[2, 1] * cart[1, j] + elemT[2, 2] * cart[2, j] + elemT[2, 3] * cart[3, j]) * detJac;
                    double dintha = (elemT[3, 1] * cart[1, j] + elemT[3, 2] * cart[2, j] + elemT[3, 3] * cart[3, j]) * detJac;
                    double cint1 = temp * factor * cart[4, j] * detJac;
                    vecT[row] = vecT[row] - dinxa * body[1] - dintxa * body[2] - dintha * body[3] - cint1 * (delT * value + sigma * nodeValues[j, 4]);

                    cint1 = cint1 * 0;
                    local[row, row] = local[row, row] + cint1 * sigma;
                    int k = 1;
                    for (int n = 1; n <= em; n++)
                    {
                        // With dm = 1, k equals n, so this adds ∇N_n · C · ∇N_j times the factor
                        // to entry (n, j). GetMaterialMatrix builds C symmetric, so local stays
                        // symmetric.
                        local[k, row] = local[k, row] + dinxa * cart[1, n] + dintxa * cart[2, n] + dintha * cart[3, n] + cint1 * cart[4, n] * delT;
                        k = k + dm;
                    }
                    row = row + dm;
                }
            }

            // Scatters local entry (i, j) into global entry (node i, node j). Node numbers serve
            // directly as global indices because each node has one unknown. Entries for nodes
            // shared with neighbouring elements accumulate.
            for (int i = 1; i <= 4; ++i)
            {
                for (int j = 1; j <= 4; ++j)
                {
                    fem.m_stiffness[nodes[i - 1], nodes[j - 1]] = fem.m_stiffness[nodes[i - 1], nodes[j - 1]] + local[i, j];
                }
            }
        }
        #endregion
    }
}
