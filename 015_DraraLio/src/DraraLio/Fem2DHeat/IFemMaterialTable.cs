/*
 * Declares a material table with a count and a lamXX value for each material area.
 */
namespace DraraLio.Fem2DHeat
{
    public interface IFemMaterialTable
    {
        int CntMaterials { get; }
        double lamXX(int matArea);
      
    }
}
