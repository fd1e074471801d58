/*
 * PlumbAngle records one bound on a line being split: its point, its distance lambdaPrime along
 * that line and the cutter ray, which is null for an added start or end point. CutRayHelper pairs
 * two consecutive bounds as the ends of one piece.
 */
#define DEBUG_MONITOR

using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Guides;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.Graphics2D.Objects
{
	class PlumbAngle
	{
		public RayXYZ lineSeperatingChecked;
		public double lambdaPrime;
		public Vector3 point;

		public PlumbAngle(Vector3 point, RayXYZ lineSeperatingChecked, double lambdaPrime)
		{
			this.point = point;
			this.lineSeperatingChecked = lineSeperatingChecked;
			this.lambdaPrime = lambdaPrime;
		}

		/// <summary>
		/// Allocates its own ray and point before copying, so this copy shares nothing with src and
		/// keeps its values when src is overwritten during a sort swap.
		/// </summary>
		public PlumbAngle(PlumbAngle src)
		{
			lineSeperatingChecked = new RayXYZ();
			point = new Vector3();

			CopyValuesFrom(src);
		}

		public void CopyValuesFrom(PlumbAngle src)
		{
			if (src.lineSeperatingChecked == null)
				lineSeperatingChecked = null;
			else
			{
				if (lineSeperatingChecked == null)
					lineSeperatingChecked = new RayXYZ();
				lineSeperatingChecked.CopyValuesFrom(src.lineSeperatingChecked);
			}
			lambdaPrime = src.lambdaPrime;
			point.CopyValuesFrom(src.point);
		}
	}

	class CutRayHelper
	{
		public PlumbAngle one, two;

		public CutRayHelper(PlumbAngle one, PlumbAngle two)
		{
			this.one = one;
			this.two = two;
		}
	}
}
