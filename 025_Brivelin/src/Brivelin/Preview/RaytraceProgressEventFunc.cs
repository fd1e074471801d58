namespace Brivelin.Preview {
	public delegate void RaytraceProgressEventFunc( object sender, IRaytraceProgressEventArgs e );
}
