namespace Brivelin.Preview {
	public delegate void PickedEventFunc( object sender, IObjectPickedEventArgs e );
}
