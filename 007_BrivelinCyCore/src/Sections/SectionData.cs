/*
 * Groups one or more section boxes that together make up a section. It combines their geometry
 * into one overall cutting line, one list of clipping planes and one outline polygon. The boxes
 * are taken as joined end to end in list order, and the first box starts the chain.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Sections
{
	[Serializable]
	public class SectionData: ICloneable, ISerializable
	{
		public SectionData(SectionBox sectionBox)
		{
			if (sectionBox == null)
			{
				throw new BaseArgumentNullException("Section Box");
			}

			// A new SectionData always begins with exactly one box. Further boxes go through
			// SectionBoxes.
			int index = this.sectionBoxes.Add(sectionBox);
		}

		public SectionData(SectionData source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("sectionData");
			}

			sectionBoxes = source.sectionBoxes.Copy();
		}

		protected SectionData(SerializationInfo info, StreamingContext context)
		{
			sectionBoxes = (SectionBoxList) info.GetValue("sectionBoxes", typeof(SectionBoxList));
		}

		public SectionBoxList SectionBoxes
		{
			get
            {
				return sectionBoxes;
			}
		}

		/// <summary>
		/// Starts at the first box and adds every box's direction. Example: start (0,0,0) and
		/// directions (2,0,0) and (0,3,0) give an end of (2,3,0). Throws when there is no first
		/// box.
		/// </summary>
		public Line3 TotalSectionLine
		{
			get
			{
				if (sectionBoxes == null || this.sectionBoxes.Count < 1 || sectionBoxes[0] == null)
				{
					throw new BaseNullReferenceException("SectionLine");
				}

				Vector3 totalStart = sectionBoxes[0].LineStart;
				Vector3 totalEnd   = totalStart;

				foreach (SectionBox box in sectionBoxes)
				{
					totalEnd += box.LineDirection;
				}
				return new Line3(totalStart, totalEnd);
			}
		}

		/// <summary>
		/// Two passes. The first counts the planes, and the second fills an array of that size with
		/// clones, so callers cannot change any box's cached planes. Null entries stay null, and a
		/// total of zero gives null.
		/// </summary>
		public Plane[] GetClippingPlanes()
		{
			Plane[] clippingPlanes = null;
			int cnt = 0;

			foreach (SectionBox box in sectionBoxes)
			{
				clippingPlanes = box.GetClippingPlanes();
				if (clippingPlanes != null)
				{
					cnt += clippingPlanes.Length;
				}
			}

			if (cnt > 0)
			{
				clippingPlanes = new Plane[cnt];
				cnt = 0;

				foreach (SectionBox box in sectionBoxes)
				{
					Plane[] newPlanes = box.GetClippingPlanes();
					if (newPlanes != null)
					{
						foreach (Plane plane in newPlanes)
						{
							if (plane != null)
							{
								clippingPlanes[cnt] = (Plane) plane.Clone();
							}
							else
							{
								clippingPlanes[cnt] = null;
							}
							cnt++;
						}
					}
				}
			}
			else
			{
				clippingPlanes = null;
			}
			return clippingPlanes;
		}

		/// <summary>
		/// For each non-null box it adds the line start and end. It then closes the shape with the
		/// last end plus the last box's view direction, and the first start plus the first box's
		/// view direction. One box gives a four-point rectangle. With no boxes it returns null.
		/// </summary>
		public Poly3 GetSectionPoly()
		{
			Poly3 polygon = null;
			Vector3List vectorList = new Vector3List();

			foreach (SectionBox box in sectionBoxes)
			{
				if (box != null)
				{
					Vector3 startInner = new Vector3(box.LineStart);
					Vector3 startOuter = box.LineStart + box.LineDirection;
					vectorList.Add(startInner);
					int dummy = vectorList.Add(startOuter);
				}
			}

			if (vectorList.Count < 2)
			{
				return polygon;
			}

			Vector3 outerVectorEnd = vectorList[vectorList.Count - 1];

			if (outerVectorEnd != null)
			{
				SectionBox VectorVoX = sectionBoxes[sectionBoxes.Count - 1];
				if(VectorVoX != null)
				{
					Vector3 vectorEnd = outerVectorEnd + VectorVoX.ViewDirection;
					int dummy = vectorList.Add(vectorEnd);

					SectionBox outerVectorStart = sectionBoxes[0];
					if (outerVectorStart != null)
					{
						Vector3 vectorStart = outerVectorStart.LineStart + outerVectorStart.ViewDirection;
						int dummy2 = vectorList.Add(vectorStart);
					}
				}
			}
			// Only a list with at least four points becomes a closed polygon. Otherwise the result
			// is null.
			if (vectorList.Count >= 4)
			{
				polygon = new Poly3(vectorList, true);
			}
			return polygon;
		}

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("sectionBoxes", sectionBoxes);
		}

		#region ICloneable implementation
		public object Clone()
		{
			return new SectionData(this);
		}
		#endregion

		private SectionBoxList sectionBoxes    = new SectionBoxList();
	}
}
