using Brivelin.CyAEC.Elements.Stair;

namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
	/// <summary>
	/// A flight of an L-shaped stair turning at its knee.
	/// </summary>
	public class LShapeStairKneeCurve : StaircaseBase
	{
		public LShapeStairKneeCurve(BaseStairProperties props) : base(props)
		{
		}

		/// <summary>
		/// The knee turns to the left when the stair is drawn from its left side.
		/// </summary>
		public bool IsLeft()
		{
			return mProps.InputMode == eStairSide.Left;
		}
	}
}
