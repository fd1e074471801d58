namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Definition of IRoofCreaseEnumerator.
	/// </summary>
	public interface IRoofCreaseEnumerator
	{
    /// <summary> Gets current <see cref="RoofCrease"/>. </summary>
    RoofCrease Current { get; }
    
		/// <summary> Moves the enumerator to the next element of the collection. </summary>
		bool MoveNext();

    /// <summary> Sets the enumerator to its initial position, which is before the first element in the collection. </summary>
    void Reset();
	}
}
