using System;

using System.Runtime.Serialization;
using A;
namespace DraraLio.Fem2DHeat
{
    /// <summary>
    /// Holds a table of all triangular elements defined in a mesh.<br></br>
    /// Every triangle contains connections to three nodes, and the
    /// material number.
    /// </summary>
    [Serializable()]
    internal class ElementTable : ISerializable
    {
        /// <summary>
        /// Triangle number i is stored in slot i-1; materials holds the material number.
        /// </summary>
        private int[] node1, node2, node3, materials;
        private object[] tags;  // User reference.
        /// <summary>
        /// Whether we should perform adaptive refinement.
        /// </summary>
        private bool[] toRefine;
        private int cnt_elements;
        private bool already_initialized = false;

        public ElementTable()
        {
        }
        /// <summary>
        /// Serialize data.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected ElementTable(SerializationInfo info, StreamingContext context)
        {
            // Tags are not serialized
            node1 = (int[])info.GetValue(GI.L(9374), typeof(int[]));
            // tags and toRefine are not stored; they are recreated below with default values.
            node2 = (int[])info.GetValue(GI.L(9385), typeof(int[]));
            node3 = (int[])info.GetValue(GI.L(9396), typeof(int[]));
            materials = (int[])info.GetValue(GI.L(9407), typeof(int[]));
            // The element count is rebuilt from the array length.
            this.cnt_elements = this.node1.Length;
            this.tags = new object[this.cnt_elements];
            this.toRefine = new bool[this.cnt_elements];
            for (int a = 0; a < this.cnt_elements; a++)
                this.toRefine[a] = true;
        }

        ~ElementTable()
        {
            node1 = null;
            node2 = null;
            node3 = null;
            materials = null;
            tags = null;
        }

        /// <summary>
        /// Copies element data from another element table.
        /// </summary>
        /// <param name="source">Table to copy from.</param>
        public void CopyFrom(ElementTable source)
        {
            already_initialized = true;
            cnt_elements = source.cnt_elements;
            node1 = new int[cnt_elements];
            node2 = new int[cnt_elements];
            node3 = new int[cnt_elements];
            materials = new int[cnt_elements];
            tags = new object[cnt_elements];
            this.toRefine = new bool[this.cnt_elements];
            for (int a = 0; a < cnt_elements; a++)
            {
                node1[a] = source.node1[a];
                node2[a] = source.node2[a];
                node3[a] = source.node3[a];
                materials[a] = source.materials[a];
                // Tags are copied by reference, so both tables point to the same tag objects.
                tags[a] = source.tags[a];
                toRefine[a] = source.toRefine[a];
            }

        }
        /// <summary>
        /// Serialization
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Only the cnt_elements set slots are written, as the count is read back from the length.
            int[] n1 = node1, n2 = node2, n3 = node3, m = materials;
            Array.Resize(ref n1, cnt_elements);
            Array.Resize(ref n2, cnt_elements);
            Array.Resize(ref n3, cnt_elements);
            Array.Resize(ref m, cnt_elements);
            info.AddValue(GI.L(9374), n1);
            info.AddValue(GI.L(9385), n2);
            info.AddValue(GI.L(9396), n3);
            info.AddValue(GI.L(9407), m);
        }

        /// <summary>
        /// Allocates the element table arrays.
        /// </summary>
        /// <param name="cnt_elements"></param>
        public void Allocate(int cnt_elements)
        {
            // Repeated Allocate calls are ignored.
            if (already_initialized)
                return;

            this.already_initialized = true;
            this.cnt_elements = cnt_elements;
            this.node1 = new int[cnt_elements];
            this.node2 = new int[cnt_elements];
            this.node3 = new int[cnt_elements];
            this.materials = new int[cnt_elements];
            this.tags = new object[cnt_elements];
            this.toRefine = new bool[this.cnt_elements];
            for (int a = 0; a < cnt_elements; a++)
            {
                node1[a] = -1;
                node2[a] = -1;
                node3[a] = -1;
                materials[a] = -1;
                this.tags[a] = null;
                // New elements default to being refined.
                this.toRefine[a] = true;
            }

        }

        /// <summary>
        /// Computes the bandwidth of the stiffness matrix.
        /// </summary>
        /// <returns></returns>
        public int ComputeBandwidth()
        {
            // Find maximal bandwidth
            int a = 0, num1 = 0, num2 = 0, num3 = 0, num4 = 0, bandwidth = 0;

            // Loop over all elements
            a = 1;
            // Bandwidth is the largest difference between two node numbers in one triangle. For
            // example, nodes 4, 9 and 6 give 5. Triangles are numbered 1..cnt_elements.
            for (; a <= this.cnt_elements; a++)
            {
                // Loop over node per triangle
                num3 = 1;
                for (; num3 < 4; num3++)
                {
                    num1 = this.GetNode(num3, a); // NcornerTriangle

                    // Loop to get maximum and minimum node number
                    num4 = 1;
                    for (; num4 < 4; num4++)
                    {
                        num2 = this.GetNode(num4, a); // NcornerTriangle

                        // Checking every ordered pair makes max(num2 - num1) the node spread,
                        // never negative.
                        bandwidth = Math.Max(bandwidth, num2 - num1);
                    }
                }
            }

            return bandwidth;

        }

        /// <summary>
        /// Adds a triangle to the element table.
        /// </summary>
        public void AddTriangle(int num, int node1, int node2, int node3)
        {
            // This overload leaves the material, tag and refine flag unchanged.
            if (num < 1 || num > cnt_elements)
                return;

            this.node1[num - 1] = node1;
            this.node2[num - 1] = node2;
            this.node3[num - 1] = node3;
        }

        /// <summary>
        /// Adds a triangle element to the element table.
        /// </summary>
        public void AddTriangle(int num, int node1, int node2, int node3, int material, bool toRefine)
        {
            if (num < 1 || num > cnt_elements)
                return;

            this.node1[num - 1] = node1;
            this.node2[num - 1] = node2;
            this.node3[num - 1] = node3;
            this.materials[num - 1] = material;
            this.toRefine[num - 1] = toRefine;
        }

        /// <summary>
        /// Adds a triangle element to the element table.
        /// </summary>
        public void AddTriangle(int num, int node1, int node2, int node3, int material, object tag, bool toRefine)
        {
            if (num < 1 || num > cnt_elements)
                return;

            this.node1[num - 1] = node1;
            this.node2[num - 1] = node2;
            this.node3[num - 1] = node3;
            this.materials[num - 1] = material;
            this.tags[num - 1] = tag;
            this.toRefine[num - 1] = toRefine;

        }

        /// <summary>
        /// Gets node #1 for triangle
        /// </summary>
        /// <param name="triangleNumber"></param>
        /// <returns></returns>
        public int GetNode1(int triangleNumber)
        {
            // Out-of-range triangle numbers return 0, which is not a valid 1-based node.
            if (triangleNumber < 1 || triangleNumber > cnt_elements)
                return 0;

            return this.node1[triangleNumber - 1];
        }

        /// <summary>
        /// Gets node #2 for triangle
        /// </summary>
        /// <param name="triangleNumber"></param>
        /// <returns></returns>
        public int GetNode2(int triangleNumber)
        {
            if (triangleNumber < 1 || triangleNumber > cnt_elements)
                return 0;

            return this.node2[triangleNumber - 1];
        }

        /// <summary>
        /// Gets node #3 for triangle
        /// </summary>
        /// <param name="triangleNumber"></param>
        /// <returns></returns>
        public int GetNode3(int triangleNumber)
        {
            if (triangleNumber < 1 || triangleNumber > cnt_elements)
                return 0;

            return this.node3[triangleNumber - 1];
        }

        /// <summary>
        /// Gets whether the triangle should undergo adaptive refinement.
        /// </summary>
        /// <param name="triangleNumber"></param>
        /// <returns></returns>
        public bool GetToRefine(int triangleNumber)
        {
            if (triangleNumber < 1 || triangleNumber > cnt_elements)
                return false;

            return this.toRefine[triangleNumber - 1];
        }

        /// <summary>
        /// Gets node number for the three. (1 ... 3)
        /// </summary>
        /// <param name="filedNo">1, 2 or 3</param>
        /// <param name="triangleNumber"></param>
        /// <returns></returns>
        public int GetNode(int filedNo, int triangleNumber)
        {
            if (triangleNumber < 1 || triangleNumber > cnt_elements)
                return 0;

            if (filedNo < 1 || filedNo > 3)
                return 0;

            switch (filedNo)
            {
                case 1:
                    return this.node1[triangleNumber - 1];
                case 2:
                    return this.node2[triangleNumber - 1];
                case 3:
                    return this.node3[triangleNumber - 1];
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Gets the tag object for a specific triangle.
        /// </summary>
        /// <param name="triangleNumber"></param>
        /// <returns></returns>
        public object GetTag(int triangleNumber)
        {
            // Out-of-range triangle numbers return a boxed 0, not null.
            if (triangleNumber < 1 || triangleNumber > cnt_elements)
                return 0;

            return this.tags[triangleNumber - 1];


        }

        /// <summary>
        /// Sets the tag object for a specific triangle.
        /// </summary>
        /// <param name="elementNumber"></param>
        /// <param name="tag"></param>
        public void SetTag(int elementNumber, object tag)
        {
            if (elementNumber < 1 || elementNumber > cnt_elements)
                return;
            tags[elementNumber-1] = tag;
        }

        /// <summary>
        /// Gets material number for the triangle.
        /// </summary>
        /// <param name="triangleNumber"></param>
        /// <returns></returns>
        public int GetMaterial(int triangleNumber)
        {
            if (triangleNumber < 1 || triangleNumber > cnt_elements)
                return 0;

            return this.materials[triangleNumber - 1];
        }
        #region PublicProperties

        /// <summary>
        /// Number of elements.
        /// </summary>
        public int CntElements
        {
            get { return cnt_elements; }
            // The setter does not resize the arrays, so the range checks follow whatever value is
            // set here.
            set { cnt_elements = value; }
        }

        /// <summary>
        /// Dimension of matrix index 
        /// </summary>
        public int Dimension
        {
            // Reports the allocated length, which can differ from CntElements after the setter
            // changes it.
            get { return materials.Length; }
        }
        #endregion

    }
}
