using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

using Brivelin.CyAEC.Elements.OpeningConstruction;


namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// Class holding a raster of X and Y rasterelements.
	/// </summary>
	[Serializable]
	public class Raster : ICloneable, ICopyable<Raster>, ISerializable
	{
		/// <summary>
		/// The parent is not serialized; after deserialization it stays null until
		/// ReconstructReferences is called, and ApplyParameters needs it for notifications.
		/// </summary>
		private Construction        parent;
		/// <summary>
		/// Each entry is the length of one field; n fields give n+1 nodes, numbered 0 to n from the
		/// origin.
		/// </summary>
		private readonly BaseList<double>  fieldsX;
		private readonly BaseList<double>  fieldsY;

		// Minimum size for a rasterelement.
		private const double MinFieldLength = 0.1;


    #region Constructors and Destructors

    /// <summary>
    /// Constructor of the Raster class.
    /// </summary>
    /// <param name="parentConstruction">The parent construction.</param>
    public Raster(Construction parentConstruction)
		{
			parent  = parentConstruction;
			fieldsX = new BaseList <double>();
			fieldsY = new BaseList <double>();
		}

    /// <summary>
    /// Constructor of the Raster class, which creates a copy of the values from a 
    /// source raster into a new one.
    /// </summary>
    /// <param name="srcRaster">The source raster.</param>
    public Raster(Raster srcRaster)
    {
      // Param check
      if ( srcRaster == null)
        throw new BaseArgumentNullException("srcRaster");

      // Lists are created empty here and filled by AssignValuesTo, which also copies the parent
      // reference.
      fieldsX = new BaseList<double>(srcRaster.fieldsX.Count);
      fieldsY = new BaseList<double>(srcRaster.fieldsY.Count);

      // Copy values now.
      srcRaster.AssignValuesTo(this);
    }

    /// <summary>
    /// Deserialization constructor.
    /// </summary>
    /// <param name="info">The SerializationInfo object holding the serialized data.</param>
    /// <param name="context">The StreamingContext object describing the serialization source.</param>
    protected Raster(SerializationInfo info, StreamingContext context)
    {
      fieldsX = (BaseList<double>)info.GetValue("fieldsX", typeof(BaseList<double>));
      fieldsY = (BaseList<double>)info.GetValue("fieldsY", typeof(BaseList<double>));
    }

    #endregion

    #region Methods

    //--------------------------------------------
    //
    // ICloneable members
    //
    /// <summary>
    /// ICloneable.Clone implementation.
    /// </summary>
    /// <returns>A clone of the current object.</returns>
    public virtual object Clone()
    {
      return new Raster(this);
    }

    //--------------------------------------------
    //
    // ICopyable<Raster> members
    //
    /// <summary>
    /// Copies all values from the current instance to an existing destination object.
    /// </summary>
    /// <param name="destination">The destination for the value copy.</param>
    public virtual void CopyValuesTo(Raster destination)
    {
      //Param check
      if (destination == null)
        throw new BaseArgumentNullException("destination");

      // Copying onto itself would clear the lists before reading them and lose all fields.
      if (destination == this)
        return;

      // Delegate the work to the destination object.
      destination.CopyValuesFrom(this);
    }

    /// <summary>
    /// Copies all values from an existing source object to the current instance.
    /// </summary>
    /// <param name="source">The source to copy the values from.</param>
    public virtual void CopyValuesFrom(Raster source)
    {
      //Param check
      if (source == null)
        throw new BaseArgumentNullException("source");

      if (source == this)
        return;

      // Do the work now.
      source.AssignValuesTo(this);
    }

    //--------------------------------------------
    //
    // ISerializable members
    //
    /// <summary>
    /// ISerializable.GetObjectData implementation.
    /// </summary>
    /// <param name="info">The SerializationInfo object that's going to be filled.</param>
    /// <param name="context">The StreamingContext object describing the serialization target.</param>
    [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter = true)]
    public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      info.AddValue("fieldsX", fieldsX);
      info.AddValue("fieldsY", fieldsY);
    }

    #endregion

    #region Methods Of Raster

		/// <summary>
		/// Returns a reference to a list of double values,
		/// representing the widths of the 'fields' (intervals)
		/// along the X-axis of the raster.
		/// </summary>
		/// <value>The list of double values representing the widths of the 'fields' (intervals)
		/// along the X-axis.</value>
		public BaseList <double> FieldsX
		{
			get {return fieldsX;}
		}

		/// <summary>
		/// Returns a reference to a list of double values,
		/// representing the heights of the 'fields' (intervals)
		/// along the Y-axis of the raster.
		/// </summary>
		/// <value>The list of double values representing the heights of the 'fields' (intervals)
		/// along the Y-axis.</value>
		public BaseList <double> FieldsY
		{
			get {return fieldsY;}
		}

		/// <summary>
		/// Returns the width of the raster element raster.
		/// </summary>
		public double Width
		{
			get 
			{
				double w = 0d;
				foreach (double v in fieldsX) w += v;
				return w;
			}
			// The new width is spread evenly, so any uneven field sizes are lost; for example 3
			// fields set to 1.2 become 0.4 each. With no fields the division gives infinity but
			// the loop writes nothing.
			set {
				// Check current width value.
				double w = Width;

				// If value is already set. return.
				if (Util.NearEqual(w, value))
					return;


				// If we have a zero or negative width---return.
				if (Util.NearZero(value) || value < 0)
					return;

				// Set each element width arithmetically.
				w = value / fieldsX.Count;
				for (int i = 0; i < fieldsX.Count; i++)
					fieldsX[i] = w;
			}
		}

		/// <summary>
		/// Returns the height of the raster element raster.
		/// </summary>
		public double Height
		{
			get 
			{
				double h = 0d;
				foreach (double v in fieldsY) h += v;
				return h;
			}
			// Same rule as Width: the height is split evenly over all fields, and a zero or
			// negative value leaves the raster unchanged.
			set {
				// Check current height value.
				double h = Height;

				// If value is already set. return.
				if (Util.NearEqual(h, value))
					return;

				// If we have a zero or negative height : return.
				if (Util.NearZero(value) || value < 0)
					return;

				// Set each element height arithmetically.
				h = value / fieldsY.Count;
				for (int i = 0; i < fieldsY.Count; i++)
					fieldsY[i] = h;
			}
		}


    /// <summary>
    /// Method to apply parameter to the raster.
    /// </summary>
    /// <param name="parameters">The parameters.</param>
    public void ApplyParameters(ParameterList parameters)
		{
			// Handled flags left over from an earlier run would otherwise stop parameters from
			// being applied.
			parameters.ResetHandledStates();

			foreach(Parameter parameter in parameters)
			{
				if (parameter is ParameterRaster)
					ApplyParameter(parameter);
			}

			// Iterate cross wise, as long as unhandled parameters still exist.
			int i = 0;
			// Applying one parameter can change fields another parameter depends on, so the passes
			// are repeated; the limit of one pass per parameter stops the loop when parameters
			// keep failing.
			int checkLimit	= parameters.Count;
			while (parameters.ContainsUnhandledRasterParameters() && i < checkLimit)
			{
				foreach(Parameter parameter in parameters)
				{
					// Only apply unhandled parameters.
					if (parameter.Handled == false && parameter is ParameterRaster)
						ApplyParameter(parameter);
				}
			
				i++;
			}

			// Show notification in case of any unhandled parameters.
			if (parameters.ContainsUnhandledRasterParameters())
			{
				// Leftover parameters are marked handled after the notice, so each one is reported
				// only once.
				foreach(Parameter parameter in parameters)
				{
					if (parameter.Handled == false && 
							parameter is ParameterRaster)
					{
						parent.AddError(string.Format(ResourceHelper.GetString("strUnhandledConstructionParamsFound"), 
																									parameter.Name)
																									);
						parameter.Handled = true;
					}
				}
			}
		}

		/// <summary>
		/// Converts a Raster node with specified indices to a 2D point.
		/// </summary>
		/// <param name="node">The raster node to be converted.</param>
		/// <returns>Returns a Vector2 representing the 2D point that corresponds to the given raster node.</returns>
		public Vector2 GetRasterPoint(RasterNode node)
		{
			if (node == null)
				throw new BaseArgumentNullException("node");

			return GetRasterPoint(node.NodeX, node.NodeY);
		}

		/// <summary>
		/// Converts a Raster node with specified indices to a 2D point.
		/// </summary>
		/// <param name="rasterNodeX">the raster node's x index.</param>
		/// <param name="rasterNodeY">the raster node's y index.</param>
		/// <returns>Returns a Vector2 representing the 2D point that corresponds to the given raster node.</returns>
		public Vector2 GetRasterPoint(int rasterNodeX, int rasterNodeY)
		{
			// Index equal to Count is allowed because it is the far edge node; for example 3
			// fields accept node indices 0 to 3.
			if (rasterNodeX < 0 || rasterNodeX > fieldsX.Count)
				throw new BaseArgumentOutOfRangeException("node", "Out of raster boundaries");

			if (rasterNodeY < 0 || rasterNodeY > fieldsY.Count)
				throw new BaseArgumentOutOfRangeException("node", "Out of raster boundaries");

			// Grab the x coordinate.
			double x = 0d;
			for (int i = 0; i < rasterNodeX; i++) x += fieldsX[i];

			// Grab the y coordinate.
			double y = 0d;
			for (int i = 0; i < rasterNodeY; i++) y += fieldsY[i];

			// Return the Vector2 now.
			return new Vector2(x,y);
		}


    /// <summary>
    /// Converts a Vector2 representing a 2D point to a Raster node.
    /// </summary>
    /// <param name="rasterPoint">A 2d point with its origin at the upper left corner of the Raster.</param>
    /// <returns>A RasterNode, or null if rasterpoint coords don't match any raster node.</returns>
    public RasterNode GetRasterNode(Vector2 rasterPoint)
		{
			// Param checks
			if (rasterPoint == null)
				throw new BaseArgumentNullException("rasterPoint");

			// Instantiate return value.
			int nodeX = -1;
			int nodeY = -1;



			// Check for x matches.
			if (Util.NearZero(rasterPoint.x))
				nodeX = 0;
			else
			{
				// A coordinate maps to a node only if it lands on a cumulative field boundary
				// within NearEqual tolerance; points inside a field give null.
				double xSum = 0;
				for(int i = 0; i < fieldsX.Count; i++)
				{
					xSum += fieldsX[i];

					if (Util.NearEqual(rasterPoint.x, xSum))
					{
						nodeX = i+1;
						break;
					}
				}

			}


			// Check for y matches.
			if (Util.NearZero(rasterPoint.y))
				nodeY = 0;
			else
			{
				double ySum = 0;
				for(int i = 0; i < fieldsY.Count; i++)
				{
					ySum += fieldsY[i];

					if (Util.NearEqual(rasterPoint.y, ySum))
					{
						nodeY = i+1;
						break;
					}
				}
			}


			// No point coordinates match a raster node.
			if (nodeX < 0 || nodeY < 0) return null;

			
			// Return the Raster node.
			return new RasterNode(this, nodeX, nodeY);
		}

		/// <summary>
		/// Reconstructs references to parent object.
		/// </summary>
		/// <param name="parentConstruction">The new reference to the parent construction.</param>
		public void ReconstructReferences(Construction parentConstruction)
		{
			parent = parentConstruction;
		}

		/// <summary>
		/// Target lists are cleared first, so the target ends with exactly the source fields, not
		/// appended to its own.
		/// </summary>
		private void AssignValuesTo(Raster target)
		{
			target.parent = parent;
			target.fieldsX.Clear();
			target.fieldsX.AddRange(fieldsX);
			target.fieldsY.Clear();
			target.fieldsY.AddRange(fieldsY);
		}

		/// <summary>
		/// Resizes the fields between Node0 and Node1 to meet the parameter length and takes the
		/// difference from the next field so the overall size stays the same.
		/// </summary>
		private void ApplyParameter(Parameter parameter)
		{
			// Only we accept Raster types here.
			if (!(parameter is ParameterRaster))
				return;


			// Select the fields-array we refer to.
			BaseList <double>  fields = parameter.IsHorizontal ? fieldsX : fieldsY;

			// The node indices of the current objectparameter.
			int x0 = parameter.IsHorizontal ? parameter.Node0.NodeX : parameter.Node0.NodeY;
			int x1 = parameter.IsHorizontal ? parameter.Node1.NodeX : parameter.Node1.NodeY;

			// The upper node index.
			int upper = parameter.IsHorizontal ? 
										fieldsX.Count : fieldsY.Count;




			// Check if we have a one node parameter.
			if (parameter.Node2 == null)
			{
				// Each node's point sums the field lengths before it, so this distance equals the
				// length of the fields between the two nodes.
				double curLength = GetRasterPoint(parameter.Node0).GetDistanceTo(GetRasterPoint(parameter.Node1));
				
				// If parameters match just finish.
				if (Util.NearEqual(curLength, parameter.Length))
				{
					parameter.Handled = true;
					return;
				}

				// Construction segment isn't long enough for any restrictions.
				if (x1 == 0 || x1 >= upper)
				{
					parent.AddError(ResourceHelper.GetString("strSegmentTooShort"));
					parameter.Handled = true;
					return;
				}

				// The difference in length.
				double diffLength = parameter.Length - curLength;

				// Start, length and the segment index of the width, to be adjusted.
				int start, length, x;
				// The field next to the span absorbs the change: when Node1 is the lower node it
				// is the field before Node1 (x1 - 1), otherwise the field starting at Node1.
				// Example: fields 1,1,1, nodes 0 to 1, length 1.5 gives 1.5,0.5,1.
				if (x1 < x0)
				{
					start	= x1;
					length	= x0 - x1;
					x		= x1 - 1;
				}
				else
				{
					start	= x0;
					length	= x1 - x0;
					x		= x1;
				}


				// This procedure is to adjust a segment upwards in length.
				// If suffcient space is availble, we adjust the segments.
				// Otherwise the parameter stays unhandled.
				if 
				(
						curLength + diffLength > length * MinFieldLength
					&&	fields[ x ] - diffLength > MinFieldLength
				)
				{
					// Size each segment.
					double fieldsXLength = parameter.Length / length;

					// Set the new field segments.
					for (int i=start; i < start + length; i++)
						fields[i] = fieldsXLength;

					// Fields across the span are first set to Length / count, then the neighbour
					// gives up the difference, keeping the total unchanged.
					fields[ x ] -= diffLength;

					// Set handled state to prevent further action.
					parameter.Handled = true;
				}
			}
			else
			{
				// The Y node indices of the current objectparameter.
				int y = parameter.IsHorizontal ?
					parameter.Node2.NodeX : parameter.Node2.NodeY;


				// Three-node parameter: Node0 sits between Node1 and Node2, and each side is set
				// to half of the parameter length.
				Vector2 p0 = GetRasterPoint(parameter.Node0);
				Vector2 p1 = GetRasterPoint(parameter.Node1);
				Vector2 p2 = GetRasterPoint(parameter.Node2);



				// If parameters match just finish.
				if (Util.NearEqual(p1.GetDistanceTo(p2), parameter.Length))
				{
					parameter.Handled = true;
					return;
				}

				// Construction segment isn't long enough for any restrictions.
				if (x1 == 0 || x1 >= upper || y == 0 || y >= upper)
				{
					parent.AddError(ResourceHelper.GetString("strSegmentTooShort"));
					parameter.Handled = true;
					return;
				}

				double curXLength = p0.GetDistanceTo(p1);
				double curYLength = p0.GetDistanceTo(p2);

				// The difference in length.
				double diffXLength = 0.5 * parameter.Length - p0.GetDistanceTo(p1);
				double diffYLength = 0.5 * parameter.Length - p0.GetDistanceTo(p2);




				int xStart  = x1;
				int xLength = x0 - x1;
				int xIndex = x1 - 1;

				int yStart  = x0;
				int yLength = y - x0;
				int yIndex = y;


				// The neighbour fields on both sides must stay above MinFieldLength, otherwise the
				// parameter stays unhandled for a later pass.
				if 
				(
						curXLength + diffXLength > xLength * MinFieldLength
					&&	fields[xIndex] - diffXLength > MinFieldLength
					&&	curYLength + diffYLength > yLength * MinFieldLength
					&&	fields[yIndex] - diffYLength > MinFieldLength
				)
				{
					// Size each segment.
					double fieldsXLength = 0.5 * parameter.Length / xLength;

					// Set the new field segments.
					for (int i			= xStart; 
									 i < xStart + xLength; 
									 i++)
					{
						fields[i] = fieldsXLength;
					}
					fields[xIndex] -= diffXLength;



					// Size each segment.
					fieldsXLength = 0.5 * parameter.Length / yLength;

					// Set the new field segments.
					for (int i			= yStart;
									 i < yStart + yLength; 
									 i++)
					{
						fields[i] = fieldsXLength;
					}
					fields[yIndex] -= diffYLength;

					// Set handled state to prevent further action.
					parameter.Handled = true;
				}
			}
		}

    #endregion
	}
}
