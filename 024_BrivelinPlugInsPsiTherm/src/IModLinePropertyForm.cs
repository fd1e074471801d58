namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>
    /// Marks the room-matrix wizard's form; the form is its only implementer and no caller asks for
    /// members.
    /// </summary>
    internal interface IModLinePropertyForm
    {
    }
}
