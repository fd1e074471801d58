namespace Brivelin.CyAEC
{
	/// <summary>
	/// Material ids of a window construction's parts, in the order its material list holds them
	/// (frame first, then glazing).
	/// </summary>
	internal static class AECPartType
	{
		public const int Frame = 0;
		public const int Glazing = 1;
	}
}
