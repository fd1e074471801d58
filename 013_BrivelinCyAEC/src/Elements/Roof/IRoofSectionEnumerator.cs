namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Definition of IRoofSectionEnumerator.
	/// </summary>
	public interface IRoofSectionEnumerator
	{
    /// <summary> Gets current <see cref="RoofSection"/>. </summary>
    RoofSection Current { get; }
		
    /// <summary> Moves the enumerator to the next element of the collection. </summary>
		bool MoveNext();

    /// <summary> Sets the enumerator to its initial position, which is before the first element in the collection. </summary>
    void Reset();
	}
}
