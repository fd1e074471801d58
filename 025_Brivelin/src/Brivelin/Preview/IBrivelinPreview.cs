namespace Brivelin.Preview {
	using System.Runtime.InteropServices;

	/// <summary>
	/// The preview control's COM interface (the class interface is suppressed).
	/// </summary>
	[ComVisible(true)]
	public interface IBrivelinPreview {
	}
}
