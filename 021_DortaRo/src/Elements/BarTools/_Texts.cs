/*
 * Two identical internal classes, each holding one BarNcBaseElement in a field set by its
 * constructor.
 */
namespace DortaRo.Elements.BarTools
{

internal class BarElementHolder
{
    internal global::DortaRo.Elements.BarElements.BarNcBaseElement Element;
    public BarElementHolder(global::DortaRo.Elements.BarElements.BarNcBaseElement element) { this.Element=element; }
}

internal class BarElementReference
{
    internal global::DortaRo.Elements.BarElements.BarNcBaseElement Element;
    public BarElementReference(global::DortaRo.Elements.BarElements.BarNcBaseElement element) { this.Element=element; }
}

}
