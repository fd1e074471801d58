/*
 * Provides mesh helper types: node pairs, triangles made of three directed edges that point back
 * at their triangle, and a uniform grid of square boxes that maps a plot position to a cell. A
 * triangle's edges run 1→2, 2→3 and 3→1; NeighbourEdge is not set here. Grid cells are created on
 * first access.
 */
using System;

namespace A
{
	/// <summary>
	/// Pair of node numbers.
	/// </summary>
	internal class NodePair
	{
		public int Node1 = -1, Node2 = -1;

		public NodePair(int node1, int node2)
		{
			this.Node1 = node1;
			this.Node2 = node2;
		}
	}

	/// <summary>
	/// Edge of a triangle element.
	/// </summary>
	internal class TriangleEdge
	{
		public int Node1;
		public int Node2;
		public TriangleElement Triangle;
		public TriangleEdge NeighbourEdge;
		public double Value;

		public TriangleEdge(TriangleElement triangle, int node1, int node2, double value)
		{
			Triangle = triangle;
			Node1 = node1;
			Node2 = node2;
			Value = value;
		}
	}

	/// <summary>
	/// Triangle element with three edges.
	/// </summary>
	internal class TriangleElement
	{
        public int Number;
        private double size = 0.0;

		public TriangleEdge[] Edges = new TriangleEdge[3];

		public TriangleElement(int triangleNumber, int node1, int node2, int node3, double prop1, double prop2,double prop3)
		{
			Number = triangleNumber;

			Edges[0] = new TriangleEdge(this,node1,node2,prop1);
			Edges[1] = new TriangleEdge(this,node2,node3,prop2);
			Edges[2] = new TriangleEdge(this, node3,node1,prop3);
			
			// Size is the largest of the three edge values; 0.2, 0.5 and 0.3 give 0.5.
			size = Math.Max(prop1,prop2);
			size = Math.Max(size,prop3);
		}

		public TriangleElement(int triangleNumber, int node1, int node2, int node3, double prop1, double prop2, double prop3, double prop4)
		{
			Number = triangleNumber;
			Edges[0] = new TriangleEdge(this, node1, node2, prop1);
			Edges[1] = new TriangleEdge(this, node2, node3, prop2);
			Edges[2] = new TriangleEdge(this, node3, node1, prop3);

            // The four-value form stores prop4 as the size instead of the largest edge value.
            M = prop4;
		}

		public int IndexOf(TriangleEdge edge) 
		{
			for (int a= 0; a< Edges.Length; a++) 
			{
				// TriangleEdge does not override Equals, so this compares references and gives -1
				// for an edge of another triangle.
				if (Edges[a].Equals(edge)) 
				{
					return a;
				}
			}
			return -1;
		}

		#region Properties
		/// <summary>
		/// h_, M and P all read and write the same size field, so setting one changes the other
		/// two.
		/// </summary>
		public double h_ 
		{
			get {return size;}
			set {size = value;}
		}

        public double M
        {
            get { return size; }
            set { size = value; }
        }

        public double P
        {
            get { return size; }
            set { size = value; }
        }
		#endregion
	}

	/// <summary>
	/// Grid of boxes used to look up nodes by position.
	/// </summary>
	internal class NodeGrid 
	{
		private float leftPosition, bottomPosition, boxSize;
		private NodeGrid.Cell[,] nodes;
		int cntRows, cntCols;

		public NodeGrid(float cartLeftPos, float cartBottomPos, float cartRightPos, float cartTopPos, float boxSize) 
		{
			this.leftPosition    = cartLeftPos;
			this.bottomPosition  = cartBottomPos;
			this.boxSize = boxSize;
			try
			{
				// Rows run along x and columns along y. The count is (right - left)/boxSize + 1;
				// for example, left = 0, right = 10 and box = 3 gives 4 rows.
				this.cntRows = (int)((cartRightPos - cartLeftPos) / boxSize)+1;
				this.cntCols =  (int)((cartTopPos - cartBottomPos) / boxSize)+1;

				this.nodes = new NodeGrid.Cell[this.cntRows,this.cntCols];
			} 
			catch 
			{
                // If creating the array throws, nodes stays null and GetCellIndex returns false
                // for every position.
                nodes = null;
            }
		}

		public bool GetCellIndex(DraraLio.Fem2DHeat.Plot.HeatNode pos, ref int row, ref int col) 
		{
			if (nodes == null)
				return false;

			float xValue = pos.X - leftPosition;
			float yValue  = pos.Y - bottomPosition;

			// Division truncates toward zero: with left 0 and box 3, x = 7 gives row 2, and x = -1
			// also gives row 0. Indexes are not range-checked here; GetCell does that.
			row = (int)(xValue / boxSize);
			col = (int)(yValue / boxSize);
			return true;
		}

		public NodeGrid.Cell GetCell(int row, int col) 
		{
			if (row >= cntRows || row < 0)
				return null;
			if (col >= cntCols || col < 0)
				return null;

			NodeGrid.Cell node = this.nodes[row,col];

			// Returns null outside the grid and creates the cell on first use inside it.
			if (node ==null) 
			{
				node = new NodeGrid.Cell();
				this.nodes[row,col] = node;
			}
			return node;
		}



		/// <summary>
		/// Returns center of node in matrix.
		/// </summary>
		/// <param name="row"></param>
		/// <param name="col"></param>
		/// <returns></returns>
		public DraraLio.Fem2DHeat.Plot.HeatNode GetCellCenter(int row, int col) 
		{
			// The center is half a box past the cell corner: left 0, box 3, row 2 gives 0 + 6 +
			// 1.5 = 7.5.
			float x = leftPosition + row*boxSize + 0.5f*boxSize;
			float y = bottomPosition + col*boxSize + 0.5f*boxSize;
			return new DraraLio.Fem2DHeat.Plot.HeatNode(x,y,0);
		}

		internal class Cell
		{
			/// <summary>
			/// Stays -1 until a node number is assigned.
			/// </summary>
			public int NodeNumber  = -1;
		}
	}
}
