/*
 * Holds the four faces of a wall in fixed slots and rebuilds them from the wall's top view
 * outline. Update walks the four outline points in order, making Right 0 to 1, Rear 1 to 2, Left 2
 * to 3 and Front 3 to 0. Both indexers read the same slots, the typed one by casting the side type
 * to an int. Owner and IsEmpty look only at slot 0.
 */
namespace Brivelin.CyAEC.Elements.Wall
{
	using ICloneable = System.ICloneable;

	public class WallSideArray : ICloneable
	{
		private WallSide[] fArray = new WallSide[4];

		#region CONSTRUCTORS
		public WallSideArray()
		{
		}

		/// <summary>
		/// Each side is copied through WallSide's copy constructor, which reads from its source, so
		/// every slot of the source must be filled, as it is after Update.
		/// </summary>
		public WallSideArray(WallSideArray source)
		{
			for (int i = 0; i < fArray.Length; i++)
			{
				fArray[i] = new WallSide(source[i]);
			}
		}
		#endregion CONSTRUCTORS

		#region PROPERTIES
		public BaseWall Owner
		{
			get
			{
				if (fArray.Length == 0)
				{
					return null;
				}
				if (fArray[0] != null)
				{
					return fArray[0].Owner;
				}
				return null;
			}
			set
			{
				// Sets the owner on all four sides, so every slot must already hold a side.
				for(int i = 0; i < fArray.Length; i++)
				{
					this[i].Owner = value;
				}
			}
		}
		public bool IsEmpty
		{
			get
			{
				if (fArray.Length == 0)
				{
					return true;
				}
				return (fArray[0] == null);
			}
		}
		#endregion PROPERTIES

		#region METHODS
		public object Clone()
		{
			return new WallSideArray(this);
		}
		public void Update(BaseWall wall)
		{
			fArray[0] = new WallSide(wall, wall.TopViewEdges.Points[0], wall.TopViewEdges.Points[1], WallFaceLocation.Right);
			fArray[1] = new WallSide(wall, wall.TopViewEdges.Points[1], wall.TopViewEdges.Points[2], WallFaceLocation.Rear);
			fArray[2] = new WallSide(wall, wall.TopViewEdges.Points[2], wall.TopViewEdges.Points[3], WallFaceLocation.Left);
			fArray[3] = new WallSide(wall, wall.TopViewEdges.Points[3], wall.TopViewEdges.Points[0], WallFaceLocation.Front);
		}
		#endregion METHODS

		#region INDEXERS
		public virtual WallSide this[int index]
		{
			get
			{
				return fArray[index];
			}
		}

		public virtual WallSide this[WallSideType type]
		{
			get
			{
				return this[(int)type];
			}
		}
		#endregion INDEXERS
	}
}
