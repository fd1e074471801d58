/*
 * An eight-node hexahedral heat element: it stores node numbers and a material index, and fixes
 * node winding. It supplies the corner coordinates of its six faces and adds its local conduction
 * matrix into the structure's global stiffness. ComputeJacobians fills a static array of six 4x3
 * face matrices shared by all instances, so each call overwrites the previous result.
 * AssembleStiffness integrates over hexahedral Gauss points, builds an 8x8 local matrix and
 * scatters it through the node numbers. CheckOrientation reorders nodes in place and is meant to
 * run before the faces or stiffness are built from them.
 */
using System;
using System.Runtime.Serialization;
using DraraLio.FemMath;

namespace DraraLio.FemTopology
{
    /// <summary>
    /// 流体的八节点线性六面体单元
    /// </summary>
    [Serializable()]
    class EleHeatPrism8 : FemEleBase, ISerializable, ICloneable
    {
        /// <summary>
        /// 默认构造函数
        /// </summary>
        public EleHeatPrism8()
            : base(new int[] { -1, -1, -1, -1, -1, -1, -1, -1 })
        { }

        /// <summary>
        /// 构造前先初始化一个节点数组
        /// </summary>
        public EleHeatPrism8(int n1, int n2, int n3, int n4, int n5, int n6, int n7, int n8, int matIndex)
            : base(new int[] { n1, n2, n3, n4, n5, n6, n7, n8 })
        {
            // The material index is later used to look up rho and cp and is written by
            // ToModelString.
            matInd = matIndex;
        }

        /// <summary>
        /// 拷贝构造函数 
        /// </summary>
        /// <param name="other"></param>
        public EleHeatPrism8(EleHeatPrism8 other)
            : base(other) { }

        /// <summary>
        /// 用于序列化的构造函数
        /// </summary>
        /// <param name="info">序列化信息</param>
        /// <param name="context">流文本</param>
        protected EleHeatPrism8(SerializationInfo info, StreamingContext context)
            : base(info, context) { }

        /// <summary>
        /// 用于求这类六面体水平三轴向平均三次分的三维数组
        /// </summary>
        private static readonly FemMatrix[] cc = 
            { 
                new FemMatrix(4,3), new FemMatrix(4,3), new FemMatrix(4,3), 
                new FemMatrix(4,3), 
                new FemMatrix(4,3), new FemMatrix(4,3)
            };

        /// <summary>
        /// 执行深拷贝
        /// </summary>
        /// <returns>克隆后的新对象</returns>
        public object Clone()
        {
            // Clones through the copy constructor.
            return new EleHeatPrism8(this);
        }

        /// <summary>
        /// 执行反序列化之后得到的用空属性对象
        /// </summary>
        /// <param name="info">序列化的信息</param>
        /// <param name="context">流文本</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Adds no fields of its own, so the base data is all that is serialized.
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// 求体
        /// </summary>
        /// <param name="strc">运行结构</param>
        /// <returns>一个矩阵的数组</returns>
        internal override FemMatrix[] ComputeJacobians(FemBaseStructure strc)
        {
            // 第1列到第4列
            for (int i = 1; i <= 4; i++)
            {
                // 局部坐标矩阵第1平面
                cc[0][5 - i, 1] = strc.m_coords[this[i], 1];
                // Bottom face: node positions 1..4 fill rows 4..1, which reverses their order.
                cc[0][5 - i, 2] = strc.m_coords[this[i], 2];
                cc[0][5 - i, 3] = strc.m_coords[this[i], 3];
            }
            // 第5列到第8列
            for (int i = 1; i <= 4; i++)
            {
                // 局部坐标矩阵第一平面
                cc[5][i, 1] = strc.m_coords[this[i + 4], 1];
                // Top face: node positions 5..8 fill rows 1..4 in order.
                cc[5][i, 2] = strc.m_coords[this[i + 4], 2];
                cc[5][i, 3] = strc.m_coords[this[i + 4], 3];
            }

            // 对称、正交且约定一条侧边重合的两个四边形，分别用来定义
            // 沿平面主轴方向的中间三维数组第一层、第三层
            for (int j = 0; j < 4; j++)
            {
                // 表示下标+1
                int k = (j + 1) % 4;
                // 局部坐标矩阵第一平面
                cc[j + 1][1, 1] = strc.m_coords[this[j + 1], 1];
                // Side face j takes node positions j+1, k+1, k+5 and j+5, with k=(j+1)%4. Example
                // j=3: k=0, so the face uses nodes 4, 1, 5 and 8.
                cc[j + 1][1, 2] = strc.m_coords[this[j + 1], 2];
                cc[j + 1][1, 3] = strc.m_coords[this[j + 1], 3];

                cc[j + 1][2, 1] = strc.m_coords[this[k + 1], 1];
                cc[j + 1][2, 2] = strc.m_coords[this[k + 1], 2];
                cc[j + 1][2, 3] = strc.m_coords[this[k + 1], 3];

                cc[j + 1][3, 1] = strc.m_coords[this[k + 5], 1];
                cc[j + 1][3, 2] = strc.m_coords[this[k + 5], 2];
                cc[j + 1][3, 3] = strc.m_coords[this[k + 5], 3];

                cc[j + 1][4, 1] = strc.m_coords[this[j + 5], 1];
                cc[j + 1][4, 2] = strc.m_coords[this[j + 5], 2];
                cc[j + 1][4, 3] = strc.m_coords[this[j + 5], 3];
            }
            // The same static array is returned on every call, so callers must use it before the
            // next call.
            return cc;
        }

        /// <summary>
        /// 完整性检验
        /// </summary>
        /// <param name="coords">整个网格的节点信息</param>
        public void CheckOrientation(FemCoordinateTable coords)
        {
            // Nodes 0, 1 and 2 define the bottom plane, and node 4 is a top node tested against
            // it.
            int i = nodes[0];
            FemVector p = new FemVector(coords[i, 1], coords[i, 2], coords[i, 3]);
            i = nodes[1];
            FemVector p1 = new FemVector(coords[i, 1], coords[i, 2], coords[i, 3]);
            i = nodes[2];
            FemVector p2 = new FemVector(coords[i, 1], coords[i, 2], coords[i, 3]);
            i = nodes[4];
            FemVector p3 = new FemVector(coords[i, 1], coords[i, 2], coords[i, 3]);

            FemVector v1 = FemVector.Subtract(p1, p);
            FemVector v2 = FemVector.Subtract(p2, p);
            FemVector v = FemVector.CrossProduct(v1, v2);
            // The normal v follows the winding 0→1→2. A negative q beyond 1e-7 puts the top on the
            // other side, and near-zero values are treated as correct.
            double q = FemVector.GetDistancePlanePoint(p, v, p3);
            // 如果是上底面，那么调换一下点
            // 上下面的方向是反的，从内向外的方向。
            if (q < 0 && Math.Abs(q) > 0.0000001)
            {
                // Swapping 1↔3 and 5↔7 reverses the winding of both quads while keeping nodes 0
                // and 4, so the top and bottom stay matched.
                int swt = nodes[1];
                nodes[1] = nodes[3];
                nodes[3] = swt;

                swt = nodes[5];
                nodes[5] = nodes[7];
                nodes[7] = swt;
            }
        }

        /// <summary>
        /// 顺序号及节点同一为整数
        /// </summary>
        /// <param name="index">单元的顺序号</param>
        /// <returns>一个字符串</returns>
        internal override string ToModelString(int index)
        {
            // Passes the running index, the material index and all eight node numbers to the line
            // format.
            return string.Format(A.GI.L(8478), new object[] { index, matInd, nodes[0], nodes[1], nodes[2], nodes[3], nodes[4], 
                nodes[5], nodes[6], nodes[7]});
        }

        /// <summary>
        /// 线性六面体
        /// </summary>
        /// <param name="strc">结构件</param>
        internal override void AssembleStiffness(FemBaseStructure strc)
        {
            // n is the node count and width the spatial dimension. ind is the step of the row and
            // column counters j and s, so with ind=1 they follow ci and cj.
            int n = 8;
            int ind = 1;
            int width = 3;
            double r = 0.0;
            double che = 0.0;
            double sk = 0.0;
            FemMatrix p = new FemMatrix(4, n);
            FemMatrix w = new FemMatrix(width, width);
            FemMatrix tp = new FemMatrix(n, n, 0.0);
            FemVector t1 = new FemVector(width);
            FemVector t2 = new FemVector(width);
            FemVector t3 = new FemVector(width);
            FemVector gravity = new FemVector(n);
            FemMatrix kq = new FemMatrix(n, n);
            FemMatrix da = null;

            // 计算坐标 输出到 da
            GetNodeCoordinates(strc, ref da);
            FemMatrix t03 = null;
            int numOfPt = 0;
            // 基于2阶的整数
            FemEleBase.GetHexIntegrationPoints(2, ref numOfPt, ref t03);

            for (int i = 1; i <= numOfPt; i++)
            {
                // Column i of t03 holds a Gauss point, and row 4 holds its weight. HexaTransform
                // fills r and the shape-function rows of p for that point.
                FemEleBase.HexaTransform(t03.GetColumnVector(i), ref r, ref p, da, width);

                // 获得包含高斯积分权重的局部几何
                r = r * t03[4, i];

                // 里面改变 w,p
                GetMaterialMatrix(strc, da, tp, t1, p, t2, t3, w, 3, 1, 8);

                double jcb = 0.0;
                for (int ci = 1; ci <= n; ci++)
                {
                    // jcb sums row 4 of p against column 4 of tp over the eight nodes.
                    jcb += p[4, ci] * tp[ci, 4];
                }
                // Both values are read per integration point from the element's material.
                double mu = strc.m_materials.getRho(matInd);
                double ro = strc.m_materials.getCp(matInd);
                // 设定矩阵编号。从1开始
                int j = 1;

                // 强制将对应的单元添加到全局刚度里
                for (int ci = 1; ci <= n; ci++)
                {
                    // t5, t6 and t7 are row 1, 2 and 3 of w applied to the gradient of node ci,
                    // scaled by the weighted factor r.
                    double t5 = (w[1, 1] * p[1, ci] +
                                    w[1, 2] * p[2, ci] +
                                    w[1, 3] * p[3, ci]
                                    ) * r;
                    double t6 = (w[2, 1] * p[1, ci] +
                                    w[2, 2] * p[2, ci] +
                                    w[2, 3] * p[3, ci]
                                    ) * r;
                    double t7 = (w[3, 1] * p[1, ci] +
                                    w[3, 2] * p[2, ci] +
                                    w[3, 3] * p[3, ci]
                                    ) * r;
                    double t4 = mu * ro * p[4, ci] * r;

                    gravity[j] = gravity[j] - t5 * t2[1] - t6 * t2[2] - t7 * t2[3]
                                    - t4 * (che * jcb + sk * tp[ci, 4]);

                    t4 = 0 * t4;
                    t5 = 1 * t5;
                    t6 = t6 * 1;
                    t7 = t7 * 1;

                    kq[j, j] = kq[j, j] + t4 * sk;

                    int s = 1;
                    for (int cj = 1; cj <= n; cj++)
                    {
                        // Adds the dot product of w times the gradient of ci with the gradient of
                        // cj, so kq[cj, ci] builds up the conduction coupling summed over all
                        // Gauss points.
                        kq[s, j] = kq[s, j] + t5 * p[1, cj] +
                                                           t6 * p[2, cj] +
                                                           t7 * p[3, cj] +
                                                           t4 * p[4, cj] * che;
                        s = s + ind;
                    }

                    j = j + ind;
                }
            }

            for (int ri = 1; ri <= n; ri++)
            {
                for (int rj = 1; rj <= n; rj++)
                {
                    // Local row and column ri map to global node nodes[ri-1]. Contributions add to
                    // what other elements have already placed, so shared nodes accumulate.
                    strc.m_stiffness[nodes[ri - 1], nodes[rj - 1]] =
                        strc.m_stiffness[nodes[ri - 1], nodes[rj - 1]] + kq[ri, rj];
                }
            }
        }
    }
}
