namespace Brivelin.AECPlus.Elements.Beams
{
	/// <summary>
	/// The reference point of a beam's cross section its axis is moved to (AECNcNodeElement.MoveAxis),
	/// by the indexes the bar elements' MoveAxis of the same translations takes.
	/// </summary>
	public enum eRefPoint
	{
		BottomCenter = 0,
		FrontLeft = 1,
		FrontCenter = 2,
		MiddleFront = 3,
		MiddleLeft = 4,
		TopCenter = 5,
		BottomFront = 6,
		MiddleCenter = 7,
		BottomLeft = 8,
	}
}
