/*
 * Holds the model that element code reads and writes directly through internal fields: node
 * coordinates, element table, material table, global stiffness matrix, force vectors and solver
 * table. Progress and cancellation go through a BackgroundWorker passed to the constructor, or,
 * when there is none, through the OnCalculate event; the worker takes precedence. ClearData drops
 * every table, after which the count properties fail. Rotate transforms the stored coordinates in
 * place.
 */
using System;
using System.Threading;
using System.ComponentModel;
using System.Collections.Generic;
using DraraLio.Fem2DHeat;
using DraraLio.FemMath;
using A;
namespace DraraLio.FemTopology
{
    /// <summary>
    /// 结构类
    /// </summary>
    public class FemBaseStructure
    {
        #region 属性


        /// <summary>
        /// Backing delegate for OnCalculate, read directly by SetWorkerAndEvent and ReportProgress.
        /// </summary>
        private MeFemThermEvents.OnCalculateEventHandler OnCalculateEvent;
        /// <summary>
        /// 计算事件
        /// </summary>
        public event MeFemThermEvents.OnCalculateEventHandler OnCalculate
        {
            // Lock-free add: read the current delegate, build the combined one, and store it only
            // if the field still holds what was read. Otherwise another thread changed it, and the
            // loop retries with the new value. remove follows the same pattern using
            // Delegate.Remove.
            add
            {
                bool isSuccess1;
                do
                {
                    MeFemThermEvents.OnCalculateEventHandler oldHandler = OnCalculateEvent;
                    MeFemThermEvents.OnCalculateEventHandler newHandler = (MeFemThermEvents.OnCalculateEventHandler)System.Delegate.Combine(oldHandler, value);
                    MeFemThermEvents.OnCalculateEventHandler result = Interlocked.CompareExchange(ref OnCalculateEvent, newHandler, oldHandler);
                    isSuccess1 = (object)result == (object)oldHandler;
                } while (!isSuccess1);
            }
            remove
            {
                bool isSuccess2;
                do
                {
                    MeFemThermEvents.OnCalculateEventHandler oldHandler = OnCalculateEvent;
                    MeFemThermEvents.OnCalculateEventHandler newHandler = (MeFemThermEvents.OnCalculateEventHandler)System.Delegate.Remove(oldHandler, value);
                    MeFemThermEvents.OnCalculateEventHandler result = Interlocked.CompareExchange(ref OnCalculateEvent, newHandler, oldHandler);
                    isSuccess2 = (object)result == (object)oldHandler;
                } while (!isSuccess2);
            }
        }



        /// <summary>
        /// 材料接口
        /// </summary>
        public IFemMaterialTable MaterialTable
        {
            get
            {
                return m_materials;
            }
        }

        /// <summary>
        /// 当前异常
        /// </summary>
        public Exception Excepion
        {
            get { return excepion; }
            set { excepion = value; }
        }

        /// <summary>
        /// 当前使用的后台工作记录器
        /// </summary>
        public BackgroundWorker Worker
        {
            get { return m_worker; }
        }

        /// <summary>
        /// 当前使用的后台工作记录器的参数
        /// </summary>
        internal DoWorkEventArgs WorkerArgs
        {
            get { return m_e; }
        }
        #endregion

        #region 构造和析构函数
        /// <summary>
        /// 构造函数
        /// </summary>
        public FemBaseStructure()
        {
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="worker">后台工作记录器</param>
        /// <param name="doWorkEvent">后台工作记录器的参数</param>
        public FemBaseStructure(BackgroundWorker worker, DoWorkEventArgs doWorkEvent)
        {
            // Worker and args are set together. BackgroundWorkCanceled relies on m_e being
            // non-null whenever m_worker is.
            m_worker = worker;
            m_e = doWorkEvent;
        }

        /// <summary>
        /// 析构函数
        /// </summary>
        ~FemBaseStructure()
        {
            // The finalizer only nulls references and frees nothing itself.
            ClearData();
        }
        #endregion

        #region 保护方法
        /// <summary>
        /// 线程安全的释放内存
        /// </summary>
        protected void ClearGCMemory()
        {
            // Collect, wait for finalizers, then collect again. Objects kept alive until their
            // finalizer ran, such as instances of this class, are reclaimed only by the second
            // pass.
            long waitMemUsed = System.GC.GetTotalMemory(true);
            GC.Collect();
            GC.WaitForPendingFinalizers();
            GC.Collect();
            long nowMemUsed = System.GC.GetTotalMemory(true);
        }
        #endregion

        #region 内部方法
        /// <summary>
        /// 当前后台工作任务是否取消
        /// </summary>
        internal void BackgroundWorkCanceled()
        {
            if (Worker != null)
            {
                // On a pending cancel, marks the work as cancelled and throws to unwind the whole
                // calculation from wherever this check is called. The message text is looked up by
                // number. Without a worker the check does nothing.
                if (Worker.CancellationPending)
                {
                    m_e.Cancel = true;            
                    throw (new System.Exception(A.GI.L(4476)));
                }
            }
        }

        /// <summary>
        /// 设置当前后台工作记录器和计算事件所在对象
        /// </summary>
        internal void SetWorkerAndEvent()
        {
            try
            {
                // The worker path and the event path are exclusive: when a worker exists, the
                // stiffness matrix reports through it and the handler is not forwarded.
                if (m_worker != null)
                {
                    m_stiffness.Worker = m_worker;
                    m_stiffness.WorkerArgs = m_e;
                }
                else if (OnCalculateEvent != null)
                {
                    // Removing before adding keeps repeated calls from subscribing the same
                    // handler twice. Any exception in this block is caught and dropped, leaving
                    // the stiffness matrix without a worker or handler.
                    m_stiffness.OnCalculate -= OnCalculateEvent;
                    m_stiffness.OnCalculate += OnCalculateEvent;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// 报告进度
        /// </summary>
        /// <param name="args">计算事件参数</param>
        internal void ReportProgress(MeFemEventArgs args)
        {
            if (m_worker != null)
            {
                // The percent argument is always 0; the args carry the report. DoEvents lets the
                // UI message loop run while this thread is busy.
                m_worker.ReportProgress(0, args);
                System.Windows.Forms.Application.DoEvents();
            }
            else
            {
                // Copying the delegate to a local first means an unsubscribe between the null
                // check and the call cannot turn it into a call on null.
                MeFemThermEvents.OnCalculateEventHandler handler = OnCalculateEvent;
                if (handler != null)
                {
                    handler(args);
                }
            }
        }

        /// <summary>
        /// 报告进度
        /// </summary>
        /// <param name="text">进度文本</param>
        /// <param name="tag">附加数据</param>
        internal void ReportProgress(string text, object tag)
        {
            ReportProgress(new MeFemEventArgs(text, this, tag));
        }
        #endregion



        #region 公共方法

        /// <summary>
        /// 旋转结构体
        /// </summary>
        /// <param name="rx">绕x轴旋转角度(角度为单位)</param>
        /// <param name="ry">绕y轴旋转角度(角度为单位)</param>
        /// <param name="rz">绕z轴旋转角度(角度为单位)</param>
        public void Rotate(double rx, double ry, double rz)
        {
            // Angles arrive in degrees; for example, 90 becomes π/2. The combined transform is
            // RotationX · RotationY · RotationZ in Multiply's argument order. Rotations do not
            // commute, so reordering these calls changes the result.
            RigidTransform rotation = RigidTransform.Multiply(RigidTransform.RotationX(rx * Math.PI / 180), RigidTransform.RotationY(ry * Math.PI / 180));
            rotation = RigidTransform.Multiply(rotation, RigidTransform.RotationZ(rz * Math.PI / 180));

            // Nodes are numbered from 1. Every node is transformed, and its first dim (3)
            // coordinates are written back in place.
            for (int i = 1; i <= m_coords.CntNodes; ++i)
            {
                FemVector p = rotation.Apply(m_coords.GetCoordinate(i));
                for (int j = 1; j <= dim; ++j)
                {
                    m_coords[i, j] = p[j];
                }
            }
        }

        /// <summary>
        /// 释放内存
        /// </summary>
        public void ClearData()
        {
            // After this, CntNodes, CntElements and the getters throw NullReferenceException until
            // the tables are rebuilt.
            m_elements = null;
            m_forceExcitation = null;
            m_force = null;
            m_materials = null;
            m_stiffness = null;
            m_coords = null;
            m_solvers = null;
        }


        /// <summary>
        /// 获取激励力向量值
        /// </summary>
        /// <param name="index">索引标号</param>
        /// <returns>激励力向量值</returns>
        public double GetForceVectorValue(int index)
        {
            return m_forceExcitation[index];
        }

        /// <summary>
        /// 获取总体刚度矩阵
        /// </summary>
        /// <param name="indexI">行坐标I</param>
        /// <param name="indexJ">列坐标J</param>
        /// <returns>总体刚度矩阵</returns>
        public double GetStiffnessMatrixValue(int indexI, int indexJ)
        {
            return m_stiffness[indexI, indexJ];
        }

        #endregion


        #region 属性
        /// <summary>
        /// 节点总数
        /// </summary>
        public int CntNodes
        {
            // Row count of the coordinate matrix; the default table starts with one node.
            get { return m_coords.CntNodes; }
        }

        /// <summary>
        /// 单元总数
        /// </summary>
        public int CntElements
        {
            // Slot count of the element table, including slots never assigned.
            get { return m_elements.CntElements; }
        }

        /// <summary>
        /// 边界节点总数
        /// </summary>
        public int CntBoundarySections
        {
            get { return m_cntBoundarySections; }
        }

        #endregion

        #region 字段

        /// <summary>
        /// 一个单元(片)上的节点数
        /// </summary>
        internal int nodesPerElement = 4;

        /// <summary>
        /// 一个单元(片)上的自由度数：对温度场为1
        /// </summary>
        internal int dm = 1;


        /// <summary>
        /// 结构自由度数
        /// </summary>
        internal int dim = 3;

        /// <summary>
        /// 总体刚度矩阵
        /// </summary>
        internal StiffnessMatrixBase m_stiffness = new StiffnessMatrixSLI();

        /// <summary>
        /// 节点力向量
        /// </summary>
        internal FemVector m_force = new FemVector();

        /// <summary>
        /// 节点激励力向量
        /// </summary>
        internal FemVector m_forceExcitation = new FemVector();

        /// <summary>
        /// 节点坐标表
        /// </summary>
        internal FemCoordinateTable m_coords = new FemCoordinateTable(3, 1);

        /// <summary>
        /// 构成结构的单元集合
        /// </summary>
        internal FemElementTable m_elements = new FemElementTable(1);

        /// <summary>
        /// 结构所用材料类型等信息
        /// </summary>
        internal MaterialPropertyTable m_materials = new MaterialPropertyTable();

        /// <summary>
        /// 可能的派生解算器
        /// </summary>
        internal FemSolverTable m_solvers = new FemSolverTable(1);
        #endregion




        /// <summary>
        /// Backing value for CntBoundarySections. It is internal, so other code in the assembly can
        /// set it.
        /// </summary>
        internal int m_cntBoundarySections;

        /// <summary>
        /// 自定义错误或异常描述
        /// </summary>
        protected Exception excepion = null;

        /// <summary>
        /// Null unless the worker constructor was used. When null, progress goes through the
        /// OnCalculate event instead.
        /// </summary>
        private BackgroundWorker m_worker = null;
        private DoWorkEventArgs m_e = null;
    }
}
