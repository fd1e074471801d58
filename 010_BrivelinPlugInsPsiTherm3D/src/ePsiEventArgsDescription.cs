/*
 * Enumerates event descriptions: none, plain clicks, and clicked variants named for mesh, file,
 * isotherm, print, geometry and calculation actions.
 */
namespace Brivelin.PlugIns.PsiTherm3D
{
    public enum ePsiEventArgsDescription
    {
        eNothing,
        eClick,
        eClicked,
        eClickedAndClearMesh,
        eCleckedCreateFEMFile,
        eClickedChangeIsoThermDistance,
        eClickedPrintOut,
        eClickedConstructSolidGeometrie,
        eClickedAndClearCalculate
    };
}
