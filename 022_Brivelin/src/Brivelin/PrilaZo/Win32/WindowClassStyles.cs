namespace Brivelin.PrilaZo.Win32
{
	/// <summary>
	/// Window class styles (CS_*) a window's CreateParams.ClassStyle takes.
	/// </summary>
	public enum WindowClassStyles
	{
		CS_VREDRAW = 0x0001,
		CS_HREDRAW = 0x0002,
		CS_OWNDC = 0x0020
	}
}
