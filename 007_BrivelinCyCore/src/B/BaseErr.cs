// stand-in: the core's argument error messages of another version; the name class is in no file, each member gives its own name.
namespace Brivelin.CyCore.B
{
    /// <summary>
    /// stand-in for the missing name class: each member gives its own name as text.
    /// </summary>
    public static class BaseErr
    {
        public const string mismatch_TypeOfSource = "mismatch_TypeOfSource";
        public const string mismatch_TypeOfTarget = "mismatch_TypeOfTarget";
    }
}
