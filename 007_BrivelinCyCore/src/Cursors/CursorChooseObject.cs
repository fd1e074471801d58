/*
 * Cursor for choosing an object: it draws green lines two pixels wide with no cursor shape. Its 2D
 * draw ignores the mouse point, and Draw3D stores the 3D point in Pos3D before the base draw.
 */
using System.Drawing;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Cursors
{
	public class CursorChooseObject : CursorStandard
	{
		private Vector3 pos3D = new Vector3();

		public Vector3 Pos3D
		{
			get
			{
				return this.pos3D;
			}
		}

		public CursorChooseObject(Tool tool) : base(tool, CursorStandard.CursorType.None)
		{
			if (tool == null)
			{
				throw new BaseArgumentNullException(A.UA.L(122903));
			}
			this.lineWidth = 2;
			this.lineColor = Color.Green;
		}

		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			base.Draw(graphics, viewMap, Vector3.zeroVector);
		}

		public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
		{
			this.pos3D = point;
			base.Draw3D(viewMap, this.pos3D);
		}
	}
}
