using System;
using System.Runtime.Serialization;
using DraraLio.FemMath;

namespace DraraLio.FemTopology
{
    /// <summary>
    /// 单元接点汇总表
    /// </summary>
    [Serializable()]
    class FemElementTable : ICloneable, ISerializable
    {
        private FemEleBase[] elements;

        #region 构造和析构函数
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="count">单元总数</param>
        public FemElementTable(int count)
        {            
            Initialize(count);
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="pt">被复制的对象</param>
        public FemElementTable(FemElementTable pt)
        {
            // Array.Clone copies references only, so both tables share the same element objects.
            this.elements = pt.elements.Clone() as FemEleBase[];
        }

        /// <summary>
        /// 序列化构造函数
        /// </summary>
        /// <param name="info">序列化Info对象</param>
        /// <param name="context">序列化Context对象</param>
        protected FemElementTable(SerializationInfo info, StreamingContext context)
        {
        }
        #endregion

        #region 私有方法
        /// <summary>
        /// 用默认参数复位
        /// </summary>
        /// <param name="count">条目总数</param>
        private void Initialize(int count)
        {
            elements = new FemEleBase[count];
        }
        #endregion

        #region ICloneable 接口实现
        /// <summary>
        /// 克隆
        /// </summary>
        /// <returns>克隆结果</returns>
        public object Clone()
        {
            return new FemElementTable(this);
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

        #region 属性

        /// <summary>
        /// 读/设置单元表中的一个单元
        /// </summary>
        /// <param name="i">单元索引编号</param>
        /// <returns>指定索引的单元</returns>
        public FemEleBase this[int i]
        {
            get
            {
                // Element indices are 1-based: valid values run from 1 to CntElements.
                return elements[i - 1];
            }
            set
            {
                elements[i - 1] = value;
            }
        }

        /// <summary>
        /// 单元表中条目数量
        /// </summary>
        public int CntElements
        {
            get { return elements.Length; }
        }
        #endregion
    }
}
