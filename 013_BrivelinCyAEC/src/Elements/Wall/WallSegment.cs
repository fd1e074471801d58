namespace Brivelin.CyAEC.Elements.Wall
{
	using System;
	using Vector2 = Brivelin.CyMath.Vector2;
	using Brivelin.CyAEC.Model;
	using IAreaProvider = Brivelin.CyCore.Quantities.IAreaProvider;
	using AreaResult = Brivelin.CyCore.Quantities.AreaResult;
	using Brivelin.PrilaZo;
	using Brivelin.CyMath.Geo2D;

	/// <summary>
	/// This class represents a 2D segment of a 2D contour. 
	/// </summary>
	/// <remarks>
	/// It is implemented to describe a segment of the wall in the top view. 
	/// You often get a number of segments, when the wall is broken up by one or more openings.
	/// </remarks>
	[Serializable]
	public class WallSegment : Line2, IAreaProvider
	{
		#region ATTRIBUTES

		/// <summary> Wall Face that the segment belongs to as reference (Either, Left, Front, Right or Rear) </summary>
		protected WallSide wallSide;

		/// <summary> Next segment </summary>
		protected WallSegment next;

		/// <summary> Previous segment </summary>
		protected WallSegment previous;

		/// <summary> Marks whether the segment has been divided into two segments </summary>
		protected bool divided;

		/// <summary> Reference object of the segment</summary>
		protected AECModelNode reference;

		/// <summary> PolyList of lines of segment </summary>
		protected Brivelin.CyAEC.Collections.WallFacePolyList facePolys;

		/// <summary> Material Id of segment (Set at Storey Class) </summary>
		protected int matID;

		/// <summary> Thickness of segment's paneling </summary>
		protected double panelingThickness;

		#endregion ATTRIBUTES

		#region CONSTRUCTORS

		/// <summary>
		/// Constructor with defaul values.
		/// </summary>
		/// <param name="side">Reference for WallSide.</param>
		/// <param name="p1">First vertex of segment.</param>
		/// <param name="p2">Second Vertex of Segment.</param>
		public WallSegment(WallSide side, Vector2 p1, Vector2 p2) : base(p1.x, p1.y, p2.x, p2.y)
		{
			// A new segment links only to itself, forming a one-element ring until neighbours are
			// set.
			wallSide = side;
			next = this;
			previous = this;
			divided = false;
			reference = null;
			facePolys = new Brivelin.CyAEC.Collections.WallFacePolyList();
			// Needs the side and its owner to be set, otherwise this throws a
			// NullReferenceException.
			matID = wallSide.Owner.LateralMatID;
			// Default paneling thickness; the overloads with a thickness argument replace it
			// afterwards.
			panelingThickness = 0.01;
		}

		/// <summary>
		/// Constructor with defaul values for material id.
		/// </summary>
		/// <param name="side">WallSide reference for segment.</param>
		/// <param name="p1">First vertex of segment.</param>
		/// <param name="p2">Second Vertex of Segment.</param>
		/// <param name="matID">Material Id of segment.</param>
		public WallSegment(WallSide side, Vector2 p1, Vector2 p2, int matID) : this(side, p1, p2)
		{
			this.matID = matID;
		}

		/// <summary>
		/// Constructor with defaul values for material id and paneling thickness.
		/// </summary>
		/// <param name="side">WallSide reference for segment.</param>
		/// <param name="p1">First vertex of segment.</param>
		/// <param name="p2">Second Vertex of Segment.</param>		
		/// <param name="matID">Material Id of segment.</param>
		/// <param name="panelingThickness">Paneling thickness of segment.</param>
		public WallSegment(WallSide side, Vector2 p1, Vector2 p2, int matID, double panelingThickness) : this(side, p1, p2)
		{
			this.matID = matID;
			this.panelingThickness = panelingThickness;
		}

		/// <summary>
		/// Constructor with defaul values for reference object.
		/// </summary>
		/// <param name="side">WallSide reference for segment.</param>
		/// <param name="p1">First vertex of segment.</param>
		/// <param name="p2">Second Vertex of Segment.</param>		
		/// <param name="node">Reference object of segment.</param>
		public WallSegment(WallSide side, Vector2 p1, Vector2 p2, AECModelNode node) : this(side, p1, p2)
		{
			reference = node;
		}

		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="source">Original WallSegment object. </param>
		public WallSegment(WallSegment source) 
		{
			if (source == null)
			{
				throw new BaseArgumentNullException( "source" , "WallSegment");
			}

			// The end points are cloned, but the side, the neighbours and the reference are shared
			// with the source.
			p1 = (Vector2) source.p1.Clone();
			p2 = (Vector2) source.p2.Clone();
			wallSide = source.WallSide;
			next = source.Next;
			previous = source.Previous;
			// Copies never start out divided, whatever the state of the source.
			divided = false;
			reference = source.Reference;
			facePolys = source.FacePolys.Copy();
			MatID = source.matID;
			panelingThickness = source.PanelingThickness;
		}
		#endregion CONSTRUCTORS


		/// <summary>
		/// Get material on the inside of the face.
		/// </summary>
		/// <returns>AECMaterial on the inside of the face.</returns>
		public Materials.AECMaterial GetInnerMat()
		{
            BaseWall wall = WallSide.Owner;

			// An index past the material list yields null instead of throwing; a negative index
			// still throws.
			if (matID >= wall.Props.Materials.Count)
			{
				return null;
			}
			
			return (Materials.AECMaterial) wall.Props.Materials[matID];
		}

		/// <summary>
		/// Set new material to inside of the face.
		/// </summary>
		/// <param name="newMat">New material for face.</param>
		public void SetInnerMat(Materials.AECMaterial newMat)
		{
			if (newMat == null)
			{
				throw new CyUtil.BaseArgumentNullException( "newMat" );
			}

			#region Step 1: See if name of old material is used elsewhere.
            BaseWall wall = WallSide.Owner;

			// 1.1. Find if segment is the side material or not.
			bool dupName = (matID == wall.LateralMatID);

			// 1.2. Check if there is any other material with same name
			// as old one.
			if (!dupName)
			{
				// Only interior segments on the same side count as sharing the material; exterior
				// ones and other sides are ignored.
				foreach (WallSegment seg in wallSide.Segments)
				{
					if (seg != this && seg.IsInside)
					{
						if (seg.MatID == this.matID)
						{
							dupName = true;
							break;
						}
					}
				}
			}

			#endregion Step 1: See if name of old material is used elsewhere.

			#region Step 2: Insert material
			// If the material is shared, the new one is appended and only this segment points to
			// it, so the other users keep the old material.
			if (dupName)
			{
				// Old Material's name used elsewhere.
				// Insert a new material for this side.
				Materials.AECMaterial material = new Brivelin.CyAEC.Materials.AECMaterial(newMat);
                // The visual material is given its own copy so that later edits do not change the
                // source material; it is loaded when none is present.
                material.CloneVisuMaterial();
                if (material.VisuMaterialIndex < 0)
                {
                    material.LoadVisuMaterial();
                }
				matID = wall.AddMaterial(material);
				return;
			}
			else
			{
				// Old Material's name is not used elsewhere.
				// Replace material at index with new one.
                Materials.AECMaterial material = new Brivelin.CyAEC.Materials.AECMaterial(newMat);
                material.CloneVisuMaterial();
                if (material.VisuMaterialIndex < 0)
                {
                    material.LoadVisuMaterial();
                }
			    // If the material is not shared, the entry is replaced at the same index, so the
			    // index stays valid for this segment.
			    wall.ReplaceMaterial(material, matID);
			}
			#endregion Step 2: Insert material
			return;
		}

		#region PROPERTIES

		/// <summary>
		/// Wall Face that the segment belongs to as reference (Either, Left, Front, Right or Rear)
		/// </summary>
		public WallSide WallSide
		{
			get
			{
				return wallSide;
			}
			set
			{
				wallSide = value;
			}
		}

		/// <summary>
		/// Next segment
		/// </summary>
		public WallSegment Next
		{
			get
			{
				return next;
			}
			set
			{
				next = value;
			}
		}

		/// <summary>
		/// Previous segment
		/// </summary>
		public WallSegment Previous
		{
			get
			{
				return previous;
			}
			set
			{
				previous = value;
			}
		}

		/// <summary>
		/// Marks whether the segment has been divided into two segments
		/// </summary>
		public bool Divided
		{
			get
			{
				return divided;
			}
			set
			{
				divided = value;
			}
		}

		/// <summary>
		/// Reference object of the segment
		/// </summary>
		public AECModelNode Reference
		{
			get
			{
				return reference;
			}
			set
			{
				reference = value;
			}
		}

		/// <summary>
		/// Returns whether segment is interior or not.
		/// </summary>
		public bool IsInside
		{
			get
			{
                // Dormer walls ignore rooms: only the left face counts as interior.
                if (wallSide.Owner.IsDormerWall)
				{
					return wallSide.Location == WallFaceLocation.Left;
				}
				else if (reference != null && reference is BRoom)
				{
					return true;
				}
				// Without a storey, a segment without a room reference is always exterior.
				if (wallSide.Owner.ParentStory != null)
				{
					// Probes a point 1 mm to the right of the midpoint; a room that contains it
					// lies on this face.
					Vector2 wallDir = p2.SubtractNormalized(p1).PerpendicularedRight();
					Vector2 midPoint = Vector2.MidPoint(p1, p2);
					midPoint = midPoint.AddedToPoint(0.001, wallDir);
					foreach (BRoom room in wallSide.Owner.ParentStory.Rooms)
					{
						if (room.Contour.IsPointInside(midPoint, true, true))
						{
							return true;
						}
					}
				}
				return false;
			}
		}

		/// <summary>
		/// PolyList of lines of segment
		/// </summary>
		public Brivelin.CyAEC.Collections.WallFacePolyList FacePolys
		{
			get
			{
				return facePolys;
			}
			set
			{
				facePolys = value;
			}
		}
		
		/// <summary>
		/// Material Id of segment (Set at Storey Class) 
		/// </summary>
		public int MatID
		{
			get
			{
				return matID;
			}
			set
			{
				matID = value;
			}
		}
		

		/// <summary>
		/// Thickness of segment's paneling
		/// </summary>
		public double PanelingThickness
		{
			get
			{
				return panelingThickness;
			}
			set
			{
				panelingThickness = value;
			}
		}
		#endregion PROPERTIES

		#region ICloneable Members

		public object Clone()
		{
			return new WallSegment(this);
		}

		#endregion

        #region IAreaProvider Members

        /// <summary>
        /// Get information about the area on the WallSegment
        /// options[0] = false, reverse = true
        /// options[1] = false, centerLine = true
        /// </summary>
        /// <param name="options"></param>
        /// <returns></returns>
        public double GetArea(params object[] options)
        {
            // Default - No reverse by default
            bool reverse = false;
            // Default - Not measure by centerline
            bool centerLine = false;
            // 2 Options
            if (options != null)
            {
                // The options are read only when exactly two are given. The centre-line option
                // applies only to interior segments and stays false for exterior ones.
                if (options.GetLength(0) == 2)
                {
                    reverse = (bool)options.GetValue(0);
                    if (IsInside)
                    {
                        centerLine = (bool)options.GetValue(1);
                    }
                }
            }
            
            BaseWall wall = this.wallSide.Owner;
            return wall.GetWallSegmentArea(this, reverse, centerLine);
        }

        public AreaResult GetAreaResult(params object[] options)
        {
            return null;
            
        }

        #endregion
    }
}
