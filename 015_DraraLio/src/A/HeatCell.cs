using System;
using DraraLio.FVM.Topology;
using DraraLio.FVM;
using System.Drawing;

namespace A
{
    /// <summary>
    /// 矩形单元有限元离散格式的ELE类
    /// </summary>
    class HeatCell : IFvmEle
    {
        /// <summary>
        /// 源项
        /// </summary>
        public double Source;

        /// <summary>
        /// 广义源项
        /// </summary>
        public double GeneralizedSource;

        /// <summary>
        /// False diffusion.
        /// </summary>
        public double FalseDiffusion;

        /// <summary>
        /// 单元瞬变项系数
        /// </summary>
        public double TransientCoefficient;

        /// <summary>
        /// Half-cell thermal resistance in X.
        /// </summary>
        public double HalfResistanceX;

        /// <summary>
        /// Half-cell thermal resistance in Y.
        /// </summary>
        public double HalfResistanceY;

        /// <summary>
        /// -1 means no boundary condition has been assigned.
        /// </summary>
        protected int m_BcNumber = -1;

        /// <summary>
        /// Temperature of the cell (Temperature), its next value while a sweep runs (NextTemperature) and its value of
        /// the previous iteration (PreviousTemperature), against which convergence is measured.
        /// </summary>
        public double Temperature, NextTemperature, PreviousTemperature;

        protected int m_I = -1;

        protected int m_J = -1;

        /// <summary>
        /// 构造函数
        /// </summary>
        public HeatCell()
        {
        }

        public HeatCell(int i, int j)
        {
            m_I = i;
            m_J = j;
        }

        //++++++++++++++++++++++++++++ 求性质值 +++++++++++++++++++++++++++++

        /// <summary>
        /// 取得该单元的数据
        /// </summary>
        /// <returns>该单元的数据</returns>
        public virtual IFvmCellData GetData(HeatSolver2D solver)
        {
            // The base cell has no data of its own, so only subclasses may be asked for it.
            throw new Exception(GI.L(8427));
        }

        /// <summary>
        /// x方向上面段导热系数
        /// </summary>
        /// <param name="solver"></param>
        /// <returns></returns>
        public virtual double LambdaTop(FvmHeatSolver2D solver)
        {
            // The base cell gives zero for all conductivities, coefficients, properties and terms,
            // so a cell type that does not override them adds nothing.
            return 0;
        }

        /// <summary>
        /// x方向下面段导热系数
        /// </summary>
        public virtual double LambdaBottom(FvmHeatSolver2D solver)
        {
            return 0;
        }

        /// <summary>
        /// y方向右面段导热系数
        /// </summary>
        public virtual double LambdaRight(FvmHeatSolver2D solver)
        {
            return 0;
        }

        /// <summary>
        /// y方向左面段导热系数
        /// </summary>
        public virtual double LambdaLeft(FvmHeatSolver2D solver)
        {
            return 0;
        }

        public virtual double CoefficientTop(FvmHeatSolver2D solver)
        {
            return 0;
        }

        public virtual double CoefficientBottom(FvmHeatSolver2D solver)
        {
            return 0;
        }

        public virtual double CoefficientRight(FvmHeatSolver2D solver)
        {
            return 0;
        }

        public virtual double CoefficientLeft(FvmHeatSolver2D solver)
        {
            return 0;
        }

        public virtual double Density(FvmHeatSolver2D solver)
        {
            return 0;
        }

        public virtual double SpecificHeat(FvmHeatSolver2D solver)
        {
            return 0;
        }

        public virtual double Term1(double value)
        {
            return 0.0;
        }

        public virtual double Term2(double value)
        {
            return 0.0;
        }

        public virtual double Term3(double value)
        {
            return 0.0;
        }

        public virtual double Term4(double value)
        {
            return 0.0;
        }

        public virtual double Term5(double value)
        {
            return 0.0;
        }

        public virtual double Term6(double value)
        {
            return 0.0;
        }

        /// <summary>
        /// x方向的单元号. 从1开始, 方便数学计算
        /// </summary>
        public int IndexX
        {
            get { return m_I; }
        }

        /// <summary>
        /// y方向的单元号. 从1开始, 方便数学计算
        /// </summary>
        public int IndexY
        {
            get { return m_J; }
        }

        /// <summary>
        /// 单元编号 I. 从1开始, 方便数学计算
        /// </summary>
        public int I
        {
            get { return m_I; }
        }

        /// <summary>
        /// 单元编号 J. 从1开始, 方便数学计算
        /// </summary>
        public int J
        {
            get { return m_J; }
        }

        /// <summary>
        /// BC number
        /// </summary>
        public int BcNumber
        {
            get { return m_BcNumber; }
            set { m_BcNumber = value; }
        }


        ////////////////////////////////////////////////////////////////////////


        /// <summary>
        /// 计算源项
        /// </summary>
        public virtual void ComputeSource(FvmHeatSolver2D solver)
        {
            // The base cell holds no source, and subclasses start from this zero state.
            Source = GeneralizedSource = 0;
        }

        /// <summary>
        /// 取得Cell本身用来做出图的坐标
        /// <para>base implementation use cell box coordinate.</para>
        /// </summary>
        /// <param name="minP">min point</param>
        /// <param name="maxP">max point</param>
        public bool GetPlotCoords(IFvmHeat2D solver, ref PointF minP, ref PointF maxP)
        {
            minP.X = (float)solver.Grid.DivisonDistancesX[m_I - 1];
            minP.Y = (float)solver.Grid.DivisonDistancesY[m_J - 1];
            maxP.X = (float)solver.Grid.DivisonDistancesX[m_I];
            maxP.Y = (float)solver.Grid.DivisonDistancesY[m_J];
            return true;
        }

        /// <summary>
        /// 取得Cell本身的坐标范围
        /// </summary>
        public bool GetCoords(IFvmHeat2D solver, out double minX, out double minY, out double maxX, out double maxY)
        {
            minX = solver.Grid.DivisonDistancesX[m_I - 1];
            minY = solver.Grid.DivisonDistancesY[m_J - 1];
            maxX = solver.Grid.DivisonDistancesX[m_I];
            maxY = solver.Grid.DivisonDistancesY[m_J];
            return true;
        }

        /// <summary>
        /// 求取物元坐标, 没有返回false
        /// </summary>
        /// <param name="p">the center point calculated</param>
        /// <returns>succeed or no</returns>
        public virtual bool GetCenterCoord(IFvmHeat2D solver, ref PointF p)
        {
            // A plain cell has no centre, and callers must check the result.
            return false;
        }
    }

    /// <summary>
    /// 四边形矩形流体单元，有限元离散格式的ELE
    /// </summary>
    class HeatMaterialCell : HeatCell
    {
        /// <summary>
        /// 该单元质量源项
        /// </summary>
        internal double MassSource;

        /// <summary>
        /// Start temperature given with the cell.
        /// </summary>
        internal double StartTemperature;

        private int m_MaterialIndex = -1;

        public HeatMaterialCell(int i, int j, int materialIndex)
            : base(i, j)
        {
            m_MaterialIndex = materialIndex;
        }

        /// <summary>
        /// 材料编号
        /// </summary>
        public int MaterialIndex
        {
            get { return m_MaterialIndex; }
            set { m_MaterialIndex = value; }
        }

        public override IFvmCellData GetData(HeatSolver2D solver)
        {
            // MaterialIndex is 1-based, so index 1 reads Materials[0].
            return solver.Materials[m_MaterialIndex - 1];
        }

        /// <summary>
        /// 计算源项
        /// </summary>
        public override void ComputeSource(FvmHeatSolver2D solver)
        {
            double wid = solver.GetWidth(this);
            double len = solver.GetHeight(this);
            HeatMaterial mt = solver.GetCellMaterial(this);
            Source = MassSource; //求取质量源项
            // The transient coefficient is cell area times density times specific heat. With the
            // default material on a 0.1 by 0.2 cell: 0.02 * 1400 * 830 = 23240.
            TransientCoefficient = wid * len * mt.Ps * mt.Cs; //计算单元瞬变项系数

            // Each value is half the cell width or height over the conductivity. With a width of
            // 0.1 and the default LambdaX of 0.2, 0.05 / 0.2 gives 0.25. A zero conductivity makes
            // it infinite.
            HalfResistanceX = 0.5 * wid / mt.LambdaX;
            HalfResistanceY = 0.5 * len / mt.LambdaY;
        }

        /// <summary>
        /// 求取物元坐标, 没有返回false
        /// </summary>
        /// <param name="p">the center point calculated</param>
        /// <returns>succeed or no</returns>
        public override bool GetCenterCoord(IFvmHeat2D solver, ref PointF p)
        {
            // The centre is the midpoint of the cell's two bounding grid lines.
            p.X = (float)((solver.Grid.DivisonDistancesX[m_I - 1] + solver.Grid.DivisonDistancesX[m_I]) * 0.5);
            p.Y = (float)((solver.Grid.DivisonDistancesY[m_J - 1] + solver.Grid.DivisonDistancesY[m_J]) * 0.5);
            return true;
        }
    }

    /// <summary>
    /// 四边形扩张单元
    /// </summary>
    class HeatInterfaceCell : HeatCell
    {
        /// <summary>
        /// 标准单元编号
        /// </summary>
        private int m_ElementIndex = -1;

        public HeatInterfaceCell(int i, int j, int elementIndex)
            : base(i, j)
        {
            m_ElementIndex = elementIndex;
        }

        /// <summary>
        /// Element Number. Start from 1.
        /// </summary>
        public int ElementIndex
        {
            get { return m_ElementIndex; }
            set { m_ElementIndex = value; }
        }

        /// <summary>
        /// 取得该单元对应的物元
        /// </summary>
        public override IFvmCellData GetData(HeatSolver2D solver)
        {
            // ElementIndex is 1-based into PhysicalElements.
            return solver.PhysicalElements[m_ElementIndex - 1];
        }

        public override void ComputeSource(FvmHeatSolver2D solver)
        {
            // The base call first clears both source terms, then Source is set from the physical
            // element, and GeneralizedSource stays zero.
            base.ComputeSource(solver);
            // set the element mass.
            FvmBoundary en = solver.GetCellData(this) as FvmBoundary;
            Source = en.Temperature;
        }

        /// <summary>
        /// 求取物元坐标, 没有返回false
        /// </summary>
        /// <param name="p">the center point calculated</param>
        /// <returns>succeed or no</returns>
        public override bool GetCenterCoord(IFvmHeat2D solver, ref PointF p)
        {
            p.X = (float)((solver.Grid.DivisonDistancesX[m_I - 1] + solver.Grid.DivisonDistancesX[m_I]) * 0.5);
            p.Y = (float)((solver.Grid.DivisonDistancesY[m_J - 1] + solver.Grid.DivisonDistancesY[m_J]) * 0.5);
            return true;
        }
    } 
}
