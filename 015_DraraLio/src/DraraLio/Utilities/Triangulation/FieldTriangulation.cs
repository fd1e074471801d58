using System;
using DraraLio.Fem2DHeat.Plot;

namespace DraraLio.Utilities.Triangulation
{
    /// <summary>
    /// A square grid of cells of side gridDistance laid over the field minX..minX+sizeX,
    /// minY..minY+sizeY, so that at most one item (a flow arrow) is kept per cell.
    /// </summary>
    public class FieldTriangulation
    {
        /// <summary>
        /// One grid cell; index is the position of its item in the caller's list, -1 while empty.
        /// </summary>
        public class TriangListItem
        {
            public int index = -1;
        }

        private float minX;
        private float minY;
        private float gridDistance;
        private TriangListItem[,] items;

        public FieldTriangulation(float minX, float minY, float sizeX, float sizeY, float gridDistance)
        {
            this.minX = minX;
            this.minY = minY;
            this.gridDistance = gridDistance;
            int countX = Math.Max(1, (int)Math.Ceiling(sizeX / gridDistance));
            int countY = Math.Max(1, (int)Math.Ceiling(sizeY / gridDistance));
            items = new TriangListItem[countX, countY];
        }

        /// <summary>
        /// The cell that holds pos; false when pos lies outside the field.
        /// </summary>
        public bool searchIndex(HeatNode pos, ref int xIndex, ref int yIndex)
        {
            int x = (int)Math.Floor((pos.X - minX) / gridDistance);
            int y = (int)Math.Floor((pos.Y - minY) / gridDistance);
            // A point on the far border belongs to the last cell.
            if (x == items.GetLength(0)) x--;
            if (y == items.GetLength(1)) y--;
            if (x < 0 || y < 0 || x >= items.GetLength(0) || y >= items.GetLength(1))
            {
                return false;
            }
            xIndex = x;
            yIndex = y;
            return true;
        }

        /// <summary>
        /// The item of a cell, created empty on first use.
        /// </summary>
        public TriangListItem getTriangleItem(int xIndex, int yIndex)
        {
            if (items[xIndex, yIndex] == null)
            {
                items[xIndex, yIndex] = new TriangListItem();
            }
            return items[xIndex, yIndex];
        }

        public HeatNode getCenter(int xIndex, int yIndex)
        {
            return new HeatNode(minX + (xIndex + 0.5f) * gridDistance, minY + (yIndex + 0.5f) * gridDistance, 0f);
        }
    }
}
