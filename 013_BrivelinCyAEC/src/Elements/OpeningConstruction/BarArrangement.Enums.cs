/*
 * Bar placement options: flags that fix start or end X/Y positions, and nine reference anchor
 * points.
 */
namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	#region Enums
  /// <summary>
  /// Power-of-two values combine, e.g. FixStartPosX|FixEndPosY = 9.
  /// </summary>
  [System.Flags]
	public enum BarFlags
	{
		None = 0,
		FixStartPosX = 1,
    FixStartPosY = 2,
		FixEndPosX   = 4,
    FixEndPosY   = 8
	}

	public enum RefPosType
	{
		LeftBottom		= 0,
		CenterBottom	= 1,  
		RightBottom		= 2,
		RightCenter		= 3,
		RightTop		= 4,
		CenterTop		= 5,
		LeftTop			= 6,
		LeftCenter		= 7,
		CenterCenter	= 8 
	}

	#endregion
}
