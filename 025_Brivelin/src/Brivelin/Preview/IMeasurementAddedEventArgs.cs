namespace Brivelin.Preview {
	/// <summary>
	/// Arguments of the preview's MeasurementAdded event.
	/// </summary>
	public interface IMeasurementAddedEventArgs {
	}
}
