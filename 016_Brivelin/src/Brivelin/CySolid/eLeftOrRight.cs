namespace Brivelin.CySolid
{
	/// <summary>
	/// 	Side of an element: left or right.
	/// </summary>
	public enum eLeftOrRight
	{
		eLeft = 0,
		eRight = 1
	}
}
