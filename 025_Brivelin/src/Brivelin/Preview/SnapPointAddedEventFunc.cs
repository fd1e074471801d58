namespace Brivelin.Preview {
	public delegate void SnapPointAddedEventFunc( object sender, ISnapPointAddedEventArgs e );
}
