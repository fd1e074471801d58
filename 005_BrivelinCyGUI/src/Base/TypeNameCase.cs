namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// The grammatical form for GetTypeName.
	/// </summary>
	public enum TypeNameCase
	{
        Singular,
		Plural,
        Genitive,
        UpperCase,
        UpperFirstCase,
        LowerCase,
        PluralAndUp,
        Short,
        Standard
	}
}
