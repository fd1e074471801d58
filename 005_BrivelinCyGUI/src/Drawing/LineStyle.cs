namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// How a line is drawn.
	/// </summary>
	public enum LineStyle
	{
        Empty,
        Solid,
        Filled,
        DIN_128_21,
        CustomTemplate,
        CustomTemplateExcursion,
        EndArrow1,
        // names of other versions the 013 files use, added at the end.
        Thick,
        // name of another version 006 uses
        CustomeStyle = CustomTemplate,
        // names of another version 010 uses
        NONE = Empty,
        NoLine = Empty,
        // names of another version 024 uses
        Invisible = Empty,
        Thin = Solid
	}
}
