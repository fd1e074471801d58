/*
 * Names event kinds; nothing is the first member and so the default value 0.
 */
namespace DortaRo
{
	public enum DortaRoEventDescription
	{
		nothing,
		finishedCutNcElements
	}
}
