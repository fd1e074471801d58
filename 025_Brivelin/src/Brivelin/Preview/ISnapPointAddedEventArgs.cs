namespace Brivelin.Preview {
	/// <summary>
	/// Arguments of the preview's SnapPointAdded event.
	/// </summary>
	public interface ISnapPointAddedEventArgs {
	}
}
