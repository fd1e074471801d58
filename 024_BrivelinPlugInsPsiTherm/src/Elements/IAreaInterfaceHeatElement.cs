using A;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    /// <summary>
    /// A zone's side of an interface to a neighbouring zone in another version's window cavity model
    /// (in no file; written from the calculation's callers): the neighbour's side and its zone.
    /// </summary>
    internal interface IAreaInterfaceHeatElement
    {
        IAreaInterfaceHeatElement Ext_OtherInterface { get; }

        MeshZone Area { get; }
    }
}
