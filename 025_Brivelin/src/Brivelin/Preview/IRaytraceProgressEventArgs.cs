namespace Brivelin.Preview {
	/// <summary>
	/// Progress of a raytrace; setting Abort stops it.
	/// </summary>
	public interface IRaytraceProgressEventArgs {
		bool Abort { get; set; }
		double Progress { get; }
	}
}
