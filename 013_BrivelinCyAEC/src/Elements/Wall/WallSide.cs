namespace Brivelin.CyAEC.Elements.Wall
{
	using System;
	using Vector2 = Brivelin.CyMath.Vector2;
	using Vector3 = Brivelin.CyMath.Vector3;
	using Brivelin.CyAEC.Collections;

	/// <summary>
	/// This class represents one wall face of a wall, marked by a constant direction. 
	/// <para/>
	/// The surface of a wall, marked by a constant orientation of the edges, is represented with the WallSide data type. 
	/// </summary>
	[Serializable]
	public class WallSide : ICloneable
	{
		#region ATTRIBUTES

		/// <summary>Wall that this side belongs to as parent.</summary>
        protected BaseWall owner;

		/// <summary>Location of WallSide, can be  Front Rear Left Right.</summary>
		protected WallFaceLocation location;

		/// <summary>Normalized direction of the side.</summary>
		protected Vector2 direction;

		/// <summary>Contains WallSegments for this side.</summary>
		protected WallSegmentList segments;

		#endregion ATTRIBUTES

		#region CONSTRUCTORS

		/// <summary>
		/// Default constructor.
		/// </summary>
		///<param name="wall">Wall that this side belongs to.</param>
		///<param name="p1">First line edge.</param>
		///<param name="p2">Second line edge.</param>
		///<param name="loc">Either of Front, Left, Right or Rear.</param>
		public WallSide(BaseWall wall, Vector2 p1, Vector2 p2, WallFaceLocation loc)
		{
			owner = wall;
			location = loc;
			// The direction is normalised from p1 to p2; equal points give an undefined direction.
			direction = p2.SubtractNormalized(p1);
			AddLine(p1, p2);
		}

		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="source">Original WallSide object.</param>
		public WallSide(WallSide source )
		{
			owner = source.owner;
			location = source.Location;
			// The direction vector is shared with the source, not copied.
			direction = source.Direction;
			
			segments = source.Segments.Copy();
			// The copied segments are moved to this side so that their owner lookups resolve
			// through the copy.
			foreach (WallSegment seg in segments)
			{
				seg.WallSide = this;
			}
		}
		#endregion CONSTRUCTORS

		#region METHODS

		/// <summary>
		/// Is at least on segment of the face an interior segment.
		/// </summary>
		/// <returns>
		///		True if no segments in this side are interior.
		/// </returns>
		public bool IsOutside()
		{
			foreach(WallSegment ws in segments)
			{
				if (ws.IsInside)
				{
					return false;
				}
			}
			return true;
		}

        /// <summary>
        /// Get the wall face plane normal.
        /// </summary>
        /// <returns>The wall face plane normal</returns>
        public Vector3 GetNormal()
        {
            // Panic check
            if (segments.Count == 0 || owner == null)
            {
                // Return
                return null;
            }

            Vector3 direction3D = new Vector3(direction);

            Vector3 p1 = new Vector3(segments[0].p1, 0);
            // The vertical edge at the first segment's start runs up to the wall height. Crossing
            // it with the side direction gives the horizontal face normal.
            Vector3 p2 = new Vector3(segments[0].p1, owner.Height);
            Vector3 vector2WallFace = p2 - p1;
            Vector3 face = direction3D.CrossProduct(vector2WallFace);
            face.Normalize();
            return face;
        }

        #endregion METHODS

        #region PROPERTIES
		/// <summary>Wall that this side belongs to as parent.</summary>
		public BaseWall Owner
		{
			get
			{
				return owner;
			}
			set
			{
				owner = value;
			}
		}

		/// <summary>Location of WallSide, can be  Front Rear Left Right.</summary>
		public WallFaceLocation Location
		{
			get
			{
				return location;
			}
		}

		/// <summary>Normalized direction of the side.</summary>
		public Vector2 Direction
		{
			get
			{
				return direction;
			}
		}

		/// <summary>Contains WallSegments for this side.</summary>
		public WallSegmentList Segments
		{
			get
			{
				return segments;
			}
		}
		#endregion PROPERTIES

		#region ICloneable Members

		public object Clone()
		{
			return new WallSide(this);
		}
		#endregion

		#region PRIVATE METHODS

		private void AddLine(Vector2 p1In, Vector2 p2In)
		{
            Vector2 p1 = new Vector2(p1In);
			Vector2 p2 = new Vector2(p2In);

			if (segments == null)
			{
				segments = new WallSegmentList();
			}
			
			segments.Clear();
			// The segment list is reset to one full-length segment, using the owner's lateral
			// material and the first paneling thickness; the owner must not be null.
			int result = segments.Add(new WallSegment(this, p1, p2, owner.LateralMatID, (double)owner.Props.PanelingThickness[0]));			
		}
		#endregion PRIVATE METHODS
	}
}
