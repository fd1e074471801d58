/*
 * Empty class with only a parameterless constructor and no state.
 */
namespace GarmeZo
{
  public class Class1
  {
    public Class1()
    {
    }
  }
}
