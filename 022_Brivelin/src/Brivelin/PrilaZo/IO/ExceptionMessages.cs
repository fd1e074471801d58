// stand-in: the exception-message resource class; returns each key as text.
namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Stand-in for the missing resource class: each member returns its own name as text.
    /// </summary>
    internal static class ExceptionMessages
    {
        public static string ValueMustBeGreaterThenOrEqualToCount { get { return "ValueMustBeGreaterThenOrEqualToCount"; } }
        public static string ZeroOrGreaterOnly { get { return "ZeroOrGreaterOnly"; } }
    }
}
