/*
 * Holds a fixed number of solver objects addressed by 1-based position. The indexer maps index i
 * to slot i − 1, so valid indices run from 1 to Count, and slots never assigned read as null.
 */
namespace A
{
    /// <summary>
    /// 解算器表
    /// </summary>
    internal class FemSolverTable
    {
        /// <summary>
        /// The length is set once by the constructor, and nothing here resizes it.
        /// </summary>
        private FemSolverBase[] m_solvers;

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="count">大小</param>
        public FemSolverTable(int count)
        {
            m_solvers = new FemSolverBase[count];
        }


        /// <summary>
        /// 索引器
        /// </summary>
        /// <param name="index">索引</param>
        /// <returns>解算器接口</returns>
        [System.Runtime.CompilerServices.IndexerName("L")]
        public FemSolverBase this[int index]
        {
            get
            {
                return m_solvers[index - 1];
            }

            set
            {
                m_solvers[index - 1] = value;
            }
        }


        /// <summary>
        /// 解算器个数
        /// </summary>
        public int Count
        {
            get { return m_solvers.Length; }
        }
    }
}
