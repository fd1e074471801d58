using DraraLio.FemMath;
using DraraLio.FVM.Topology;
using DraraLio.FVM;

namespace A
{
    /// <summary>
    /// 数塊
    /// </summary>
    class HeatBlock
    {
        /// <summary>
        /// First I index of the block.
        /// </summary>
        int m_StartI;

        /// <summary>
        /// Last I index of the block.
        /// </summary>
        int m_EndI;

        /// <summary>
        /// J index of the block.
        /// </summary>
        int m_J;

        /// <summary>
        /// 空数塊构造器
        /// </summary>
        public HeatBlock()
        {
            // -1 in every index marks an empty block. Its Count is then 1, not 0.
            m_StartI = -1;
            m_EndI = -1;
            m_J = -1;
        }

        /// <summary>
        /// 有参构造器
        /// </summary>
        public HeatBlock(int startI, int endI, int j)
        {
            m_StartI = startI;
            m_EndI = endI;
            m_J = j;
        }

        /// <summary>
        /// 拷贝构造器
        /// </summary>
        /// <param name="other"></param>
        public HeatBlock(HeatBlock other)
        {
            m_StartI = other.m_StartI;
            m_EndI = other.m_EndI;
            m_J = other.m_J;
        }

        /// <summary>
        /// Cell indices are 1-based, so a block covers StartI through EndI inclusive on row J.
        /// </summary>
        public int StartI
        {
            get { return m_StartI; }
            set { m_StartI = value; }
        }

        public int EndI
        {
            get { return m_EndI; }
            set { m_EndI = value; }
        }

        public int J
        {
            get { return m_J; }
            set { m_J = value; }
        }

        /// <summary>
        /// 本数塊中包含离散单元的总个数。
        /// </summary>
        public int CellCount
        {
            // Both ends are inclusive, so StartI 3 and EndI 7 give 5 cells.
            get { return m_EndI - m_StartI + 1; }
        }
    }

}
