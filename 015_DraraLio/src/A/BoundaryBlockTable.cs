using System;


namespace A
{
	/// <summary>
    /// Boundary block table for 2D fem problems.
    /// </summary>
    internal class BoundaryBlockTable {
        /// <summary>
        /// Each array holds one slot per block; slot i belongs to block number i+1, since every
        /// accessor takes a 1-based block index.
        /// </summary>
        private int[] startNodes, endNodes, boundaryNodes, elementsInTriangle;
        private double[] parameters1, parameters2;
        private int cntBlocks;
        /// <summary>
        /// Set by Allocate and CopyFrom; once true, Allocate does nothing, so a table cannot be
        /// resized through Allocate.
        /// </summary>
        private bool alreadyInitialized = false;

        #region Construction / Destruction

        public BoundaryBlockTable()
        {
        }
        ~BoundaryBlockTable()
        {
            startNodes = null; endNodes = null; boundaryNodes = null; elementsInTriangle = null; parameters1 = null;
            parameters2 = null;
        }
        #endregion

        #region PublicProperties

        /// <summary>
        /// Number of boundary blocks.
        /// </summary>
        public int CntBlocks
        {
            // Reads the stored count, which can differ from CountBlocks because the setter below
            // only grows the arrays and never shrinks them.
            get {return cntBlocks;}
            // Raising the count above the allocated size grows the arrays, so the index checks
            // in the getters and setters always stay inside the arrays.
            set
            {
                if (value > (parameters1 == null ? 0 : parameters1.Length))
                {
                    Array.Resize(ref startNodes, value);
                    Array.Resize(ref endNodes, value);
                    Array.Resize(ref boundaryNodes, value);
                    Array.Resize(ref elementsInTriangle, value);
                    Array.Resize(ref parameters1, value);
                    Array.Resize(ref parameters2, value);
                }
                cntBlocks = value;
            }
        }
        #endregion 

        #region PublicCode

        ///  <summary>
        /// Copies block data from another block table.
        ///  </summary>
        ///  <param name="source">Table to copy from.</param>
        public void CopyFrom(BoundaryBlockTable source) 
        {         
            // Marks the table as filled so a later Allocate call leaves the copied data untouched.
            alreadyInitialized = true;
            cntBlocks = source.cntBlocks;
            // Fresh arrays are created, so later changes to the source do not show up in this
            // table.
            startNodes = new int[cntBlocks];
            endNodes = new int[cntBlocks];
            boundaryNodes = new int[cntBlocks];
            elementsInTriangle = new int[cntBlocks];
            parameters1 = new double[cntBlocks];
            parameters2 = new double[cntBlocks];

            for (int a = 0; a < cntBlocks; a++)
            {
                startNodes[a] = source.startNodes[a];
                endNodes[a] = source.endNodes[a];
                boundaryNodes[a] = source.boundaryNodes[a];
                elementsInTriangle[a] = source.elementsInTriangle[a];
                parameters1[a] = source.parameters1[a];
                parameters2[a] = source.parameters2[a];
            }

        }

        /// <summary>
        /// Allocates memory for the block table.
        /// </summary>
        /// <param name="cnt_blocks">Number of blocks.</param>
        public void Allocate(int cnt_blocks) 
        {
            // A second Allocate is ignored; the first size and any values already set stay in
            // place.
            if (alreadyInitialized)
                return;

            alreadyInitialized = true;
            // Set default values
            cntBlocks = cnt_blocks;
            startNodes = new int[cnt_blocks];
            endNodes = new int[cnt_blocks];
            boundaryNodes = new int[cnt_blocks];
            elementsInTriangle = new int[cnt_blocks];
            parameters1 = new double[cnt_blocks];
            parameters2 = new double[cnt_blocks];
            // Fills every slot with markers, so blocks never set can be told apart from read ones.
            Initialize();
        }

        /// <summary>
        /// Initialize boundary conditions.
        /// </summary>
        public void Initialize()
        {
            for (int a=0; a<cntBlocks; a++)
            {
                startNodes[a] = -1;
                endNodes[a] = -1;
                boundaryNodes[a] = -1;
                elementsInTriangle[a] = -1;
                // A value of -1e300 marks a parameter that was never set; no real conductivity or
                // temperature is that low.
                parameters1[a] = -1e300;
                parameters2[a] = -1e300;
            }
            
        }
        /// <summary>  
        ///  Sets block parameters
        /// </summary>
        /// <param name="blockValue">Block index 1 ... CntBlocks</param>
        /// <param name="node1">Start node of the boundary</param>
        /// <param name="node2">End node of the boundary</param>
        /// <param name="node3">End block</param>
        /// <param name="blockElementInTriangle">Element in Trianlge 1,2,3</param>
        /// <param name="par1">K-X or temperature</param>
        /// <param name="par2">Neumann flux or K-Y</param>
        public void SetBlock(int blockValue, int node1, int node2, int node3, int blockElementInTriangle, double par1, double par2) 
        {
            // Block numbers outside 1..CntBlocks are dropped without notice.
            if (blockValue < 1 || blockValue > cntBlocks)
                return;
            
            // Block numbers start at 1, so block 1 is stored in slot 0.
            startNodes[blockValue-1] = node1;
            endNodes[blockValue-1] = node2;
            boundaryNodes[blockValue-1] = node3;
            elementsInTriangle[blockValue-1] = blockElementInTriangle;
            parameters1[blockValue-1] = par1;   
            parameters2[blockValue-1] = par2;
        }

        /// <summary>
        ///  Sets block parameters
        /// </summary>
        /// <param name="blockValue">Boundary Index</param>
        /// <param name="node1">Start node of the boundary</param>
        /// <param name="node2">End node of the boundary</param>
        public void SetBlockNodes(int blockValue, int node1, int node2) 
        {
            // Out-of-range block numbers are ignored, like in SetBlock.
            if (blockValue < 1 || blockValue > cntBlocks)
                return;
          
            startNodes[blockValue-1] = node1;
            endNodes[blockValue-1] = node2;
        }

        /// <summary>
        ///  Sets block parameters
        /// </summary>
        /// <param name="blockValue">Boundary Index</param>
        /// <param name="node">Boundary Node</param>
        /// <param name="elementInTri">Element in triangle</param>
        /// <param name="par1">Temperature</param>
        /// <param name="par2">RadiatorSize</param>
        public void SetBlockConditions(int blockValue, int node, int elementInTri, double par1, double par2) 
        {
            // Out-of-range block numbers are ignored without an error.
            if (blockValue < 1 || blockValue > cntBlocks)
                return;
 
            boundaryNodes[blockValue-1] = node;
            elementsInTriangle[blockValue-1] = elementInTri;
            parameters1[blockValue-1] = par1;   
            parameters2[blockValue-1] = par2;

        }

        /// <summary>
        /// Gets start node of a block.
        /// </summary>
        /// <param name="blockValue"></param>
        /// <returns></returns>
        public int GetStartNode(int blockValue) 
        {
            // An out-of-range block number returns 1, which cannot be told apart from a real node
            // number 1.
            if (blockValue < 1 || blockValue> cntBlocks)
                return 1;
            
            return startNodes[blockValue-1];
        }

        /// <summary>
        /// Gets end node of a block.
        /// </summary>
        /// <param name="blockValue"></param>
        /// <returns></returns>
        public int GetEndNode(int blockValue) 
        {
            if (blockValue < 1 || blockValue > cntBlocks)
                return 1;
            return endNodes[blockValue-1];
        }

        /// <summary>
        /// Gets boundary node #1 or #2 for a specific block.
        /// </summary>
        /// <param name="fieldType"></param>
        /// <param name="blockValue"></param>
        /// <returns></returns>
        public int GetNode(int fieldType, int blockValue)
        {
            // The range check comes first, so a bad block number returns 1 even when fieldType is
            // also invalid.
            if (blockValue < 1 || blockValue > cntBlocks)
                return 1;
            // fieldType 1 gives the start node, 2 the end node, and any other value gives 0.
            switch(fieldType)
            {
                case 1:
                    return startNodes[blockValue-1];
                case 2:
                    return endNodes[blockValue-1];
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Gets boundary element index. (zeroth or first order)
        /// </summary>
        /// <param name="blockValue">Boundary Index</param>
        public int GetBoundaryNode(int blockValue) 
        {
            // Out-of-range block numbers return 1.
            if (blockValue < 1 || blockValue > cntBlocks)
                return 1;
            
            return boundaryNodes[blockValue-1];
        }

        /// <summary>
        /// Gets boundary sub-element index (zero - first)
        /// </summary>
        /// <param name="blockValue">Boundary Index</param>
        public int GetElementInTriangle(int blockValue) 
        {
            if (blockValue < 1 || blockValue > cntBlocks)
                return 1;
            return elementsInTriangle[blockValue-1];
        }


        /// <summary>
        /// Gets block boundary condition parameters
        /// </summary>
        /// <param name="blockValue"></param>
        public double GetParameter1(int blockValue) 
        {
            // Out-of-range block numbers return 1.0 instead of the -1e300 marker.
            if (blockValue < 1 || blockValue > cntBlocks)
                return 1.0;
            return parameters1[blockValue-1];
        }

        /// <summary>
        /// Gets block boundary conditions
        /// </summary>
        /// <param name="blockValue"></param>
        public double GetParameter2(int blockValue) 
        {
            if (blockValue < 1 || blockValue > cntBlocks)
                return 1.0;
            return parameters2[blockValue-1];
        }

        /// <summary>
        /// Gets the allocated number of blocks.
        /// </summary>
        public int CountBlocks 
        {
            // Reports the allocated array length, which can differ from CntBlocks after the setter
            // changes it.
            get 
            { 
                // Throws if neither Allocate nor CopyFrom has run, because the arrays are still
                // null.
                return parameters1.Length; 
            }
        }

        #endregion
    }
}
