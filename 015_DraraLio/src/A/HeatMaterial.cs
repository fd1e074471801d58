using System.Drawing;
using DraraLio.FVM;
using System.Drawing.Design;

namespace A
{
    /// <summary>
    /// 四边形材料
    /// </summary>
    class HeatMaterial : IFvmMaterial, IFvmCellData
    {
        /// <summary>
        /// The defaults below give a new material usable, non-zero values. LambdaX and LambdaY must
        /// stay non-zero, because ComputeSource divides by them.
        /// </summary>
        double m_LambdaX = 0.2;
        double m_LambdaY = 0.2;
        double m_LambdaZ = 0.2;
        double m_Cs = 830;
        double m_My = 10;
        double m_Ps = 1400;
        Color m_FillColor = Color.White;

        /// <summary>
        /// 构造函数
        /// </summary>
        public HeatMaterial()
        {
        }

        /// <summary>
        /// X方向的导热系数 K。
        /// </summary>
        public double LambdaX { get { return m_LambdaX; } set { m_LambdaX = value; } }

        /// <summary>
        /// Y方向的导热系数 K。
        /// </summary>
        public double LambdaY { get { return m_LambdaY; } set { m_LambdaY = value; } }

        /// <summary>
        /// Z方向的导热系数 K。
        /// </summary>
        public double LambdaZ { get { return m_LambdaZ; } set { m_LambdaZ = value; } }

        /// <summary>
        /// 比热。
        /// </summary>
        public double Cs { get { return m_Cs; } set { m_Cs = value; } }

        /// <summary>
        /// 粘度。
        /// </summary>
        public double My { get { return m_My; } set { m_My = value; } }

        /// <summary>
        /// 密度
        /// </summary>
        public double Ps { get { return m_Ps; } set { m_Ps = value; } }

        /// <summary>
        /// Colour used to fill cells of this material in plots.
        /// </summary>
        public Color FillColor { get { return m_FillColor; } set { m_FillColor = value; } }
    }
}
