/*
 * Records text formatting changes, such as superscript and subscript, as index spans with a scale
 * factor, and keeps them in a serializable list. V2DTextModifier is the entry point: its
 * AddModification overloads check the index and scale, then append a V2DTextModification whose
 * start and end are both the given index. Both classes persist through ISerializable and write a
 * dataVersion value first. Each class also has a copy constructor, and V2DTextModification's Clone
 * uses it.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// Summary description for V2DTextModification.
	/// </summary>
	[Serializable()]
	public class V2DTextModification : ICloneable, ISerializable
	{
		/// <summary>
		/// Stored under the "dataVersion" key next to the other fields, so serialized data carries
		/// a format number.
		/// </summary>
		private	int						dataVersion = 0;

		/// <summary>
		/// The constructor keeps startIndex no greater than endIndex; equal values mark a single
		/// position, which is what AddModification creates.
		/// </summary>
		private	int						startIndex;
		private	int						endIndex;
		private V2DTextModificationType	modificationType;
		/// <summary>
		/// Size factor for the span; AddModification rejects values near zero and defaults to 0.7.
		/// </summary>
		private	double					scale;

		public V2DTextModification( int startIndex, int endIndex, V2DTextModificationType modificationType, double scale ) : base()
		{
			// Only a reversed span throws; start equal to end is accepted.
			if ( startIndex > endIndex ) {
				throw new BaseArgumentException( "Invalid negative start index.", "startIndex" );
			}
			this.startIndex = startIndex;
			this.endIndex = endIndex;
			this.modificationType = modificationType;
			this.scale = scale;
		}

		/// <summary>
		/// Used by Clone; copies dataVersion along with the span, type and scale.
		/// </summary>
		public V2DTextModification( V2DTextModification source ) : base()
		{
			dataVersion = source.dataVersion;
			startIndex = source.startIndex;
			endIndex = source.endIndex;
			modificationType = source.modificationType;
			scale = source.scale;
		}

		#region ICloneable Members

		/// <summary>
		/// Implements the ICloneable interface.
		/// </summary>
		/// <returns></returns>
		public virtual object Clone()
		{
			return new V2DTextModification( this );
		}

		#endregion

		#region ISerializable Members
		
		/// <summary>
		/// Constructor for deserialization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Streaming context</param>
		public V2DTextModification( SerializationInfo info, StreamingContext context ) : base()
		{		
			// Keys must match those written in GetObjectData, since GetValue throws for a missing
			// key.
			this.dataVersion = (int)info.GetValue( "dataVersion", typeof(System.Int32) );

			this.startIndex = (Int32)info.GetValue( "startIndex", typeof(System.Int32) );
			this.endIndex = (Int32)info.GetValue( "endIndex", typeof(System.Int32) );
			// The enum comes back as an Int32 and is cast to V2DTextModificationType.
			this.modificationType = (V2DTextModificationType)info.GetValue( "modificationType", typeof(System.Int32) );
			this.scale = (double)info.GetValue( "scale", typeof(Double) );
		}

		
		/// <summary>
		/// Implements the ISerializable interface.
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Streaming context</param>
		public virtual void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AddValue( "dataVersion", dataVersion );

			info.AddValue( "startIndex", startIndex );
			info.AddValue( "endIndex", endIndex );
			info.AddValue( "modificationType", modificationType );
			info.AddValue( "scale", scale );
		}
		
		#endregion

		public int StartIndex
		{
			get
			{
				return startIndex;
			}
		}

		public int EndIndex
		{
			get
			{
				return endIndex;
			}
		}

		public V2DTextModificationType	ModificationType
		{
			get
			{
				return modificationType;
			}
		}

		public double Scale
		{
			get
			{
				return scale;
			}
		}
	}


	/// <summary>
	/// Summary description for V2DTextModifier.
	/// </summary>
	[Serializable()]
	public class V2DTextModifier : ISerializable
	{
		private	int						dataVersion = 0;

		private	V2DTextModificationList	modifications;

		public V2DTextModifier() : base()
		{
			modifications = new V2DTextModificationList();
		}

		public V2DTextModifier( V2DTextModifier source ) : base()
		{
			dataVersion = source.dataVersion;
			// The source's list is not shared; the result of its Copy is stored instead.
			modifications = (V2DTextModificationList)source.modifications.Copy();
		}

		#region ISerializable Members

		/// <summary>
		/// Constructor for deserialization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Streaming context</param>
		public V2DTextModifier( SerializationInfo info, StreamingContext context ) : base()
		{		
			this.dataVersion = (int)info.GetValue( "dataVersion", typeof(System.Int32) );

			// The whole list is restored as one object under the "modifications" key.
			this.modifications = (V2DTextModificationList)info.GetValue( "modifications", typeof(V2DTextModificationList) );
		}
		#endregion

		#region ISerializable Members

		/// <summary>
		/// Implements the ISerializable interface.
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Streaming context</param>
		public virtual void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AddValue( "dataVersion", dataVersion );

			info.AddValue( "modifications", modifications );
		}
		
		#endregion

		/// <summary>
		/// Returns the live list, so callers read and change the modifier's own entries.
		/// </summary>
		public V2DTextModificationList Modifications
		{
			get
			{
				return modifications;
			}
		}

		public void AddModification( int index, V2DTextModificationType modificationType ) 
		{
			// ReScale with no explicit scale is ignored; only the three-argument overload adds
			// one.
			if ( modificationType == V2DTextModificationType.ReScale ) {
				return;
			}
			double	scale;
			// Every remaining type, Superscript and Subscript included, gets the default 0.7; e.g.
			// AddModification(3, Subscript) adds the span 3..3 with scale 0.7.
			switch ( modificationType ) {
			case V2DTextModificationType.Superscript:
			case V2DTextModificationType.Subscript:
			case V2DTextModificationType.ReScale:
			default:
				scale = .7;
				break;
			}
			AddModification( index, modificationType, scale );
		}

		public void AddModification( int index, V2DTextModificationType modificationType, double scale ) 
		{
			if ( index < 0 ) {
				throw new BaseArgumentOutOfRangeException( "index", "The index must be zero or greater." );
			}
			// NearZero rejects 0 and values close to it, so a modification cannot shrink text to
			// nothing.
			if ( Util.NearZero( scale ) ) {
				throw new BaseInvalidOperationException( "Scale of zero is invalid." );
			}
			V2DTextModification	mod;
			// Start and end are both index, so each call marks exactly one position; this method
			// never creates longer spans.
			mod = new V2DTextModification( index, index, modificationType, scale );
			modifications.Add( mod );
		}
	}
}
