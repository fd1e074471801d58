using DraraLio.FemTopology;
using DraraLio.Fem2DHeat;

namespace A
{
    /// <summary>
    /// Solver 接口
    /// </summary>
    internal abstract class FemSolverBase
    {
        /// <summary>
        /// 所属对象
        /// </summary>
        protected FemBoundaryKind m_owner;

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="owner">所属对象</param>
        public FemSolverBase(FemBoundaryKind owner)
        {
            // The owner is stored as passed; no null check is made.
            m_owner = owner;
        }



        /// <summary>
        /// 施加边界条件
        /// </summary>
        /// <param name="fem">结构物</param>
        public virtual void Set_Bc(DraraLio.FemTopology.FemBaseStructure fem)
        {
        }
    }
}
