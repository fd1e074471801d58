using System;
using System.Collections;

using Brivelin.PrilaZo;


namespace Brivelin.CyMath
{
	/// <summary>
	/// Encapsulates a 3D vertex or control point. Coordinates are: position (x,y,z); texture 
	/// coordinate (u,v); and normal (nx,ny,nz). Also includes a tag for arbitrary user data.
	/// </summary>
	[Serializable]
	public class Vertex3 : System.ICloneable, System.IComparable, System.Collections.IComparer
	{
		// Vertex data
		private object tag;
		/// <summary>
		/// The vectors are created once and owned by this vertex. The property setters copy values
		/// into them rather than replacing them, so references returned by the getters stay linked
		/// to this vertex.
		/// </summary>
		private Vector3 position = new Vector3();
		private Vector2 texcoord = new Vector2(); 
		private Vector3 normal = new Vector3();

		/// <summary>
		/// Default constructor that sets all coordinates to zero.
		/// </summary>
		public Vertex3()
		{
		}

		/// <summary>
		/// Constructor with explicitly specified coordinates.
		/// </summary>
		public Vertex3(double x, double y, double z, double u, double v, double nx, double ny, double nz)
		{
			position.x = x;
			position.y = y;
			position.z = z;
			texcoord.x = u;
			texcoord.y = v;
			normal.x = nx;
			normal.y = ny;
			normal.z = nz;
			tag = null;
		}

		/// <summary>
		/// Constructor with explicitly specified vertex data and a tag 
		/// for arbitrary user data, such as an index.
		/// </summary>
		public Vertex3(double x, double y, double z, double u, double v, double nx, double ny, double nz, object tag) :
			this(x, y, z, u, v, nx, ny, nz)
		{
			this.tag = tag;
		}

		/// <summary>
		/// Constructor based on a source Vertex3 for copying the data from.
		/// </summary>
		public Vertex3(Vertex3 vSrc)
		{
			if (vSrc == null)
				throw new BaseArgumentNullException(ErrorMsg.vertexNull, Cue.CyMath_Vertex3ClassNameAttribute);

			// Copies field by field so the new vertex does not share vector objects with the
			// source. The tag reference itself is shared, not duplicated.
			position.x = vSrc.position.x;
			position.y = vSrc.position.y;
			position.z = vSrc.position.z;
			texcoord.x = vSrc.texcoord.x;
			texcoord.y = vSrc.texcoord.y;
			normal.x = vSrc.normal.x;
			normal.y = vSrc.normal.y;
			normal.z = vSrc.normal.z;
			tag = vSrc.tag;
		}
	

		/// <summary>
		/// Performs a deep copy, returning another Vertex3 object with copied but independent data.
		/// </summary>
		public virtual object Clone()
		{
			// The data is independent of this vertex, but the tag still refers to the same object.
			return new Vertex3(this);
		}

		/// <summary>
		/// Using CompareTo with Vertex3 objects is typically used to locate duplicate vertices 
		/// in a collection by doing: [sort the collection;] vCurrent.CompareTo(vNext) == 0.
		/// </summary>
		/// <param name="obj">The object to compare to this one.</param>
		/// <returns>0 if the distance between this object and obj is 0, 1 if this object is 
		/// to the "right", and -1 if this object is to the "left".</returns>
		public int CompareTo(object obj)
		{
			if (obj is Vertex3)
			{
				Vertex3 v = (Vertex3)obj;
						
				// Ordering is lexicographic: position decides first, then texture coordinate, then
				// normal, so sorting groups vertices by position and duplicates end up adjacent.
				int  r = this.position.CompareTo(v.position);
				if (r != 0)
					return r;
				r = texcoord.CompareTo(v.texcoord);
				if (r != 0)
					return r;
				return this.normal.CompareTo(v.normal);
			}
			else
				throw new BaseArgumentException(ErrorMsg.objectNotVertex3);
		}

		public int Compare(object a, object b)
		{
			if (!(a is Vertex3))
				throw new BaseArgumentException(ErrorMsg.objectNotVertex3);

			// Only the first argument is type-checked here; a non-Vertex3 second argument makes
			// CompareTo throw instead of returning an order.
			return ((Vertex3)a).CompareTo(b);
		}

		/// <summary>
		/// Determines whether a Vertex3 is near equal another using a tolerance of .00001.
		/// </summary>
		public static bool NearEqual(Vertex3 vl, Vertex3 vr)
		{
			// All three parts must lie within 1e-05; because && short-circuits, a position
			// mismatch skips the normal and texcoord checks.
			return vl.position.NearEqual(vr.position, 1e-05) 
				&& vl.normal.NearEqual(vr.normal, 1e-05) 
				&& vl.texcoord.NearEqual(vr.texcoord, 1e-05);
		}

		/// <summary>
		/// Determines whether a Vertex3 is near equal another using a specified tolerance.
		/// </summary>
		public static bool NearEqual(Vertex3 vl, Vertex3 vr, double tolerance)
		{
			return vl.position.NearEqual(vr.position, tolerance) 
				&& vl.normal.NearEqual(vr.normal, tolerance) 
				&& vl.texcoord.NearEqual(vr.texcoord, tolerance);
		}

		/// <summary>
		/// Determines whether 3 points lie on a common line (have the same slope), 
		/// thus are not suitable for defining a plane.
		/// </summary>
		public static bool Collinear(Vertex3 p1, Vertex3 p2, Vertex3 p3)
		{
			// The cross product of the two edge vectors is zero exactly when the three points are
			// on one line, and this also holds when any two of the points coincide.
			Vector3 v = Vector3.CrossProduct(p2.position - p1.position, p3.position - p1.position);
			// The squared length is tested so no square root is needed; for edges (1,0,0) and
			// (2,0,0) the cross product is (0,0,0), which gives 0 and so true.
			return Util.NearEqual(v.x*v.x + v.y*v.y + v.z*v.z, 0.0d);
		}

		/// <summary>
		/// Checks for value equality with another Vertex3 by using CompareTo.
		/// </summary>
		public override bool Equals(object obj)
		{
			// Equality delegates to CompareTo, so it is exact on all eight coordinates and ignores
			// the tag; two vertices with different tags but equal data compare equal.
			if (obj is Vertex3)
				return ((Vertex3)obj).CompareTo(this) == 0;

			return false;
		}

		/// <summary>
		/// Provides a hash code to be used by collections. 
		/// It combines the hash codes from position, texture coordinates, and normal.
		/// </summary>
		public override int GetHashCode()
		{
			// The hash also leaves out the tag, matching Equals. XOR is symmetric, so swapping
			// equal parts between position and normal gives the same hash; that only causes
			// collisions, never wrong equality.
			return (position.GetHashCode() ^ texcoord.GetHashCode() ^ normal.GetHashCode());
		}

		/// <summary>
		/// Provides a simple string representation of the vertex.
		/// </summary>
		public override string ToString()
		{
			return string.Format("[({0}, {1}, {2}), ({3}, {4}), ({5}, {6}, {7})]", position.x, position.y, position.z,
				texcoord.x, texcoord.y, normal.x, normal.y, normal.z);
		}

		/// <summary>
		/// Determines equality based on the vertex object's CompareTo() method.
		/// </summary>
		public static bool operator ==(Vertex3 vl, Vertex3 vr)
		{
			// Catches both-null and same-instance; the casts to object below avoid calling this
			// operator again.
			if (ReferenceEquals(vl, vr))
				return true;
			
			// If one is null, but not both, then return false.
			if ((object)vl == null || (object)vr == null)
				return false;

			return vl.Equals(vr);
		}

		/// <summary>
		/// Determines not equal based on the vertex object's CompareTo() method.
		/// </summary>
		public static bool operator !=(Vertex3 vl, Vertex3 vr)
		{
			return !(vl == vr);
		}

		/// <summary>
		/// Determines greater than based on the vertex object's CompareTo() method.
		/// </summary>
		public static bool operator >(Vertex3 vl, Vertex3 vr)
		{
			// The relational operators throw on a null left operand, and CompareTo throws on a
			// null right operand because null is not a Vertex3.
			return (vl.CompareTo(vr) > 0) ? true : false;
		}

		/// <summary>
		/// Determines less than based on the vertex object's CompareTo() method.
		/// </summary>
		public static bool operator <(Vertex3 vl, Vertex3 vr)
		{
			return (vl.CompareTo(vr) < 0) ? true : false;
		}

		/// <summary>
		/// Determines greater than or equal to based on the vertex object's CompareTo() method.
		/// </summary>
		public static bool operator >=(Vertex3 vl, Vertex3 vr)
		{
			return (vl.CompareTo(vr) >= 0) ? true : false;
		}

		/// <summary>
		/// Determines less than or equal to based on the vertex object's CompareTo() method.
		/// </summary>
		public static bool operator <=(Vertex3 vl, Vertex3 vr)
		{
			return (vl.CompareTo(vr) <= 0) ? true : false;
		}

		/// <summary>
		/// Indexer into the Vertex3 coordinates.
		/// 0..7 : pos(x,y,z), uv(x,y), normal(x,y,z).
		/// </summary>
		public double this[int index]
		{
			get
			{
				// Index order matches the constructor's parameter order, so this[i] reads the i-th
				// constructor argument.
				switch (index)
				{
					case 0:
						return position.x;
					case 1:
						return position.y;
					case 2:
						return position.z;
					case 3:
						return texcoord.x;
					case 4:
						return texcoord.y;
					case 5:
						return normal.x;
					case 6:
						return normal.y;
					case 7:
						return normal.z;
					default:
						throw new BaseArgumentOutOfRangeException(
							ErrorMsg.indexParameter, index, Cue.CyMath_Vertex3IndexerAttribute);
				}
			}
			set
			{
				switch (index)
				{
					case 0:
						position.x = value;
						break;
					case 1:
						position.y = value;
						break;
					case 2:
						position.z = value;
						break;
					case 3:
						texcoord.x = value;
						break;
					case 4:
						texcoord.y = value;
						break;
					case 5:
						normal.x = value;
						break;
					case 6:
						normal.y = value;
						break;
					case 7:
						normal.z = value;
						break;
					default:
						throw new BaseArgumentOutOfRangeException(
							ErrorMsg.indexParameter, index, Cue.CyMath_Vertex3IndexerAttribute);
				}
			}
		}

		/// <summary>
		/// Copies the data in this Vertex3 object into a destination.
		/// </summary>
		public void CopyValuesTo(Vertex3 destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException(ErrorMsg.destinationParameter);

			// Handle cases where the destination already equals this vertex object.
			if (destination == this)
				return;

			position.CopyValuesTo(destination.position);
			texcoord.CopyValuesTo(destination.texcoord);
			normal.CopyValuesTo(destination.normal);		
		}


		/// <summary>
		/// Copies the values in a source Vertex3 object into this object.
		/// </summary>
		public void CopyValuesFrom(Vertex3 source)
		{
			if (source == null)
				throw new BaseArgumentNullException(ErrorMsg.sourceParameter);

			// Reuses CopyValuesTo so the two directions stay consistent, including leaving the tag
			// unchanged.
			source.CopyValuesTo(this);
		}


		/// <summary>
		/// Sets the values of this object to specified values.
		/// Doesn't affect the tag.
		/// </summary>
		public void SetValues(double x, double y, double z, double u, double v, double nx, double ny, double nz)
		{
			position.x = x;
			position.y = y;
			position.z = z;
			texcoord.x = u;
			texcoord.y = v;
			normal.x = nx;
			normal.y = ny;
			normal.z = nz;
		}

		/// <summary>
		/// Tag for user data. It can be used to store an index, count, an address, or for anything that you desire.
		/// </summary>
		public object Tag
		{
			get
			{
				return tag;
			}
			set
			{
				tag = value;
			}
		}

		/// <summary>
		/// Gets/Sets x, y, z coordinate of the vertex.
		/// </summary>
		public Vector3 Position
		{
			get
			{
				// Returns the internal vector, so changing it through this reference changes the
				// vertex.
				return position;
			}
			set
			{
				position.CopyValuesFrom(value);
			}
		}

		/// <summary>
		/// Gets/Sets texture coordinate (u,v).
		/// </summary>
		public Vector2 TextureCoordinate
		{
			get
			{
				return texcoord;
			}
			set
			{
				texcoord.CopyValuesFrom(value);
			}
		}

		/// <summary>
		/// Gets/Sets normal (nx,ny,nz).
		/// </summary>
		public Vector3 Normal
		{
			get
			{
				return normal;
			}
			set
			{
				normal.CopyValuesFrom(value);
			}
		}
	}
}
