using System;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Cyg = Brivelin.CyMath;

using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Summary description for ShapeArch.
	/// </summary>
	[Serializable()]
	public class ShapeArchHalf : ShapeArch
	{
		#region Construct and destruct

		/// <summary>
		/// Creates a new default shape arch left.
		/// </summary>
		public ShapeArchHalf()
		{
			/** Initialize member variables. **/
			this.mirrored = false;
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">
		/// The source object to make a deep copy from.
		/// </param>
		public ShapeArchHalf(ShapeArchHalf source) : base(source)
		{
			/** Copy member variables. **/
			this.mirrored = source.mirrored;
		}
		#endregion // Construct and destruct

		#region Serialization implementation
		
		/// <summary>
		/// Protected serialization constructor. It is used by the .NET
		/// framework when de-serializing an object.
		/// </summary>
		/// <param name="info">
		/// The serialization info.
		/// </param>
		/// <param name="context">
		/// The serialization context.
		/// </param>
		protected ShapeArchHalf(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			/** Deserialize member variables. **/
			this.mirrored = info.GetBoolean("Mirrored");
		}
		#endregion // Serialization implementation

		#region ICloneable, ICopyable implementation
		
		/// <summary>
		/// Creates a copy of the object. Used to provide a far copy. See the
		/// interface definition for more details.
		/// </summary>
		/// <returns>
		/// An object that is a copy of this object.
		/// </returns>
		public override object Clone()
		{
			return new ShapeArchHalf(this);
		}

		/// <summary>
		/// Copies the contained values of this class to the passed destination object. See
		/// the interface definition about how to implement it in derived classes.
		/// </summary>
		/// <param name="destination">
		/// The destination object that where the values should be copied to.
		/// </param>
		/// <exception cref="BaseArgumentNullException">
		/// Destination is NULL.
		/// </exception>
		public override void CopyValuesTo(Shape2 destination)
		{
			// The base copy is done before the type test, so a destination that is not a
			// ShapeArchHalf has already received the base values when the exception is thrown.
			base.CopyValuesTo(destination);
			if (object.ReferenceEquals(destination, this))
			{
				// self-assignment check
				return;
			}
			ShapeArchHalf dest = destination as ShapeArchHalf;
			if (!(destination is ShapeArchHalf))
			{
				throw new BaseArgumentException(Strings.ShapeNotOfType, Strings.ShapeNullDestination);
			}
			dest.mirrored = this.mirrored;
		}

		#endregion // ICloneble, ICopyable implementation

		#region ISerializable Members
		
		/// <summary>
		/// GetObjectData is called by the formatter when serializing an object.
		/// While serialization we tell the formatter the type and all values
		/// that are required for the desired object. The constructor handles
		/// the deserialization stuff. We are using the new assembly
		/// attributes that are recommended since Framework 1.1 and ignore the
		/// strongly typed name of this class's type.
		/// In the case of deserialization of an object with an older version of
		/// an assembly we may support this in the constructor in future versions
		/// by doing version checking. Since Framework 1.1 formatter do 
		/// automatically check the versions of an deserialized assembly.
		/// As we are inheriting from other serializable classes
		/// we must indicate to serialize our parent classes too.
		/// </summary>
		/// <param name="info">
		/// The serialization info.
		/// </param>
		/// <param name="context">
		/// The serialization context.
		/// </param>
		public override void GetObjectData(SerializationInfo info,
			StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("Mirrored", this.mirrored);
		}
		#endregion // ISerializable implementation

		#region Class properties

		/// <summary>
		/// Gets or sets whether the arch should be mirrored. If the arch is set
		/// to mirrored being true it will start arching from the right hand
		/// site and in the left hand site the arch extend will be the distance.
		/// </summary>
		public bool Mirrored
		{
			get
			{
				return this.mirrored;
			}
			set
			{
				this.mirrored = value;
			}
		}

		#endregion // Class properties

		#region Calculations

		/// <summary>
		/// Calculates the arch for left and right arguments.
		/// </summary>
		/// <remarks>
		/// <para>
		/// This function uses the Mirrored property so it can be used
		/// to calculate a left or right arch.
		/// </para>
		/// <para>
		/// The arch will be closed at both, the leftBottom and the rightTop.
		/// If the polygon should be closed then TrueFaceData() must be called
		/// with the close parameter set to true.
		/// </para>
		/// </remarks>
		public override void Compute(Vector2 leftBottom, Vector2 rightTop)
		{
			/** Calculate distant arch left coordinates and store them. **/
			double x1 = rightTop.x - leftBottom.x;
			// In the normal case, the whole width x1 becomes distanceRight; when mirrored it
			// becomes distanceLeft. For example, with leftBottom.x = 2 and rightTop.x = 10, one
			// side gets 8 and the other 0.
			if (this.mirrored)
			{
				this.distanceLeft = x1;
				this.distanceRight = 0;
			}
			else
			{
				this.distanceLeft = 0;
				this.distanceRight = x1;
			}

			/** Due to the fact that the above seems to be complicated to
			 *  understand, we do a normal compute now, that uses the values
			 *  of left and right as calculated above.
			 */
			base.Compute(leftBottom, rightTop);
		}
		#endregion // Calculations

		#region Member data
		
		/// <summary>
		/// Denotes whether the arch is at the left or right hand site of the given bar.
		/// </summary>
		protected bool mirrored;
		#endregion // Member data

		#region Internal definitions

		/// <summary>
		/// The default number of pourule segmentes used to tessellate the arch.
		/// </summary>
		private const int NumberOfSegments = 64;
		
		/// <summary>
		/// Returns the default number of discretization segments.
		/// </summary>
		/// <returns>
		/// The default number of pourule segments that use for tessellation.
		/// </returns>
		protected override int GetNumberOfSegments()
		{
			// A half arch uses 64 segments, twice the 32 that Circle2 and Ellipse2 use by default.
			return NumberOfSegments;
		}
		#endregion // Internal definitions
	}
}
