using System;
using System.Collections.Generic;
using DraraLio.FVM;
using DraraLio.FVM.Topology;

namespace A
{
    /// <summary>
    /// A simple 2d heat solver
    /// </summary>
    class HeatSolver2D
    {
        /// <summary>
        /// 材料
        /// </summary>
        protected List<HeatMaterial> m_Materials = new List<HeatMaterial>();

        /// <summary>
        /// 物元
        /// </summary>
        protected List<FvmBoundary> m_PhysicalElements = new List<FvmBoundary>();

        /// <summary>
        /// X方向加密后，追加的节点坐标
        /// </summary>
        protected double m_RefineX = double.MaxValue;

        /// <summary>
        /// Y方向加密后，追加的节点坐标
        /// </summary>
        protected double m_RefineY = -double.MaxValue;

        protected double m_RefineAmplitude = 0;
        protected Exception m_LastError = null;

        /// <summary>
        /// Range of the boundary temperatures: lowest (m_MinTemperature), highest (m_MaxTemperature) and their span (m_TemperatureSpan).
        /// </summary>
        protected double m_MinTemperature = double.MaxValue, m_MaxTemperature = double.MinValue, m_TemperatureSpan = 0;

        /// <summary>
        /// 构造函数
        /// </summary>
        public HeatSolver2D()
            : base()
        {
        }

        /// <summary>
        /// 材料
        /// </summary>
        public List<HeatMaterial> Materials { get { return m_Materials; } set { m_Materials = value; } }

        /// <summary>
        /// 物元
        /// </summary>
        public List<FvmBoundary> PhysicalElements { get { return m_PhysicalElements; } set { m_PhysicalElements = value; } }

        /// <summary>
        /// X方向加密后，追加的节点坐标
        /// </summary>
        public double RefineX { get { return m_RefineX; } set { m_RefineX = value; } }

        /// <summary>
        /// Y方向加密后，追加的节点坐标
        /// </summary>
        public double RefineY { get { return m_RefineY; } set { m_RefineY = value; } }

        /// <summary>
        /// 加密幅度.
        /// </summary>
        public double RefineAmplitude { get { return m_RefineAmplitude; } set { m_RefineAmplitude = value; } }

        /// <summary>
        /// The last error that occurred.
        /// </summary>
        public Exception LastError { get { return m_LastError; } set { m_LastError = value; } }

        /// <summary>
        /// Each cell supplies its own data: a material for a material cell, a physical element for
        /// an interface cell.
        /// </summary>
        public IFvmCellData GetCellData(IFvmEle ele)
        {
            return ((HeatCell)ele).GetData(this);
        }
    }
}
