/*
 * Serializable class with no state and only an empty constructor.
 */
using System;

namespace Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend
{ 
    [Serializable]
    public class V2DMaterialLegend
    {
        public V2DMaterialLegend()
        { }
    }
}
