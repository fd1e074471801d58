/*
 * Extends ISketch with editing and view control. Primitives are added together with an associated
 * Control and removed by index or by instance, and Clear can keep or drop the base polygon. The
 * sketch also carries zooming, selection coloring, world extent and origin, virtual size, decimal
 * places, and a unit name with its factor.
 */
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyMath;

namespace Brivelin.CyGUI.Sketches
{
    public interface ISketchDynamic : ISketch
    {
        int AddPrimitive(SketchPrimitive primitive, Control control);
        void Clear(bool includeBase);
        bool RemovePrimitive(int index);
        bool RemovePrimitive(SketchPrimitive item);
        void ShowAll();
        void SelectSketchItem(Control control, Color color);
        void ZoomAt(SketchZoom zoom);
        SketchPolygon BaseSketch { get; set; }
        int DecimalPlaces { get; set; }
        Size Size { get; }
        SketchItemList ItemList { get; }
        Size VirtualSize { get; set; }
        double WorldHeight { get; set; }
        double WorldWidth { get; set; }
        Vector2 WorldOrigin { get; set; }
        string UnitName { get; }
        double UnitFactor { get; }
    }
}
