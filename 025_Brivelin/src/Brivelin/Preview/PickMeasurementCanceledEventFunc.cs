namespace Brivelin.Preview {
	public delegate void PickMeasurementCanceledEventFunc( object sender );
}
