namespace Brivelin.CyGUI
{
	/// <summary>
	/// Names the library compares unit presentation descriptions against.
	/// </summary>
	internal sealed class Constants
	{
		private Constants()
		{
		}

		/// <summary>The presentation description of the angle unit that shows radians.</summary>
		public const string DEGREES_RADIANS = "rad";
	}
}
