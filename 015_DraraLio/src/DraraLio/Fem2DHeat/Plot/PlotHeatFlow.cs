/*
 * Extends PlotElementList with a list of heat-flow arrows, at most one per grid cell over the
 * model extent. CalcHeatFlowVectors builds the cells with FieldTriangulation from minX, minY,
 * sizeX, sizeY and the grid distance. In each cell it keeps the triangle element whose center lies
 * nearest the cell center, then scales all arrows so the longest equals maxArrowLen. The arrow
 * list is serialized after the base data, and Unlock unlocks only that list.
 */
using System;
using System.Runtime.Serialization;

namespace DraraLio.Fem2DHeat.Plot
{
	[Serializable]
	public class PlotHeatFlow : PlotElementList, IPlotListElement
	{
		/// <summary>
		/// Arrows built by CalcHeatFlowVectors; each cell's TriangListItem.index points into this
		/// list.
		/// </summary>
		PlotList<PlotHeatFlowVector> flowVectors = new PlotList<PlotHeatFlowVector>();

		#region load, construct, save

		/// <summary>
		/// Public empty constructor of elementList
		/// </summary>
		public PlotHeatFlow()
			:
			base(new PlotList<PlotElementBase>())
        {
        }

        /// <summary>
        /// Constructor with element list which has to be plotted
        /// </summary>
        /// <param name="eleList">list with elements</param>
        public PlotHeatFlow(PlotList<PlotElementBase> eleList)
            :
            base(eleList)
        {
        }

        #endregion

        /// <summary>
        /// Protected constructor (needed for serialisation)
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected PlotHeatFlow(SerializationInfo info, StreamingContext context)
			:
			base(info, context)
		{
			// A stream without flowVectors gets an empty list.
			try
			{
				flowVectors = (PlotList<PlotHeatFlowVector>)info.GetValue("flowVectors", typeof(PlotList<PlotHeatFlowVector>));
			}
			catch
			{
				flowVectors = new PlotList<PlotHeatFlowVector>();
			}
		}

		public PlotList<PlotHeatFlowVector> FlowVectors
		{
			get { return flowVectors; }
			set { flowVectors = value; }
		}

		#region Serialisierung

		/// <summary>
		/// ISerializable implementation
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("flowVectors", flowVectors);
		}
		#endregion


		/// <summary>
		/// Every element of EleList is cast to PlotTriangleElement, so any other element type
		/// throws InvalidCastException. Elements are skipped if they have no normalTempVector, if
		/// their center lies outside the grid, or if their cell has no item.
		/// </summary>
		public void CalcHeatFlowVectors(float gridDistances, float maxArrowLen)
		{
			flowVectors.Clear();
			Utilities.Triangulation.FieldTriangulation fieldTriang = new Utilities.Triangulation.FieldTriangulation(minX, minY, sizeX, sizeY, gridDistances);
			int xIndex = 0, yIndex = 0;
			foreach (PlotTriangleElement element in this.EleList)
			{
				HeatNode centerPos = element.GetCenter();
				if (element.normalTempVector == null)
					continue;
				if (!fieldTriang.searchIndex(centerPos, ref xIndex, ref yIndex))
					continue;
				Utilities.Triangulation.FieldTriangulation.TriangListItem triangItem = null;
				triangItem = fieldTriang.getTriangleItem(xIndex, yIndex);
				if (triangItem == null)
					continue;
				// A negative index marks a cell with no arrow yet; the first element found there
				// creates one and stores the arrow's position in the list in the cell.
				if (triangItem.index < 0)
				{
					PlotHeatFlowVector triang = new PlotHeatFlowVector(centerPos, new HeatNode(element.normalTempVector));
					triangItem.index = flowVectors.Count;
					flowVectors.Add(triang);
				}
				else
				{
					// Otherwise the arrow moves to this element if the element's center is closer
					// to the cell center than the arrow's current position.
					PlotHeatFlowVector triang = flowVectors[triangItem.index];
					HeatNode diff = fieldTriang.getCenter(xIndex, yIndex);
					float dist = diff.GetDistance2DTo(triang.Pos);
					if (diff.GetDistance2DTo(centerPos) < dist)
					{
						triang.Pos = centerPos;
						triang.Vector = new HeatNode(element.normalTempVector);
					}
				}
			}

			// The temperature component of each arrow vector is used as its magnitude. After
			// scaling, the largest absolute value equals maxArrowLen; for example, magnitudes 2
			// and 5 with maxArrowLen 10 become 4 and 10.
			float maxMag = 0;
			foreach (PlotHeatFlowVector vec in flowVectors)
				maxMag = Math.Max(maxMag, Math.Abs(vec.Vector.temperature));
			// With no vectors, or all magnitudes zero, maxMag is 0 and no vectors are scaled.
			float factor = maxArrowLen / maxMag;
			if (maxMag > 0)
				foreach (PlotHeatFlowVector vec in flowVectors)
					vec.Vector.temperature *= factor;
		}
        #region IPlotListElement-Member
        public void Unlock()
        {
            flowVectors.Unlock();
        }
        #endregion

    }
}
