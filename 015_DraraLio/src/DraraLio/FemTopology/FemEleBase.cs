/*
 * Base class for finite elements. It holds an element's node numbers and material index and
 * supplies shared numerics that concrete elements call from their overrides. The static
 * integration routines give points and weights for hexahedra and tetrahedra. HexaTransform and
 * TetraTransform turn a point into shape values, Cartesian derivatives and a Jacobian determinant,
 * and GetMaterialMatrix builds the conductivity matrix, gradient and heat flux at that point. A
 * typical element calls GetNodeCoordinates, then an integration routine, then a transform and
 * GetMaterialMatrix per point.
 */
using System;
using System.Runtime.Serialization;
using DraraLio.FemMath;
namespace DraraLio.FemTopology
{
    /// <summary>
    /// 所有单元的基类
    /// </summary>
    [Serializable()]
    internal abstract class FemEleBase : ISerializable
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="n">单元节点号集合</param>
        public FemEleBase(int[] n)
        {
            // The array is kept, not copied, so the caller must not reuse it for another element.
            this.nodes = n;
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="l">母体</param>
        public FemEleBase(FemEleBase l)
        {
            // A fresh array lets the copy's node numbers change independently. Tag is not carried
            // over.
            nodes = new int[l.nodes.Length];
            for (int i = 0; i < l.nodes.Length; i++)
            {
                this.nodes[i] = l.nodes[i];
            }
            matInd = l.matInd;
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="info">序列化Info对象</param>
        /// <param name="context">序列化Context对象</param>
        protected FemEleBase(SerializationInfo info, StreamingContext context)
        {
        }

        #region 私有数据

        /// <summary>
        /// Index 0 is padding so that j = 1..4 index directly. Together, (eta[j], et[j]) give the
        /// corner signs (−1,−1), (1,−1), (1,1), (−1,1).
        /// </summary>
        private static double[] et = new double[] { 0.0, -1, -1, 1, 1 };
        private static double[] eta = new double[] { 0.0, -1, 1, 1, -1 };
        #endregion

        #region ISerializable 接口实现
        /// <summary>
        /// 实现 ISerializable 接口的GetObjectData方法
        /// 以将对象序列化为 SerializationInfo 对象
        /// </summary>
        /// <param name="info">序列化Info对象</param>
        /// <param name="context">序列化Context对象</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
        }
        #endregion

        #region 属性

        /// <summary>
        /// 取/设置某一不可修改的节点序号
        /// </summary>
        /// <param name="i">一个有效的索引节点</param>
        /// <returns>指定索引节点的序号</returns>
        public int this[int i]
        {
            get
            {
                // Position i is 1-based: this[1] is nodes[0].
                return nodes[i - 1];
            }
            set
            {
                nodes[i - 1] = value;
            }
        }
        
        /// <summary>
        /// 取/设置额外数据
        /// </summary>
        public object Tag
        {
            get
            {
                return tag;
            }
            set
            {
                tag = value;
            }
        }

        /// <summary>
        /// 取/设置单元材料序列号
        /// </summary>
        public int MatInd
        {
            get { return matInd; }
            set { matInd = value; }
        }
        #endregion

        #region 虚拟方法
        /// <summary>
        /// 计算雅克比矩阵
        /// </summary>
        /// <returns>雅克比矩阵</returns>
        internal virtual FemMatrix[] ComputeJacobians(FemBaseStructure fem)
        {
            // Returns null unless the element overrides this.
            return null;
        }

        /// <summary>
        /// 输出到Model格式
        /// </summary>
        /// <param name="count">计数</param>
        /// <returns>Model 字符串</returns>
        internal virtual string ToModelString(int count)
        {
            // Elements without their own export throw here, with a message looked up by number.
            throw (new Exception(A.GI.L(8651)));
        }

        /// <summary>
        /// 计算单元刚度阵
        /// </summary>
        /// <param name="fem">膜型结构</param>
        internal virtual void AssembleStiffness(FemBaseStructure fem)
        {
        }

        /// <summary>
        /// 获取六面体积分参数
        /// </summary>
        /// <param name="type">积分类型：1为1点，小于9为8点，9为9点，其余为4点</param>
        /// <param name="num">积分点的个数</param>
        /// <param name="cm">单元积分算子</param>
        internal static void GetHexIntegrationPoints(int type, ref int num, ref FemMatrix cm)
        {
            // Output layout: rows 1–3 hold each point's ξ, η, ζ and row 4 its weight, one column
            // per point. In every branch the weights sum to 8, the volume of the [−1,1]³ cube. cm
            // is reused when its shape already matches, so a caller can keep one buffer across
            // calls.
            int i;
            if (type == 1)
            {
                if (cm == null || cm.Rows != 4 || cm.Columns != 1)
                {
                    cm = new FemMatrix(4, 1);
                }

                num = 1;
                for (i = 1; i <= 3; ++i)
                    cm[i, 1] = 0;

                cm[4, 1] = 8;
            }
            else if (type < 9)
            {
                // Any type below 9 other than 1, including 0 and negatives, gets this eight-point
                // rule.
                if (cm == null || cm.Rows != 4 || cm.Columns != 8)
                {
                    cm = new FemMatrix(4, 8);
                }

                num = 8;
                // 1/√3 ≈ 0.5774. Points 1–4 lie at ζ = +1/√3 and points 5–8 at ζ = −1/√3, with the
                // same ξ, η corners; each has weight 1.
                double temp = 1 / Math.Sqrt(3);
                for (int j = 1; j <= 4; ++j)
                {
                    cm[1, j] = eta[j] * temp;
                    cm[1, j + 4] = cm[1, j];

                    cm[2, j] = et[j] * temp;
                    cm[2, j + 4] = cm[2, j];

                    cm[3, j] = temp;
                    cm[3, j + 4] = -temp;

                    cm[4, j] = 1;
                    cm[4, j + 4] = 1;
                }
            }
            else if (type == 9)
            {
                if (cm == null || cm.Rows != 4 || cm.Columns != 9)
                {
                    cm = new FemMatrix(4, 9);
                }

                num = 9;
                double temp = 1 / Math.Sqrt(3);
                for (i = 1; i <= 4; ++i)
                {
                    cm[1, i] = eta[i] * temp;
                    cm[1, i + 4] = cm[1, i];

                    cm[2, i] = et[i] * temp;
                    cm[2, i + 4] = cm[2, i];

                    cm[3, i] = temp;
                    cm[3, i + 4] = -temp;

                    // Eight points weigh 5/9 each and the centre 32/9: 8 · 5/9 + 32/9 = 72/9 = 8.
                    cm[4, i] = 5.0 / 9;
                    cm[4, i + 4] = 5.0 / 9;
                }

                cm[1, 9] = 0;
                cm[2, 9] = 0;
                cm[3, 9] = 0;
                cm[4, 9] = 32.0 / 9;
            }
            else
            {
                if (cm == null || cm.Rows != 4 || cm.Columns != 4)
                {
                    cm = new FemMatrix(4, 4);
                }

                // Any type above 9 gives four points with weight 2 each. Row 2 first copies row 1,
                // then its columns 3 and 4 are overwritten. With t = 1/√3 this yields the points
                // (−t,−t,−t), (t,t,−t), (t,−t,t) and (−t,t,t).
                num = 4;
                double temp = 1 / Math.Sqrt(3);
                for (i = 1; i <= 4; ++i)
                {
                    cm[1, i] = eta[i] * temp;
                    cm[2, i] = cm[1, i];

                    cm[3, i] = et[i] * temp;

                    cm[4, i] = 2;
                }

                cm[2, 3] = -temp;
                cm[2, 4] = temp;
            }
        }

        /// <summary>
        /// 获取四面体积分参数
        /// </summary>
        /// <param name="type">积分类型：1为1点，2为4点，3为11点</param>
        /// <param name="num">积分点的个数</param>
        /// <param name="cm">单元积分算子</param>
        internal static void GetTetraIntegrationPoints(int type, ref int num, ref FemMatrix cm)
        {
            // Output layout: rows 1–4 hold the barycentric coordinates L1..L4 of each point and
            // row 5 its weight. The weights sum to 1/6, the volume of the reference tetrahedron.
            // Row 4 is recomputed at the end as 1 − L1 − L2 − L3.
            int i;
            if (type == 1)
            {
                if (cm == null || cm.Rows != 5 || cm.Columns != 1)
                {
                    cm = new FemMatrix(5, 1);
                }

                // One point at the centroid: all L = 0.25, weight 1/6.
                num = 1;
                for (i = 1; i <= 4; ++i)
                    cm[i, 1] = 0.25;

                cm[5, 1] = 1.0 / 6.0;
            }
            else if (type == 2)
            {
                if (cm == null || cm.Rows != 5 || cm.Columns != 4)
                {
                    cm = new FemMatrix(5, 4);
                }

                // Four points, each with one coordinate 0.5854… and the rest 0.1381…. The diagonal
                // assignment makes point i lean towards node i. Weights: 4 × 1/24 = 1/6.
                num = 4;
                cm[5, 4] = 1.0 / 24;
                for (i = 1; i <= 4; ++i)
                {
                    for (int j = 1; j <= 4; ++j)
                    {
                        cm[i, j] = 0.1381966011250105;
                    }

                    cm[i, i] = 0.5854101966249659;
                    cm[5, i] = cm[5, 4];
                }
            }
            else if (type == 3)
            {
                if (cm == null || cm.Rows != 5 || cm.Columns != 11)
                {
                    cm = new FemMatrix(5, 11);
                }

                // Eleven points: columns 1–4 are the vertices, 5–10 the edge midpoints and 11 the
                // centroid. For example, column 5 gets 0.5 in rows 1 and 2, so it is the midpoint
                // of nodes 1–2. Column 7 has only row 3 = 0.5, so row 4 becomes 0.5, the midpoint
                // of nodes 3–4.
                num = 11;
                for (i = 1; i <= 3; ++i)
                {
                    for (int j = 1; j <= 10; ++j)
                        cm[i, j] = 0;

                    cm[i, i] = 1;
                    cm[i, i + 4] = 0.5;
                    cm[i, i + 7] = 0.5;
                    cm[i, 11] = 0.25;
                }

                cm[2, 5] = 0.5;
                cm[3, 6] = 0.5;
                cm[1, 10] = 0.5;
                // Weights: 4 · 1/360 + 6 · 1/90 + 8/90 = 1/90 + 6/90 + 8/90 = 15/90 = 1/6.
                for (i = 1; i <= 4; ++i)
                    cm[5, i] = 1.0 / 360;

                for (i = 5; i <= 10; ++i)
                    cm[5, i] = 1.0 / 90;

                cm[5, 11] = 8.0 / 90;
            }
            // Runs over the num columns set above. For a type outside 1–3, num and cm stay as the
            // caller passed them.
            for (int i1 = 1; i1 <= num; ++i1)
            {
                cm[4, i1] = 1 - (cm[1, i1] + cm[2, i1] + cm[3, i1]);
            }
        }

        /// <summary>
        /// 获取单元节点坐标
        /// </summary>
        /// <param name="fem">膜体结构</param>
        /// <param name="cm">节点坐标矩阵</param>
        protected void GetNodeCoordinates(FemBaseStructure fem, ref FemMatrix cm)
        {
            // Column i holds x, y, z of the element's i-th node. The buffer is replaced only when
            // its shape does not match.
            if (cm == null || cm.Rows != 3 || cm.Columns != nodes.Length)
            {
                cm = new FemMatrix(3, nodes.Length);
            }
            for (int i = 1; i <= nodes.Length; ++i)
            {
                cm[1, i] = fem.m_coords[nodes[i - 1], 1];
                cm[2, i] = fem.m_coords[nodes[i - 1], 2];
                cm[3, i] = fem.m_coords[nodes[i - 1], 3];
            }
        }

        /// <summary>
        /// 计算坐标变换矩阵
        /// </summary>
        /// <param name="vt">当前积分点(x,y,z,w)</param>
        /// <param name="detJac">雅克比矩阵的行列式</param>
        /// <param name="thSphape">形状函数对X,Y,Z求导数</param>
        /// <param name="tz">行矩阵 坐标 x,y,z</param>
        /// <param name="type">小于3时只计算形状函数</param>
        internal static void HexaTransform(FemVector vt, ref double detJac, ref FemMatrix thSphape, FemMatrix tz, int type)
        {
            // vt holds the local point (ξ, η, ζ), and t1..t6 are 1 ± each of its coordinates.
            FemMatrix complexMx = new FemMatrix(3, 3);
            FemMatrix cm = new FemMatrix(3, 3);

            double t1 = 1 + vt[1];
            double t2 = 1 - vt[1];
            double t3 = 1 + vt[2];
            double t4 = 1 - vt[2];
            double t5 = 1 + vt[3];
            double t6 = 1 - vt[3];

            //对于节点1
            double r = 0.125 * t2 * t4;
            // Each block fills two nodes that share a corner in ξ and η, one on each ζ face. Row 4
            // gets the trilinear shape value; for example, column 1 is 0.125(1−ξ)(1−η)(1−ζ), and
            // at the centre every value is 0.125. Rows 1–3 get the ξ, η, ζ derivatives, with node
            // pairs sharing one magnitude and opposite signs. Across the four blocks, every entry
            // of rows 1–4 and columns 1–8 is written.
            double s = 0.125 * t4 * t6;
            double t = 0.125 * t2 * t6;
            thSphape[1, 1] = -s;
            thSphape[1, 2] = s;
            thSphape[2, 1] = -t;
            thSphape[2, 4] = t;
            thSphape[3, 1] = -r;
            thSphape[3, 5] = r;
            thSphape[4, 1] = r * t6;
            thSphape[4, 5] = r * t5;

            //对于节点2
            r = 0.125 * t1 * t3;
            s = 0.125 * t3 * t5;
            t = 0.125 * t1 * t5;
            thSphape[1, 8] = -s;
            thSphape[1, 7] = s;
            thSphape[2, 6] = -t;
            thSphape[2, 7] = t;
            thSphape[3, 3] = -r;
            thSphape[3, 7] = r;
            thSphape[4, 3] = r * t6;
            thSphape[4, 7] = r * t5;

            //对于节点3
            r = 0.125 * t2 * t3;
            s = 0.125 * t4 * t5;
            t = 0.125 * t2 * t5;
            thSphape[1, 5] = -s;
            thSphape[1, 6] = s;
            thSphape[2, 5] = -t;
            thSphape[2, 8] = t;
            thSphape[3, 4] = -r;
            thSphape[3, 8] = r;
            thSphape[4, 4] = r * t6;
            thSphape[4, 8] = r * t5;

            //对于节点4
            r = 0.125 * t1 * t4;
            s = 0.125 * t3 * t6;
            t = 0.125 * t1 * t6;
            thSphape[1, 4] = -s;
            thSphape[1, 3] = s;
            thSphape[2, 2] = -t;
            thSphape[2, 3] = t;
            thSphape[3, 2] = -r;
            thSphape[3, 6] = r;
            thSphape[4, 2] = r * t6;
            thSphape[4, 6] = r * t5;

            // Below type 3 the routine stops with shape values and local derivatives only; tz is
            // not read and detJac is left unchanged.
            if (type < 3)
                return;
            for (int i1 = 1; i1 <= 3; ++i1)
            {
                // Because paired derivatives differ only in sign, each Jacobian entry ∂x_i/∂ξ_k
                // reduces to four coordinate differences, each multiplied by one stored factor.
                cm[i1, 1] = (tz[i1, 2] - tz[i1, 1]) * thSphape[1, 2] + (tz[i1, 3] - tz[i1, 4]) * thSphape[1, 3] + (tz[i1, 6] - tz[i1, 5]) * thSphape[1, 6] + (tz[i1, 7] - tz[i1, 8]) * thSphape[1, 7];
                cm[i1, 2] = (tz[i1, 3] - tz[i1, 2]) * thSphape[2, 3] + (tz[i1, 4] - tz[i1, 1]) * thSphape[2, 4] + (tz[i1, 7] - tz[i1, 6]) * thSphape[2, 7] + (tz[i1, 8] - tz[i1, 5]) * thSphape[2, 8];
                cm[i1, 3] = (tz[i1, 5] - tz[i1, 1]) * thSphape[3, 5] + (tz[i1, 6] - tz[i1, 2]) * thSphape[3, 6] + (tz[i1, 7] - tz[i1, 3]) * thSphape[3, 7] + (tz[i1, 8] - tz[i1, 4]) * thSphape[3, 8];
            }

            // complexMx is the adjugate of the Jacobian, and detJac below is its determinant
            // expanded along row 1.
            complexMx[1, 1] = cm[2, 2] * cm[3, 3] - cm[2, 3] * cm[3, 2];
            complexMx[1, 2] = cm[3, 2] * cm[1, 3] - cm[3, 3] * cm[1, 2];
            complexMx[1, 3] = cm[1, 2] * cm[2, 3] - cm[1, 3] * cm[2, 2];
            complexMx[2, 1] = cm[2, 3] * cm[3, 1] - cm[2, 1] * cm[3, 3];
            complexMx[2, 2] = cm[3, 3] * cm[1, 1] - cm[3, 1] * cm[1, 3];
            complexMx[2, 3] = cm[1, 3] * cm[2, 1] - cm[1, 1] * cm[2, 3];
            complexMx[3, 1] = cm[2, 1] * cm[3, 2] - cm[2, 2] * cm[3, 1];
            complexMx[3, 2] = cm[3, 1] * cm[1, 2] - cm[3, 2] * cm[1, 1];
            complexMx[3, 3] = cm[1, 1] * cm[2, 2] - cm[1, 2] * cm[2, 1];

            detJac = cm[1, 1] * complexMx[1, 1] + cm[1, 2] * complexMx[2, 1] + cm[1, 3] * complexMx[3, 1];

            // A zero determinant gives an infinite inverse here, because double division does not
            // throw; the derivatives then become infinite or NaN.
            double detJacInv = 1 / detJac;
            // Overwrites cm with the inverse Jacobian.
            for (int i1 = 1; i1 <= 3; ++i1)
            {
                for (int j1 = 1; j1 <= 3; ++j1)
                    cm[j1, i1] = complexMx[j1, i1] * detJacInv;
            }

            // Applies the chain rule in place, turning each node's local derivatives into x, y, z
            // derivatives. Row 4, the shape values, is untouched.
            for (int i1 = 1; i1 <= 8; ++i1)
            {
                r = thSphape[1, i1] * cm[1, 1] + thSphape[2, i1] * cm[2, 1] + thSphape[3, i1] * cm[3, 1];
                s = thSphape[1, i1] * cm[1, 2] + thSphape[2, i1] * cm[2, 2] + thSphape[3, i1] * cm[3, 2];
                t = thSphape[1, i1] * cm[1, 3] + thSphape[2, i1] * cm[2, 3] + thSphape[3, i1] * cm[3, 3];

                thSphape[1, i1] = r;
                thSphape[2, i1] = s;
                thSphape[3, i1] = t;
            }
        }

        /// <summary>
        /// 线性四节点四面体坐标变换
        /// </summary>
        /// <param name="jec">雅克比矩阵</param>
        /// <param name="wcj">坐标点矩阵(4,1)</param>
        /// <param name="vol">雅克比矩阵的行列式</param>
        /// <param name="Sdx">形状函数</param>
        internal static void TetraTransform(FemMatrix jec, FemVector wcj, ref double vol, ref FemMatrix Sdx)
        {
            int i, ip, jp, kp;
            FemMatrix si = new FemMatrix(4, 3);
            FemVector value = new FemVector(4);
            for (i = 1; i <= 4; i++)
            {
                // For node i, ip, jp and kp are the other three nodes in cyclic order: i = 1 gives
                // 2, 3, 4, and i = 4 gives 1, 2, 3.
                ip = i % 4 + 1;
                jp = ip % 4 + 1;
                kp = jp % 4 + 1;

                // Each si row is built from the coordinates of the three other nodes (jec is 3×4,
                // with nodes as columns). Scaled by 1/vol below, it gives node i's x, y, z shape
                // derivative.
                si[i, 1] = jec[2, ip] * (jec[3, jp] - jec[3, kp]) + jec[2, jp] * (jec[3, kp] - jec[3, ip]) + jec[2, kp] * (jec[3, ip] - jec[3, jp]);
                si[i, 2] = jec[3, ip] * (jec[1, jp] - jec[1, kp]) + jec[3, jp] * (jec[1, kp] - jec[1, ip]) + jec[3, kp] * (jec[1, ip] - jec[1, jp]);
                si[i, 3] = jec[1, ip] * (jec[2, jp] - jec[2, kp]) + jec[1, jp] * (jec[2, kp] - jec[2, ip]) + jec[1, kp] * (jec[2, ip] - jec[2, jp]);
                // value[i] is 256 times the product of the other three barycentric coordinates,
                // the derivative of the bubble 256·L1L2L3L4 with respect to L_i. At the centroid
                // it equals 256 · 0.25³ = 4.
                value[i] = 256 * wcj[ip] * wcj[jp] * wcj[kp];
            }

            for (i = 1; i <= 3; i++)
            {
                si[1, i] = -si[1, i];
                si[3, i] = -si[3, i];
            }

            // vol is formed from the x row of jec and si column 1. It scales the derivatives here
            // and is returned for the caller to use as the integration factor.
            vol = jec[1, 1] * si[1, 1] + jec[1, 2] * si[2, 1] + jec[1, 3] * si[3, 1] + jec[1, 4] * si[4, 1];
            double vol1 = 0;
            // When |vol| ≤ 1e-20 there is no division, and the derivatives are left unscaled.
            if (Math.Abs(vol) > 1e-20)
            {
                vol1 = 1.0 / vol;
            }
            else
            {                
                 vol1 = 1.0;
            }

            // Column 5 holds the bubble function. Row 4 is 256·L1L2L3L4, which equals 1 at the
            // centroid (256/256). Rows 1–3 are its x, y, z derivatives, summed by the product rule
            // in the loop below. Sdx needs at least five columns.
            Sdx[1, 5] = 0;
            Sdx[2, 5] = 0;
            Sdx[3, 5] = 0;
            Sdx[4, 5] = 256 * wcj[1] * wcj[2] * wcj[3] * wcj[4];

            for (i = 1; i <= 4; i++)
            {
                Sdx[1, i] = si[i, 1] * vol1;
                Sdx[2, i] = si[i, 2] * vol1;
                Sdx[3, i] = si[i, 3] * vol1;
                // For a linear tetrahedron the shape values are the barycentric coordinates
                // themselves.
                Sdx[4, i] = wcj[i];

                Sdx[1, 5] += Sdx[1, i] * value[i];
                Sdx[2, 5] += Sdx[2, i] * value[i];
                Sdx[3, 5] += Sdx[3, i] * value[i];
            }
        }

        /// <summary>
        /// 计算材料本构矩阵
        /// </summary>
        /// <param name="fem">结构体</param>
        /// <param name="H">单元节点坐标矩阵</param>
        /// <param name="stress">节点数值矩阵</param>
        /// <param name="xji">形状函数与节点坐标的乘积</param>
        /// <param name="du">当前积分点的形状函数及其导数</param>
        /// <param name="eps">当前积分点的梯度</param>
        /// <param name="stres">当前积分点的热流</param>
        /// <param name="c">本构</param>
        /// <param name="length">维数</param>
        /// <param name="index">当前积分的序列号</param>
        /// <param name="count">节点个数</param>
        internal void GetMaterialMatrix(FemBaseStructure fem, FemMatrix H, FemMatrix stress, FemVector xji, FemMatrix du, FemVector eps
            , FemVector stres, FemMatrix c, int length, int index, int count)
        {
            // angle is fixed at 0, so cos = 1 and sin = 0, and c becomes diag(lamXX, lamYY, KZZ)
            // of the element's material. For example, values 2, 3, 5 give c = diag(2, 3, 5).
            double angle = 0.0;
            double EL = fem.m_materials.lamXX(matInd);
            double ET = fem.m_materials.lamYY(matInd);
            double GLT = fem.m_materials.KZZ(matInd);
            eps[1] = 0;
            eps[2] = 0;
            eps[3] = 0;

            xji[1] = 0;
            xji[2] = 0;
            xji[3] = 0;

            // eps becomes the gradient Σ_j ∂N_j/∂x_k · stress[1, j] of the nodal values in row 1.
            // xji becomes the point's position Σ_j N_j · H[·, j].
            for (int j = 1; j <= count; ++j)
            {
                eps[1] = eps[1] + du[1, j] * stress[1, j];
                eps[2] = eps[2] + du[2, j] * stress[1, j];
                eps[3] = eps[3] + du[3, j] * stress[1, j];
                xji[1] = xji[1] + du[4, j] * H[1, j];
                xji[2] = xji[2] + du[4, j] * H[2, j];
                xji[3] = xji[3] + du[4, j] * H[3, j];
            }
            double a = Math.Cos(angle);
            double b = Math.Sin(angle);
            double a2 = a * a;
            double b2 = b * b;
            a = a * b;

            // c is the in-plane conductivity rotated by angle, with the z-direction uncoupled.
            // c[2,1] mirrors c[1,2], so c is symmetric.
            c[1, 1] = a2 * EL + b2 * ET;
            c[1, 2] = a * (EL - ET);
            c[1, 3] = 0.0;

            c[2, 1] = c[1, 2];
            c[2, 2] = b2 * EL + a2 * ET;
            c[2, 3] = 0.0;

            c[3, 1] = 0.0;
            c[3, 2] = 0.0;
            c[3, 3] = GLT;

            // Flux is minus conductivity times gradient. The z term uses only c33 because c13 and
            // c23 are zero.
            stres[1] = -c[1, 1] * eps[1] - c[1, 2] * eps[2];
            stres[2] = -c[2, 1] * eps[1] - c[2, 2] * eps[2];
            stres[3] = -c[3, 3] * eps[3];
        }
        #endregion

        #region 保护字段

        /// <summary>
        /// 节点集合
        /// </summary>
        protected int[] nodes;

        /// <summary>
        /// 任意额外数据
        /// </summary>
        protected object tag;

        /// <summary>
        /// 材料序列号
        /// </summary>
        protected int matInd = -1;
        #endregion
    }

}
