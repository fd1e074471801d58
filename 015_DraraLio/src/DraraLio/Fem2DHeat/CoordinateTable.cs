using System;
using System.Data;
using System.Runtime.Serialization;

using A;
using DraraLio.FemMath;

namespace DraraLio.Fem2DHeat
{
    /// <summary>
    /// Points used to serialize the coordinate array.
    /// </summary>
    [Serializable()]
    internal class CoordinateTable : ISerializable
    {
        /// <summary>
        /// Node i is stored in slot i-1; x and y are kept in separate arrays of the same length.
        /// </summary>
        private double[] x_coords, y_coords;
        private byte[] dirichletFlag;
        private int cnt_node;
        private bool already_initialized = false;


        public CoordinateTable()
        {
        }

        /// <summary>
        /// Serialize data
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected CoordinateTable(SerializationInfo info, StreamingContext context)
        {
            x_coords = (double[])info.GetValue(GI.L(9214), typeof(double[]));
            y_coords = (double[])info.GetValue(GI.L(9231), typeof(double[]));
            dirichletFlag = (byte[])info.GetValue(GI.L(9248), typeof(byte[]));
            // The node count is taken from the array length; GetObjectData writes only the set
            // slots.
            cnt_node = x_coords.Length;

        }

        ~CoordinateTable()
        {
            x_coords = null;
            y_coords = null;
            dirichletFlag = null;

        }

        /// <summary>
        /// Stores only the three arrays, cut to the node count, so the count rebuilt from their
        /// length when the object is read back is right.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            double[] x = x_coords, y = y_coords;
            byte[] flags = dirichletFlag;
            Array.Resize(ref x, cnt_node);
            Array.Resize(ref y, cnt_node);
            Array.Resize(ref flags, cnt_node);
            info.AddValue(GI.L(9214), x);
            info.AddValue(GI.L(9231), y);
            info.AddValue(GI.L(9248), flags);
        }
        /// <summary>
        /// Copies node table data from another node table.
        /// </summary>
        /// <param name="source">Node table for copying.</param>
        public void CopyFrom(CoordinateTable source)
        {
            // Only as many slots as the source's node count are copied, so the extra capacity
            // FindOrInsertNode needs is lost.
            cnt_node = source.cnt_node;
            already_initialized = true;
            x_coords = new double[cnt_node];
            y_coords = new double[cnt_node];
            dirichletFlag = new byte[cnt_node];
            for (int a = 0; a < cnt_node; a++)
            {
                x_coords[a] = source.x_coords[a];
                y_coords[a] = source.y_coords[a];
                dirichletFlag[a] = source.dirichletFlag[a];
            }
        }
        /// <summary>
        /// Allocate memory for the node table arrays.
        /// </summary>
        /// <param name="cnt_node"></param>
        public void Allocate(int cnt_node)
        {

            // Repeated Allocate calls keep the first size and values.
            if (already_initialized)
                return;

            already_initialized = true;
            x_coords = new double[cnt_node];
            y_coords = new double[cnt_node];
            dirichletFlag = new byte[cnt_node];
            this.cnt_node = cnt_node;
            for (int a = 0; a < cnt_node; a++)
            {
                // -1e300 marks coordinates that were never set.
                x_coords[a] = -1e300;
                y_coords[a] = -1e300;
                dirichletFlag[a] = 0;
            }


        }

        /// <summary>
        /// Initilizes node table
        /// </summary>
        /// <param name="num"></param>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <returns></returns>
        public int SetNode(int num, double x, double y)
        {

            // Returns 1 for an out-of-range node number and 0 on success.
            if (num < 1 || num > cnt_node)
                return 1;

            x_coords[num - 1] = x;
            y_coords[num - 1] = y;

            return 0;
        }

        /// <summary>
        /// Initilizes node table with Dirichlet flag
        /// </summary>
        /// <param name="num"></param>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <param name="dirichlet"></param>
        /// <returns></returns>
        public int SetNode(int num, double x, double y, byte dirichlet)
        {
            if (num < 1 || num > cnt_node)
                return 1;

            x_coords[num - 1] = x;
            y_coords[num - 1] = y;
            dirichletFlag[num - 1] = dirichlet;
            return 0;
        }

        /// <summary>
        /// Get x-coordinate for the node
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        public double GetX(int num)
        {
            // No range check: an index outside 1..CntNodes throws.
            return x_coords[num - 1];
        }

        /// <summary>
        /// Get y-coordinate for the node
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        public double GetY(int num)
        {
            return y_coords[num - 1];
        }

        /// <summary>
        /// Get node vector for node
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        public FemVector GetNodeVector(int num)
        {
            return new FemVector(x_coords[num - 1], y_coords[num - 1]);
        }

        /// <summary>
        /// Lookup node table for a node with given coordinates
        /// </summary>
        /// <param name="coord"></param>
        /// <returns></returns>
        public int FindNode(FemVector coord)
        {
            int num_node = -1;
            for (int a = 0; a < cnt_node; a++)
            {
                // The FemVector is indexed from 1, so coord[1] is x and coord[2] is y.
                double dx = x_coords[a] - coord[1];
                double dy = y_coords[a] - coord[2];
                // Two nodes closer than 1e-6 count as the same node.
                if (Math.Sqrt(dx * dx + dy * dy) < 1e-6)
                {
                    num_node = a + 1;
                    break;
                }
            }
            if (num_node < 0)
            {
                // Throws when no free slot is left. Allocate sets the count equal to the capacity,
                // so this only succeeds after CntNodes has been lowered.
                if (cnt_node >= x_coords.Length)
                {
                    throw new Exception(GI.L(9275));
                }
                // Insert node
                x_coords[cnt_node] = coord[1];
                y_coords[cnt_node] = coord[2];
                cnt_node++;
                // The new node's number is 1-based, equal to the new count.
                num_node = cnt_node;
            }

            return num_node;
        }

        /// <summary>
        /// Set Dirichlet boundary condition flag.
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        public int SetDirichletFlag(int num)
        {
            if (num < 1 || num > cnt_node)
                return 1;

            dirichletFlag[num - 1] = 1;
            return 0;
        }


        /// <summary>
        /// Get Dirichlet boundary condition flag.
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        public int GetDirichletFlag(int num)
        {
            // Out-of-range node numbers return 1, the same value as a set Dirichlet flag.
            if (num < 1 || num > cnt_node)
                return 1;

            return dirichletFlag[num - 1];

        }

        #region PublicProperties
        /// <summary>
        /// Number of nodes.
        /// </summary>
        public int CntNodes
        {
            get { return cnt_node; }
            // The setter changes the count only, not the array size, so it can hide slots or
            // expose slots beyond the arrays.
            set { cnt_node = value; }
        }


        /// <summary>
        /// Dimension of coordinate arrays.
        /// </summary>
        public int Dimension
        {
            get { return x_coords.Length; }
        }
        #endregion
    }


}
