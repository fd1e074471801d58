/*
 * Declares an internal attribute class that is applied with one string argument, and its empty
 * constructor keeps no state from it.
 */
namespace A
{
    class AssemblyInfoAttribute : System.Attribute
    {
        public AssemblyInfoAttribute (string str)
        {
        }
    }
}
