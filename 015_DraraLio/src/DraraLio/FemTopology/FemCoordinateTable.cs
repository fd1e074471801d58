/*
 * Stores node coordinates as a matrix with one row per node and one column per coordinate, plus
 * one Dirichlet flag byte per node. The two-index indexer and GetCoordinate go straight to the
 * matrix. Flags live in a 0-based array behind 1-based node numbers, reachable through either the
 * one-index indexer or the Get/SetDirichletFlag pair, which share that array. Only 2 or 3
 * coordinates per node are accepted.
 */
using System;
using System.Runtime.Serialization;
using DraraLio.FemMath;
namespace DraraLio.FemTopology
{
    /// <summary>
    /// 节点坐标表
    /// </summary>
    [Serializable()]
    class FemCoordinateTable : ICloneable, ISerializable
    {
        /// <summary>
        /// Rows are nodes and columns are x, y (and z); CntNodes returns its row count.
        /// </summary>
        private FemMatrix coords;
        /// <summary>
        /// Indexed by row − 1, so node 1 is element 0.
        /// </summary>
        private byte[] dirichletFlag;

        #region 构造和析构函数
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="dim">节点维数(自由度)</param>
        /// <param name="count">节点数目</param>
        public FemCoordinateTable(int dim, int count)
        {            
            Initialize(dim, count);
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="ft">被复制的对象</param>
        public FemCoordinateTable(FemCoordinateTable ft)
        {
            // The copy gets its own flag array. Array.Clone copies every byte, so changing a flag
            // on the copy leaves the source untouched.
            this.coords = ft.coords.Clone() as FemMatrix;
            this.dirichletFlag = ft.dirichletFlag.Clone() as byte[];
        }

        /// <summary>
        /// 序列化构造函数
        /// </summary>
        /// <param name="info">序列化Info对象</param>
        /// <param name="context">序列化Context对象</param>
        protected FemCoordinateTable(SerializationInfo info, StreamingContext context)
        {
        }
        #endregion

        #region 私有方法
        /// <summary>
        /// 分配空间
        /// </summary>
        /// <param name="dim">节点维量</param>
        /// <param name="count">节点数目</param>
        private void Initialize(int dim, int count)
        {
            // Cases 2 and 3 build the same layout with dim columns. Any other value throws with a
            // message looked up by number, so the constructor fails.
            switch (dim)
            {
                case 2:
                    coords = new FemMatrix(count, dim);
                    dirichletFlag = new byte[count];
                    for (int i = 0; i < dirichletFlag.Length; i++)
                    {
                        dirichletFlag[i] = 0;
                    }
                    break;
                case 3:
                    coords = new FemMatrix(count, dim);
                    dirichletFlag = new byte[count];
                    for (int i = 0; i < dirichletFlag.Length; i++)
                    {
                        dirichletFlag[i] = 0;
                    }
                    break;
                default:
                    Exception exception = new Exception(A.GI.L(8616));
                    throw exception;
            }
        }
        #endregion

        #region ICloneable 接口实现
        /// <summary>
        /// 克隆
        /// </summary>
        /// <returns>克隆结果</returns>
        public object Clone()
        {
            return new FemCoordinateTable(this);
        }
        #endregion

        #region ISerializable 接口实现
        /// <summary>
        /// 实现 ISerializable 接口的GetObjectData方法
        /// 以将对象序列化为 SerializationInfo 对象
        /// </summary>
        /// <param name="info">序列化Info对象</param>
        /// <param name="context">序列化Context对象</param>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
        }
        #endregion

        #region 公共方法
        /// <summary>
        /// 获取某节点的坐标(行矩阵)
        /// </summary>
        /// <param name="row">坐标索引</param>
        /// <returns>某节点的坐标(行矩阵)</returns>
        public FemVector GetCoordinate(int row)
        {
            // Returns a new vector of Columns entries, so the caller may change it without
            // touching the table. For example, in 3D, row 5 gives (x5, y5, z5).
            FemVector vec = new FemVector(coords.Columns);
			for (int i = 1; i <= coords.Columns; i++)
			{
				vec[i] = coords[row, i];
			}
			return vec;
        }

        #endregion


        #region 属性

        /// <summary>
        /// 取/设置某一索引的坐标
        /// </summary>
        /// <param name="row">坐标索引</param>
        /// <param name="column">节点自由度列标识</param>
        /// <returns>坐标</returns>
        public double this[int row, int column]
        {
            get
            {
                return coords[row, column];
            }
            set
            {
                coords[row, column] = value;
            }
        }

        /// <summary>
        /// 取/设置Dirichlet标识
        /// </summary>
        /// <param name="row">坐标节点标识</param>
        /// <returns>约束标识</returns>
        public byte this[int row]
        {
            get
            {
                // Node numbers start at 1; row 0 or a row above CntNodes throws
                // IndexOutOfRangeException.
                return dirichletFlag[row - 1];
            }
            set
            {
                dirichletFlag[row - 1] = value;
            }
        }

        /// <summary>
        /// 读取Dirichlet标识
        /// </summary>
        /// <param name="row">坐标节点标识</param>
        /// <returns>约束标识</returns>
        public byte GetDirichletFlag(int row)
        {
            return dirichletFlag[row - 1];
        }

        /// <summary>
        /// 设置Dirichlet标识
        /// </summary>
        /// <param name="row">坐标节点标识</param>
        /// <param name="flag">约束标识</param>
        public void SetDirichletFlag(int row, byte flag)
        {
            dirichletFlag[row - 1] = flag;
        }

        /// <summary>
        /// 获取节点数目
        /// </summary>
        public int CntNodes
        {
            get
            { return coords.Rows; }
        }
        #endregion
    }
}
