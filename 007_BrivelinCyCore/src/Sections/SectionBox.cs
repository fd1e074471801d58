/*
 * Holds one straight part of a section: a start point, a line direction and a view direction, plus
 * flags for depth and lateral limits and optional lower and upper levels. From these it builds the
 * planes that cut the model to the section box. The planes are cached, and they are rebuilt only
 * when the cache is empty. That happens in the main constructor and also on the first call after
 * deserialization, since the planes are not stored in the stream.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Sections
{
	[Serializable]
	public class SectionBox : ICloneable, ISerializable
	{
		/// <summary>
		/// Both limit flags default to true, so a box built here always gets four clipping planes:
		/// front, back and both sides.
		/// </summary>
		public SectionBox(Vector3 lineStart, Vector3 lineDirection,
		                  Vector3 viewDirection)
		{
			if (lineStart == null)
			{
				throw new BaseArgumentNullException("Line start cannot be null");
			}
			if (lineDirection == null)
			{
				throw new BaseArgumentNullException("Line start cannot be null");
			}
			if (viewDirection == null)
			{
				throw new BaseArgumentNullException("Line start cannot be null");
			}

			this.lineStart     = lineStart;
			this.lineDirection = lineDirection;
			this.viewDirection = viewDirection;
			CalculateClippingPlanes();
		}

		/// <summary>
		/// Copies the flags and levels and makes new Vector3 objects for the points. Cached planes
		/// are cloned one by one. A source without a cache leaves the copy to build its planes on
		/// demand.
		/// </summary>
		public SectionBox(SectionBox source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			lineStart     = new Vector3(source.lineStart);
			lineDirection = new Vector3(source.lineDirection);
			viewDirection = new Vector3(source.viewDirection);
			this.lateralLimited = source.lateralLimited;
			this.limitedDepth = source.limitedDepth;
			this.hasLowerLevel = source.hasLowerLevel;
			this.lowerLevel = source.lowerLevel;
			this.hasUpperLevel = source.hasUpperLevel;
			this.upperLevel = source.upperLevel;

			if (source.clippingPlanes != null)
			{
				clippingPlanes = new Plane[source.clippingPlanes.Length];

				int index = 0;
				foreach (Plane plane in source.clippingPlanes)
				{
					clippingPlanes[index] = (Plane) plane.Clone();
					index++;
				}
			}
		}

		/// <summary>
		/// Clipping planes are not read here. GetClippingPlanes builds them on first use.
		/// </summary>
		protected SectionBox(SerializationInfo info, StreamingContext context)
		{
			this.lineStart          =  (Vector3) info.GetValue("lineStart",
			                                                   typeof(Vector3));
			this.lineDirection      =  (Vector3) info.GetValue("lineDirection",
			                                                   typeof(Vector3));
			this.viewDirection      =  (Vector3) info.GetValue("viewDirection",
			                                                   typeof(Vector3));

			this.lateralLimited     =  (bool) info.GetValue("lateralLimited",
			                                                typeof(bool));
			this.limitedDepth       =  (bool) info.GetValue("limitedDepth",
			                                                typeof(bool));
			this.hasLowerLevel      =  (bool) info.GetValue("hasLowerLevel",
			                                                typeof(bool));
			this.lowerLevel         =  (double) info.GetValue("lowerLevel",
			                                                  typeof(double));
			this.hasUpperLevel      =  (bool) info.GetValue("hasUpperLevel",
			                                                typeof(bool));
			this.upperLevel         =  (double) info.GetValue("upperLevel",
			                                                  typeof(double));
		}

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("lineStart",     lineStart);
			info.AddValue("lineDirection", lineDirection);
			info.AddValue("viewDirection", viewDirection);

			info.AddValue("lateralLimited", lateralLimited);
			info.AddValue("limitedDepth",   limitedDepth);
			info.AddValue("hasLowerLevel",  hasLowerLevel);
			info.AddValue("lowerLevel",     lowerLevel);
			info.AddValue("hasUpperLevel",  hasUpperLevel);
			info.AddValue("upperLevel",     upperLevel);
		}

		/// <summary>
		/// The front plane lies at lineStart with its normal against the view direction. The depth
		/// plane lies at lineStart + viewDirection with the normal along it. The two lateral planes
		/// sit at both ends of the line with opposite normals along the line direction. Each pair
		/// bounds a slab facing outward.
		/// </summary>
		private void CalculateClippingPlanes()
		{
			int numberOfPlanes = 1;
			if (limitedDepth) numberOfPlanes++;
			if (lateralLimited) numberOfPlanes+=2;

			clippingPlanes = new Plane[numberOfPlanes];

			Vector3 point  = new Vector3(lineStart);
			Vector3 normal = viewDirection.Normalized();
			normal.x       = normal.x * -1;
			normal.y       = normal.y * -1;
			normal.z       = normal.z * -1;
			Plane plane    = new Plane(normal, point);
			clippingPlanes[0] = plane;

			if (limitedDepth)
			{
				point   = new Vector3(lineStart + viewDirection);
				normal  = viewDirection.Normalized();
				plane   = new Plane(normal, point);
				clippingPlanes[1] = plane;
			}

			if (lateralLimited)
			{
				point   = new Vector3(lineStart);
				normal  = lineDirection.Normalized();
				normal.x = normal.x * -1;
				normal.y = normal.y * -1;
				normal.z = normal.z * -1;
				plane   = new Plane(normal, point);
				clippingPlanes[2] = plane;

				point   = new Vector3(lineStart + lineDirection);
				normal  = lineDirection.Normalized();
				plane   = new Plane(normal, point);
				clippingPlanes[3] = plane;
			}
		}

		/// <summary>
		/// Returns the cached array itself, not a copy, so a caller that changes it changes this
		/// box's planes.
		/// </summary>
		public Plane[] GetClippingPlanes()
		{
			if (clippingPlanes == null)
				CalculateClippingPlanes();

			return clippingPlanes;
		}

		public Vector3 LineStart
		{
			get { return lineStart; }
		}

		public Vector3 LineDirection
		{
			get { return lineDirection; }
		}

		public Vector3 ViewDirection
		{
			get { return viewDirection; }
		}

		public bool IsLateralLimited
		{
			get { return lateralLimited; }
		}

		public bool HasLimitedDepth
		{
			get { return limitedDepth; }
		}

		public bool HasLowerLevel
		{
			get { return hasLowerLevel; }
		}

		public double LowerLevel
		{
			get { return lowerLevel; }
		}

		public bool HasUpperLevel
		{
			get { return hasUpperLevel; }
		}

		public double UpperLevel
		{
			get { return upperLevel; }
		}

		#region ICloneable implementation
		public object Clone()
		{
			return new SectionBox(this);
		}
		#endregion

		private Vector3  lineStart;
		private Vector3  lineDirection;
		private Vector3  viewDirection;
		private bool     lateralLimited = true;
		private bool     limitedDepth   = true;
		private bool     hasLowerLevel;
		private double   lowerLevel;
		private bool     hasUpperLevel;
		private double   upperLevel;
		private Plane[]  clippingPlanes;
	}
}
