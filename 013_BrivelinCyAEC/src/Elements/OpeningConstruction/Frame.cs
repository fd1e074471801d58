/*
 * A frame of an opening construction that adds a name to its base data and reshapes its polygon
 * contour from frame parameters. The copy constructor, CopyValuesFrom and serialization each carry
 * the name along with the base state. ApplyParameters snapshots the contour and moves at most one
 * contour point per frame parameter. It then reports any parameters left unhandled and restores
 * the snapshot if the contour or its inner contour turns out unusable.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	[Serializable]
	public class Frame : FrameBase, ICopyable<Frame>
	{

		private string	name;



		public Frame(Construction parentConstruction, Profile defaultProfile)
			: base(parentConstruction, defaultProfile)
		{
			name = "";
			shape = new ShapePoly();
		}

		public Frame(Frame source) : base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			name = source.name;
		}

		protected Frame(SerializationInfo info, StreamingContext context) :
			base(info, context)
		{
			name = info.GetString("name");
		}

		public override object Clone()
		{
			return new Frame(this);
		}

		public void CopyValuesTo(Frame destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			if (destination == this) return;

			destination.CopyValuesFrom(this);
		}

		public void CopyValuesFrom(Frame source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			if (source == this) return;

			base.CopyValuesFrom(source);

			name = source.name;
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("name", name);
		}



		public string Name
		{
			get { return name; }
			set { name = value; }
		}







		public void ApplyParameters(ParameterList parameters)
		{
			// The clone is taken before any change so that every failure path below can put the
			// contour back as it was.
			Poly2	savedFramePoly = (Poly2)shape.Contour.Clone();

			foreach (Parameter param in parameters)
			{
				if (param is ParameterFrame)
					ApplyFrameParameter(param);
			}

			// Frame parameters that ApplyFrameParameter did not mark handled, for example when no
			// other contour point lay on their line, are each reported and then marked handled so
			// they are not reported again.
			if (parameters.ContainsUnhandledFrameParameters())
			{
				foreach (Parameter param in parameters)
				{
					if (!param.Handled && param is ParameterFrame)
					{
						parent.AddError(string.Format(ResourceHelper.GetString("CID_PTA8024_ErrorFrameParameter"), param.Name));
						param.Handled = true;
					}
				}
			}

			if (!shape.Contour.IsValid)
			{
				parent.AddError(ResourceHelper.GetString("CID_PTA8024_ErrorFrame"));
				shape.Contour.CopyValuesFrom(savedFramePoly);
				return;
			}

			try
			{
				Poly2	innerPoly = CreateInnerContour();
				// An inner contour that is null, invalid, or nearly equal to the outer contour is
				// treated as a failure, as is any exception while building it.
				if (innerPoly == null || !innerPoly.IsValid || innerPoly.NearEqual(shape.Contour))
				{
					parent.AddError(ResourceHelper.GetString("CID_PTA8024_ErrorFrame"));
					shape.Contour.CopyValuesFrom(savedFramePoly);
				}
			}
			catch (Exception e)
			{
				Logging.Log(this, "Exception in ApplyParameters.", e, LoggingType.Warning);
				parent.AddError(ResourceHelper.GetString("CID_PTA8024_ErrorFrame"));
				shape.Contour.CopyValuesFrom(savedFramePoly);
			}

		}

		private void ApplyFrameParameter(Parameter param)
		{
			ParameterFrame	paramFrame = param as ParameterFrame;
			if (paramFrame == null)
				return;

			// paramPoint is the raster position of the parameter's first node; paramEndPoint
			// offsets it by FramePos and serves only to choose among several candidate points.
			Vector2			paramPoint = parent.Raster.GetRasterPoint(param.Node0);
			Vector2			paramEndPoint = paramPoint + paramFrame.FramePos;

			// find best point to adjust
			Vector2List	pointsOnLine = new Vector2List();
			// Candidates are contour points on the same horizontal line (equal y) or vertical line
			// (equal x) as paramPoint, excluding a point at paramPoint itself.
			foreach (Vector2 checkPoint in shape.Contour.Points)
			{
				if (paramFrame.IsHorizontal)
				{
					if (Brivelin.CyMath.Util.NearEqual(paramPoint.y, checkPoint.y))
						if (!checkPoint.NearEqual(paramPoint))
							pointsOnLine.Add(checkPoint);
				}
				else
				{
					if (Brivelin.CyMath.Util.NearEqual(paramPoint.x, checkPoint.x))
						if (!checkPoint.NearEqual(paramPoint))
							pointsOnLine.Add(checkPoint);
				}
			}

			if (pointsOnLine.Count == 0)
				return;

			Vector2	adjustPoint;
			if (pointsOnLine.Count == 1)
				adjustPoint = pointsOnLine[0];
			else
				adjustPoint = pointsOnLine.GetNearestPoint(paramEndPoint);

			if (adjustPoint == null)
				return;

			// The target is paramPoint shifted by Length along the line; for example, (100, 0)
			// with a horizontal Length of 50 gives (150, 0), and the chosen point is overwritten
			// with it.
			Vector2	newPoint = new Vector2(paramPoint);
			if (paramFrame.IsHorizontal)
				newPoint.x += paramFrame.Length;
			else
				newPoint.y += paramFrame.Length;

			adjustPoint.CopyValuesFrom(newPoint);

			// The moved point may now coincide with another contour point, so duplicates are
			// removed before the parameter counts as handled.
			shape.Contour.RemoveDuplicates();
			param.Handled = true;
		}
	}
}
