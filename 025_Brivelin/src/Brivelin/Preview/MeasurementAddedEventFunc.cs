namespace Brivelin.Preview {
	public delegate void MeasurementAddedEventFunc( object sender, IMeasurementAddedEventArgs e );
}
