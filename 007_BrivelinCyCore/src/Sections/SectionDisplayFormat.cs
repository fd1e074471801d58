namespace Brivelin.CyCore.Sections
{
	/// <summary>
	/// Summary description for SectionDisplayFormat.
	/// </summary>
	public enum SectionDisplayFormat{ Number, Letter, User }
}
